using System;
using System.Windows;
using System.Collections.Generic;
using PropertyChanged;
using System.Windows.Controls;
using System.ComponentModel;
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
    /// <summary>
    /// This wraps a Group and its pricingGroup as one tab. canDragHere and title have no fields of
    /// their own and read through to the Group.
    /// </summary>
    public class GroupViewModel : INotifyPropertyChanged {

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Group notifications are re-raised with this view model as sender and the property name
        /// unchanged. This is how tab bindings refresh when the Group itself changes canDragHere or
        /// title.
        /// </summary>
        public void propertyChanged(object sender, PropertyChangedEventArgs args) {
            PropertyChanged?.Invoke(this, args);
        }

        protected void OnPropertyChanged(string propertyName) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// Sets and gets the groupItems property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private List<GroupRecordViewModel> _groupItems = new List<GroupRecordViewModel>();
        public List<GroupRecordViewModel> groupItems {
            get {
                return this._groupItems;
            }

            private set {
                if (object.Equals(this._groupItems, value)) {
                    return;
                }

                this._groupItems = value;
                this.OnPropertyChanged("groupItems");
            }
        }

        /// <summary>
        /// Sets and gets the pricingGroup property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private pricingGroup _pricingGroup;
        public pricingGroup pricingGroup {
            get {
                return this._pricingGroup;
            }

            set {
                if (object.Equals(this._pricingGroup, value)) {
                    return;
                }

                this._pricingGroup = value;
                this.OnPropertyChanged("pricingGroup");
            }
        }

        /// <summary>
        /// Sets and gets the group property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private Group _group;
        public Group group {
            get {
                return this._group;
            }

            set {
                if (object.Equals(this._group, value)) {
                    return;
                }

                this._group = value;
                // canDragHere and title both read from group, so replacing the group raises them
                // too.
                this.OnPropertyChanged("canDragHere");
                this.OnPropertyChanged("title");
                this.OnPropertyChanged("group");
            }
        }

        public GroupViewModel(pricingGroup pricingGroup, Group group) {
            this.pricingGroup = pricingGroup;
            this.group = group;
            // Only the Group passed to the constructor gets this subscription.
            this.group.PropertyChanged += propertyChanged;
        }

        /// <summary>
        /// Sets and gets the canDragHere property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        public bool canDragHere{
            get {
                return this.group.canDragHere;
            }

            // The value is stored on the Group, so the Group and this view model always agree.
            set {
                if (this.canDragHere == value) {
                    return;
                }

                this.group.canDragHere = value;
                this.OnPropertyChanged("canDragHere");
            }
        }

        /// <summary>
        /// Sets and gets the title property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        public string title {
            get {
                return this.group.title;
            }

            set {
                // The comparison is ordinal, so an edit that only changes letter case still counts
                // as a change.
                if (string.Equals(this.title, value, StringComparison.Ordinal)) {
                    return;
                }

                this.group.title = value;
                this.OnPropertyChanged("title");
            }
        }
    }
}

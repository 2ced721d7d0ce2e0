/*
 * Hosts a window that shows each pricing group of a PricingData as a GroupViewModel tab and lets
 * the user add groups, delete groups and drag records between them. loadNewFile rebuilds groupList
 * from pricingData.data.groups through addNewGroup. addNewGroup wraps each entry in a Group and
 * subscribes to that group's drag handler, so startingDragging and endingDragging can toggle
 * canDragHere across the groups. Adding and deleting change both pricingData.data.groups and
 * groupList. ObservableCollection changes do not raise showGroups, so the code raises it by hand
 * when the list becomes empty or gets its first item. Closing hides the window instead of
 * destroying it.
 */
using BridaVia.TaxDev.Files.Pricing;
using PropertyChanged;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace PricingEditor {
    /// <summary>
    /// Interaction logic for Grouper.xaml
    /// </summary>
    public partial class Grouper : Window, INotifyPropertyChanged {

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// Model that groups are read from and written back to; it is replaced on each loadNewFile.
        /// </summary>
        private PricingData pricingData;

        /// <summary>
        /// Sets and gets the groupList property.
        /// Changes to that property's value raise the PropertyChanged event. 
        /// </summary>
        private ObservableCollection<GroupViewModel> _groupList = new ObservableCollection<GroupViewModel>();
        public ObservableCollection<GroupViewModel> groupList {
            get {
                return this._groupList;
            }

            private set {
                if (object.Equals(this._groupList, value)) {
                    return;
                }

                this._groupList = value;
                // showGroups is derived from the list, so replacing the list must also refresh it.
                this.OnPropertyChanged("showGroups");
                this.OnPropertyChanged("groupList");
            }
        }

        /// <summary>
        /// Determines if groups should be displayed.
        /// </summary>
        public bool showGroups => groupList.Count() != 0;

        public Grouper(PricingData pricingData) {
            // DataContext is set before InitializeComponent so XAML bindings resolve against this
            // window from the start.
            this.DataContext = this;
            this.InitializeComponent();
            this.loadNewFile(pricingData);
        }

        /// <summary>
        /// Only wraps and lists the group. A caller that creates a new pricingGroup adds it to
        /// pricingData.data.groups itself, as addGroup_Click does. Going from zero to one item is
        /// the only point where showGroups flips to true, hence the check for a count of 1.
        /// </summary>
        public Group addNewGroup(pricingGroup pricingGroup) {
            var group = new Group(pricingGroup, pricingData);
            GroupViewModel colViewModel = new GroupViewModel(pricingGroup, group);

            groupList.Add(colViewModel);

            group.dragDropHandler.startingDragging += startingDragging;
            group.dragDropHandler.endingDragging += endingDragging;

            if (groupList.Count == 1) {
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("showGroups"));
            }
            return group;
        }

        private void record_Drop(object sender, DragEventArgs e) {
            // Each group's drop label is bound to its GroupViewModel, so the cast recovers which
            // Group receives the drop.
            GroupViewModel viewModel = (GroupViewModel)((Label)sender).DataContext;
            viewModel.group.record_Drop(sender, e);
        }

        public void loadNewFile(PricingData pricingData) {
            this.groupList.Clear();

            this.pricingData = pricingData;

            // Clear does not raise showGroups. An empty file therefore needs the explicit event
            // below, while a non-empty one got it from addNewGroup when the count reached 1.
            this.pricingData.data.groups.ForEach(x => addNewGroup(x));

            if (this.groupList.Count == 0) {
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("showGroups"));
            }
            else {
                this.groups.SelectedIndex = 0;
            }
        }

        #region OnClosing & Close
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e) {
            base.OnClosing(e);
            // A cell still being edited is committed, cell then row, before hiding saves the file.
            foreach (GroupViewModel groupViewModel in this.groupList) {
                groupViewModel.group.recordGrid.CommitEdit();
                groupViewModel.group.recordGrid.CommitEdit();
            }
            // Cancelling the close and hiding keeps this window instance for reuse.
            e.Cancel = true;
            this.Visibility = Visibility.Hidden;
        }
        #endregion OnClosing

        public void startingDragging(object source) {
            foreach (GroupViewModel groupViewModel in this.groupList) {
                // The source group keeps canDragHere false, so only the other groups are marked as
                // drop targets.
                if (groupViewModel.group != source) {
                    groupViewModel.canDragHere = true;
                }
            }
        }

        public void endingDragging(object source) {
            foreach (GroupViewModel groupViewModel in this.groupList) {
                // Every group is reset, including the source.
                groupViewModel.canDragHere = false;
            }
        }

        private void deleteGroup_Click(object sender, RoutedEventArgs e) {
            var viewModel = (GroupViewModel)((MenuItem)sender).DataContext;

            // The group is removed from the model and from the view list together so the two stay
            // in step.
            pricingData.data.groups.Remove(viewModel.pricingGroup);
            groupList.Remove(viewModel);

            if(groupList.Count == 0) {
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("showGroups"));
            }
        }

        private void addGroup_Click(object sender, RoutedEventArgs e) {
            // Empty lists are given so the new group has no null columns or records. The group is
            // added to the model before addNewGroup wraps it.
            var newGroup = new pricingGroup {
                title = "New Group",
                columns = new List<pricingGroupColumnProperties>(),
                records = new List<pricingGroupRecord>()
            };
            pricingData.data.groups.Add(newGroup);
            addNewGroup(newGroup);
            this.groups.SelectedIndex = 0;
        }

        private void startButton_Click(object sender, RoutedEventArgs e) {
            // Same action as the add menu.
            addGroup_Click(sender, e);
        }
    }
}

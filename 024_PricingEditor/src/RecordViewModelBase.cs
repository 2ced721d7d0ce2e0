/*
 * Base for view models that wrap a pricingForm. Each one passes on the form's change notifications
 * as its own and compares equal by the form it wraps.
 */
using System.ComponentModel;
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
	public abstract class RecordViewModelBase : INotifyPropertyChanged {
		public event PropertyChangedEventHandler PropertyChanged;
		
		public pricingForm form { get; set; }
		
        /// <summary>
        /// Passes the form's event args on unchanged, but with this wrapper as the sender.
        /// </summary>
        public void propertyChanged(object sender, PropertyChangedEventArgs args) {
	        PropertyChanged?.Invoke(this, args);
        }
		public RecordViewModelBase (pricingForm form) {
            this.form = form;
            this.form.PropertyChanged += propertyChanged;
         }
		
        /// <summary>
        /// Compares form references, so two wrappers of the same form are equal, and so is a
        /// wrapper and the bare form.
        /// </summary>
        public override bool Equals(object otherObject) {
			if (otherObject is RecordViewModelBase) {
				return form == ((RecordViewModelBase)otherObject).form;
			} else if (otherObject is pricingForm) {
				return form == otherObject;
			}
			return false;
		}
    }
}

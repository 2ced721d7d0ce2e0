/*
 * Adds a nullable checked state to a drop-down item, raising a change notification only when the
 * value differs.
 */
using BridaVia.TaxDev.Files.Pricing;
using System.Windows;
using System.Windows.Controls;

namespace PricingEditor
{
	public class CustomCheckboxDropDownItem : CustomDropDownItem
	{
		public bool? isChecked { get { return _checked; } set { if (_checked != value) { _checked = value; OnPropertyChanged("isChecked"); } } }
		private bool? _checked = false;
	}
}

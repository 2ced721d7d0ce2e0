using System;
using System.Runtime.CompilerServices;

namespace CheckListEditor {
	public class CustomDropDownItem {
		// define object to store combo box item
		public string display { get; set; } = "";
		public string value { get; set; } = "";
		public bool isEnabled { get; set; } = true;

		// setup window editing comparisons against string or other comboboxes
		public override bool Equals(object item) {
			// A string is matched against value, not display, ignoring case under the current
			// culture, so "abc" equals an item whose value is "ABC".
			if (item is string) {
				return value.Equals((string)item, StringComparison.CurrentCultureIgnoreCase);
			} else if (item is CustomDropDownItem) {
				return value.Equals(((CustomDropDownItem)item).value, StringComparison.CurrentCultureIgnoreCase);
			} else {
				return false;
			}
		}

		/// <summary>
		/// Keeps the base object hash, so two items that compare equal can still hash differently
		/// in hashed collections.
		/// </summary>
		public override int GetHashCode() {
			return base.GetHashCode();
		}
	}

	/// <summary>
	/// isChecked is nullable, leaving room for a third, indeterminate state beside checked and
	/// unchecked.
	/// </summary>
	public class CustomCheckboxDropDownItem : CustomDropDownItem {
		// allow for checkeable dropdown items
		public bool? isChecked { get; set; } = false;
	}
}

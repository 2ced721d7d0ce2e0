using System.Collections.Generic;

namespace CheckListEditor {
	/// <summary>
	/// Flattens a titled group into one list: a disabled header row followed by its children, so
	/// the header shows but cannot be picked.
	/// </summary>
	public class ComboBoxSection {
		// this class allows for Section Headers in combo boxes

		public ComboBoxSection(string title) {
			this.title = title;
			children = new List<CustomDropDownItem>();
		}

		public string title { get; set; }
		public List<CustomDropDownItem> children { get; }

		public List<CustomDropDownItem> items {
			get {
				var items = new List<CustomDropDownItem>() { new CustomDropDownItem { display = title, isEnabled = false } };
				// Indented copies of the children, equal to them by value, so each read gives the same
				// text.
				items.AddRange(children.ConvertAll(x => new CustomDropDownItem { display = "    " + x.display, value = x.value, isEnabled = x.isEnabled }));
				return items;
			}
		}
	}
}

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
				// Indents children in place, so each read of items adds another four spaces to the
				// same objects.
				children.ForEach(x => x.display = "    " + x.display);
				items.AddRange(children);
				return items;
			}
		}
	}
}

/*
 * Lets a combo box show its selected item with one template and its drop-down entries with
 * another, with a XAML markup extension that builds the selector from the two templates.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Media;

namespace CheckListEditor {
	public class ComboBoxTemplateSelector : DataTemplateSelector {
		// allow for different combobox item types (needed for custom selector display)
		public DataTemplate SelectedItemTemplate { get; set; }
		public DataTemplate DropdownItemsTemplate { get; set; }

		public override DataTemplate SelectTemplate(object item, DependencyObject container) {
			var parent = container;

			// Stops at the first ComboBoxItem or ComboBox up the visual tree; reaching the
			// ComboBox first, or the root, means the content sits in the selection area.
			while (parent != null && !(parent is ComboBoxItem) && !(parent is ComboBox)) {
				parent = VisualTreeHelper.GetParent(parent);
			}

			return parent is ComboBoxItem ? DropdownItemsTemplate : SelectedItemTemplate;
		}
	}

	public class ComboBoxTemplateSelectorExtension : MarkupExtension {
		public DataTemplate SelectedItemTemplate { get; set; }
		public DataTemplate DropdownItemsTemplate { get; set; }

		public override object ProvideValue(System.IServiceProvider serviceProvider) {
			return new ComboBoxTemplateSelector {
				SelectedItemTemplate = this.SelectedItemTemplate,
				DropdownItemsTemplate = this.DropdownItemsTemplate,
			};
		}
	}
}

using System.Windows.Controls;
using System.Windows;
using System;
using System.Windows.Markup;
using System.Windows.Media;
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor
{
	/// <summary>
	/// Select different templates for the selected item vs dropdown items of a combobox.
	/// </summary>
	public class ComboBoxTemplateSelector : DataTemplateSelector
	{
		public DataTemplate SelectedItemTemplate { get; set; }

		public DataTemplate DropdownItemsTemplate { get; set; }

		/// <summary>
		/// Walks up from the container until a ComboBoxItem or the ComboBox itself is found,
		/// whichever comes first.
		/// </summary>
		public override DataTemplate SelectTemplate(object item, DependencyObject container)
		{
			DependencyObject dependencyObject = container;
			// A null container, or one with neither ancestor, falls through to the selected-item
			// template.
			while (dependencyObject != null && !(dependencyObject is ComboBoxItem) && !(dependencyObject is ComboBox))
			{
				dependencyObject = VisualTreeHelper.GetParent(dependencyObject);
			}

			// If we are rendering within a ComboBoxItem, choose one template that will
			// be shown in the drop down list. Otherwise, choose a different one that will
			// be used for the displayed item.
			if (dependencyObject is ComboBoxItem)
			{
				return DropdownItemsTemplate;
			}
			else
			{
				return SelectedItemTemplate;
			}
		}
	}

	/// <summary>
	/// Markup extension that enables you to specify a ConboBoxTemplateSelector directly
	/// inline in XAML for ComboBox templates.
	/// </summary>
	[MarkupExtensionReturnType(typeof(ComboBoxTemplateSelector))]
	public class ComboBoxTemplateSelectorExtension : MarkupExtension
	{
		public DataTemplate SelectedItemTemplate { get; set; }

		public DataTemplate DropdownItemsTemplate { get; set; }

		public override object ProvideValue(IServiceProvider serviceProvider)
		{
			return new ComboBoxTemplateSelector()
			{
				SelectedItemTemplate = this.SelectedItemTemplate,
				DropdownItemsTemplate = this.DropdownItemsTemplate,
			};
		}
	}
}

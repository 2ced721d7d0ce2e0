using System.Windows.Data;
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor {
	/// <summary>
	/// The WPF converter over the shared category list: Convert and ConvertBack come from the base.
	/// </summary>
	public class CategoryConverter : CategoryConverterBase, IValueConverter {
	}
}

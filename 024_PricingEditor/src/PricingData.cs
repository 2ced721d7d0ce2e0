/*
 * Holds a pricing object together with a file path.
 */
using BridaVia.TaxDev.Files.Pricing;

namespace PricingEditor
{
	public class PricingData
	{
		public pricing data { get; set; }
		public string filePath { get; set; }
	}
}

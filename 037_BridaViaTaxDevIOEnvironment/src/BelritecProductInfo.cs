/*
 * Holds a product's names and context flag, and derives IsCity from its linked CityState product.
 */
using System;

namespace BridaVia.TaxDev.IO.Environment
{
    public class BelritecProductInfo {
        internal BelritecProductInfo() { }
        public string LongName { get; set; } = "";
		public string ShortName { get; set; } = "";
		public bool IsInContext { get; set; } = true;
		public BelritecProduct CityState { get; set; } = BelritecProduct.None;

		/// <summary>
		/// True only when CityState's looked-up info is in context and its integer value lies from
		/// 1 to 51.
		/// </summary>
		public bool IsCity {
			get {
				if (!BelritecProducts.GetProductInfo(CityState).IsInContext) return false;
				return (int)CityState > 0 && (int)CityState <= 51;
			}
		}
	}
}

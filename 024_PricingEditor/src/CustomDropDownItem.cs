/*
 * Wraps one drop-down entry: a display label, two value strings, a nested list of child items and
 * an enabled flag. Items compare equal by value, ignoring case, either to another item or to a
 * bare string. Two static tables map upper-case codes to display names. The populate methods use
 * these tables to fill in each item's display text from its value, keeping the raw value when no
 * entry matches.
 */
using System.Collections.Generic;
using System.ComponentModel;

namespace PricingEditor {
	public class CustomDropDownItem : INotifyPropertyChanged {
		public event PropertyChangedEventHandler PropertyChanged;
		
		public string display { get; set; } = "";
		public string value { get; set; } = "";
		public string value2 { get; set; } = "";
		/// <summary>
		/// Get-only and created empty, so it is never null; callers add child items to it rather
		/// than replacing it.
		/// </summary>
		public List<CustomDropDownItem> packageList { get; } = new List<CustomDropDownItem>();
		
		/// <summary>
		/// New items start enabled.
		/// </summary>
		public bool isEnabled { get; set; } = true;

		/// <summary>
		/// Compares value under the current culture, ignoring case, so an item with value "ca"
		/// equals both the string "CA" and another item whose value is "Ca". Any other type,
		/// including null, gives false.
		/// </summary>
		public override bool Equals(object item) {
			if (item is string) {
				return value.Equals((string)item, System.StringComparison.CurrentCultureIgnoreCase);
			}
			return item is CustomDropDownItem ?
				value.Equals(((CustomDropDownItem)item).value, System.StringComparison.CurrentCultureIgnoreCase) :
				false;
		}
		
		public override int GetHashCode() {
			return base.GetHashCode();
		}

		/// <summary>
		/// Does nothing when no handler is attached.
		/// </summary>
		protected void OnPropertyChanged(string propertyName) {
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
		}
		
		/// <summary>
		/// Keys are all upper case, because both populate methods upper-case the item's value
		/// before the lookup.
		/// </summary>
		public static Dictionary<string, string> product = new Dictionary<string, string> {
			{"ORGS", "Summary Organizer"},
			{"ORGC", "Comprehensive Organize"},
			{"ORGN", "New Organizer"},
			{"PRF", "Proforma"},
			{"FED", "Federal"},
			{"GF", "Gift Tax (709)"},
			
			{"AK", "AK - Alaska"},
			{"AL", "AL - Alabama"},
			{"AR", "AR - Arkansas"},
			{"AZ", "AZ - Arizona"},
			{"CA", "CA - California"},
			{"CO", "CO - Colorado"},
			{"CT", "CT - Connecticut"},
			{"DC", "DC - District of Columbia"},
			{"DE", "DE - Delaware"},
			{"FL", "FL - Florida"},
			{"GA", "GA - Georgia"},
			{"HI", "HI - Hawaii"},
			{"IA", "IA - Iowa"},
			{"ID", "ID - Idaho"},
			{"IL", "IL - Illinois"},
			{"IN", "IN - Indiana"},
			{"KS", "KS - Kansas"},
			{"KY", "KY - Kentucky"},
			{"LA", "LA - Louisiana"},
			{"MA", "MA - Massachusetts"},
			{"MD", "MD - Maryland"},
			{"ME", "ME - Maine"},
			{"MI", "MI - Michigan"},
			{"MN", "MN - Minnesota"},
			{"MO", "MO - Missouri"},
			{"MS", "MS - Mississippi"},
			{"MT", "MT - Montana"},
			{"NC", "NC - North Carolina"},
			{"ND", "ND - North Dakota"},
			{"NE", "NE - Nebraska"},
			{"NV", "NV - Nevada"},
			{"NH", "NH - New Hampshire"},
			{"NJ", "NJ - New Jersey"},
			{"NM", "NM - New Mexico"},
			{"NY", "NY - New York"},
			{"OH", "OH - Ohio"},
			{"OK", "OK - Oklahoma"},
			{"OR", "OR - Oregon"},
			{"PA", "PA - Pennsylvania"},
			{"RI", "RI - Rhode Island"},
			{"SC", "SC - South Carolina"},
			{"UT", "UT - Utah"},
			{"TN", "TN - Tennessee"},
			{"TX", "TX - Texas"},
			{"VA", "VA - Virginia"},
			{"VT", "VT - Vermont"},
			{"WI", "WI - Wisconsin"},
			{"WV", "WV - West Virginia"},
			
			
			{"AC", "AC - Albion City"},
			{"BC", "BC - Battle Creek"},
			{"BH", "BH - Benton Heights"},
			{"BR", "BR - Big Rapids"},
			{"DT", "DT - Detroit"},
			{"EL", "EL - East Lansing"},
			{"FT", "FT - Flint"},
			{"GC", "GC - Grayling"},
			{"GR", "GR - Grand Rapids"},
			{"HC", "HC - Hamtramck"},
			{"HP", "HP - Highland Park"},
			{"HU", "HU - Hudson"},
			{"IC", "IC - Ionia"},
			{"JC", "JC - Jackson"},
			{"LN", "LN - Lansing"},
			{"LP", "LP - Lapeer"},
			{"MC", "MC - Muskegon"},
			{"MH", "MH - Muskegon Heights"},
			{"PC", "PC - Portland"},
			{"PH", "PH - Port Huron"},
			{"PT", "PT - Pontiac"},
			{"SF", "SF - Springfield"},
			{"SG", "SG - Saginaw"},
			{"WL", "WL - Walker"},
			{"WM", "WM - Wilmington"}
		};
		
		/// <summary>
		/// Uses the same upper-case key rule as the product table and is read by
		/// populatePackageDisplay.
		/// </summary>
		public static Dictionary<string, string> package = new Dictionary<string, string> {
			{"PER", "Individual"},
			{"PTR", "Partnership"},
			{"CRP", "Corporate"},
			{"SBS", "SCorporate"},
			{"TEX", "Tax-Exempt"},
			{"FID", "Fiduciary"},
			{"EST", "Estate"}
		};
		
		/// <summary>
		/// Changes each item in place and raises no PropertyChanged. For example, value "ny" finds
		/// "NY - New York", while value "XX" has no entry and its display becomes "XX".
		/// </summary>
		public static void populateProductDisplay(List<CustomDropDownItem> list) {
			foreach (var item in list) {
				string productName;
				if (product.TryGetValue(item.value.ToUpper(), out productName)) {
					item.display = productName;
				} else {
					item.display = item.value;
				}
			}
		}
		
		/// <summary>
		/// Works like populateProductDisplay but reads the package table, so "tex" becomes
		/// "Tax-Exempt" and an unknown code is shown as it is.
		/// </summary>
		public static void populatePackageDisplay(List<CustomDropDownItem> list) {
			foreach (var item in list) {
				string packageName;
				if (package.TryGetValue(item.value.ToUpper(), out packageName)) {
					item.display = packageName;
				} else {
					item.display = item.value;
				}
			}
		}
	}
}

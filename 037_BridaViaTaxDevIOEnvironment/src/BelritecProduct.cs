/*
 * Defines the federal, state and local product codes and a static table that gives each one a long
 * name, a short name and, for cities, the state it belongs to. Extension methods read that table
 * to turn a product into names or into a list of products, and to turn text, an int or a byte back
 * into a product. Other methods build name lists with an optional blank first or last entry. The
 * full short and long name lists are built once, on first request, and copied for each caller;
 * city lists are rebuilt on every call by filtering the enum against the table.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace BridaVia.TaxDev.IO.Environment {
	/// <summary>
	/// Values run in declaration order from Federal (0) through None (83) and All (84); the numeric
	/// conversions take None as their upper bound and GenerateList walks values in this order, so
	/// members inserted before None shift both the bound and the list order.
	/// </summary>
	public enum BelritecProduct {
		Federal,
		AL,
		AR,
		AK,
		AZ,
		CA,
		CO,
		CT,
		DC,
		DE,
		FL,
		GA,
		HI,
		ID,
		IL,
		IN,
		IA,
		KS,
		KY,
		LA,
		MA,
		MD,
		ME,
		MI,
		MN,
		MO,
		MS,
		MT,
		NE,
		NV,
		NH,
		NJ,
		NM,
		NY,
		NC,
		ND,
		OH,
		OK,
		OR,
		PA,
		RI,
		SC,
		SD,
		TN,
		TX,
		UT,
		VT,
		VA,
		WA,
		WV,
		WI,
		WY,
		/// <summary>
		/// Unused1 (52) holds a position so the city codes after it keep their numbers; the name
		/// lists, ToList and the int and byte conversions all treat it as no product.
		/// </summary>
		Unused1,
		BC, //Battle Creek
		DT, //Detroit
		FT, //Flint
		GR, //Grand Rapids
		HP, //Highland Park
		LN, //Lansing
		PT, //Pontiac
		SG, //Saginaw
		WL, //Walker
		BR, //Big Rapids
		HC, //Hamtramck
		IC, //Ionia
		JC, //Jackson
		MC, //Muskegon
		MH, //Muskegon Heights
		PC, //Portland City
		PH, //Port Huron
		WM, //Wilmington
		PI, //Pittsburg
		PL, //Philadelphia
		AC, //Albion City
		GC, //Grayling
		HU, //Hudson
		LP, //Lapeer
		SF, //Springfield
		BK, //Berkheimer
		GN, //Greencastle
		LC, //PA Local
		BH, //Benton Harbor
		EL, //East Lansing
		None,
		All
	}

	public static class BelritecProducts {
		private const int PRODUCT_MINIMUM = 0;

		/// <summary>
		/// None is 83, so the int and byte conversions accept 0 through 83; 83 itself yields None,
		/// and All (84) falls outside the range.
		/// </summary>
		private const int PRODUCT_MAXIMUM =(int)BelritecProduct.None;

		/// <summary>
		/// Every named member has a map entry, so only an unnamed cast value reaches the fallback,
		/// which is a fresh info object marked out of context rather than an exception.
		/// </summary>
		public static BelritecProductInfo GetProductInfo(this BelritecProduct product) {
			if (map.ContainsKey(product)) return map[product];
			return new BelritecProductInfo() {IsInContext = false};
		}

		public static string ToLongName(this BelritecProduct product) => GetProductInfo(product).LongName;

		public static string ToShortName(this BelritecProduct product) => GetProductInfo(product).ShortName;

		/// <summary>
		/// Cache filled by the first GetAllShortNames call; it is never returned directly, because
		/// each call copies it into a new list that callers may change freely.
		/// </summary>
		private static List<string> shortNames = null;
		/// <summary>
		/// Returns every product short name except None, All and Unused1, in enum order, which is
		/// 82 entries starting with "FED", plus an optional "" before and after.
		/// </summary>
		public static List<string> GetAllShortNames(bool leadingBlank = false, bool trailingBlank = false) {
			List<string> ret = new List<string>();
			if (leadingBlank) ret.Add(""); //First default entry
			if (shortNames == null)
				shortNames = GenerateList(p => true, p=> p.GetProductInfo().ShortName);
			shortNames.ForEach(ret.Add);
			if(trailingBlank) ret.Add("");
			return ret;
		}

		/// <summary>
		/// Collects the short names of cities whose CityState equals the given state, in enum
		/// order, between the optional blanks; for a state in context, DE gives ["WM"], or ["",
		/// "WM", ""] with both blanks, and MI gives 24 names.
		/// </summary>
		public static List<string> GetCityShortNamesByState(BelritecProduct state,
			bool leadingBlank = false, bool trailingBlank = false) {
			List<string> ret = new List<string>();
			if (leadingBlank) ret.Add(""); //First default entry

			// An out-of-context state, such as None or Unused1, skips the filtering but still gets
			// the trailing blank if one was requested, so the blank layout matches the normal
			// path.
			if (!state.GetProductInfo().IsInContext) {
				if (trailingBlank) ret.Add("");
				return ret;
			}

			Func<BelritecProduct,bool> predicate;
			if (state == BelritecProduct.All) predicate = product => product.GetProductInfo().IsCity;
			else predicate = product => product.GetProductInfo().CityState == state;
			// GenerateList already drops None, All and Unused1, so the predicate only ever sees
			// named products.
			GenerateList(predicate, p => p.GetProductInfo().ShortName).ForEach(ret.Add);

			if (trailingBlank) ret.Add("");
			return ret;
		}

		/// <summary>
		/// Removes "DT" and "HU" by value from the Michigan city list, leaving 22 names; the blank
		/// entries stay because only those exact strings are removed.
		/// </summary>
		public static List<string> GetMichiganCommonShortNames(bool leadingBlank = false, bool trailingBlank = false) {
			List<string> ret = GetCityShortNamesByState(BelritecProduct.MI, leadingBlank, trailingBlank);
			ret.Remove("DT");
			ret.Remove("HU");
			return ret;
		}

		/// <summary>
		/// Lazily filled cache for GetAllLongNames, copied into a new list on every call in the
		/// same way as shortNames.
		/// </summary>
		private static List<string> longNames=null;
		/// <summary>
		/// Same layout as GetAllShortNames but with long names, so the list starts with "Federal",
		/// "Alabama".
		/// </summary>
		public static List<string> GetAllLongNames(bool leadingBlank=false, bool trailingBlank=false) {
			List<string> ret = new List<string>();
			if (leadingBlank) ret.Add(""); //First default entry
			if (longNames == null)
				longNames = GenerateList(p => true, p=> p.GetProductInfo().LongName);
			longNames.ForEach(ret.Add);
			if(trailingBlank) ret.Add("");
			return ret;
		}

		/// <summary>
		/// Walks Enum.GetValues, which yields members sorted by value (declaration order here),
		/// skips None, All and Unused1, keeps the values that pass predicate and maps each one to a
		/// string with listAction; the result is always a new list.
		/// </summary>
		private static List<string> GenerateList(Func<BelritecProduct,bool> predicate, Func<BelritecProduct, string> listAction) {
			var ret = new List<string>();
			foreach (var belritecProduct in Enum.GetValues(typeof(BelritecProduct))) {
				var value = (BelritecProduct) belritecProduct;
				if(value!=BelritecProduct.None && value!=BelritecProduct.All && value!=BelritecProduct.Unused1
					&& predicate(value)) 
					ret.Add(listAction(value));
			}
			return ret;
		}

		/// <summary>
		/// Expands a product into the products it stands for: None and Unused1 give an empty list,
		/// All gives every map key whose info is in context, and any other value, even an unnamed
		/// cast, gives a one-element list of itself.
		/// </summary>
		public static List<BelritecProduct> ToList(this BelritecProduct product) {
			var ret = new List<BelritecProduct>();

			if (product == BelritecProduct.None || product == BelritecProduct.Unused1) return ret;
		
			if (product == BelritecProduct.All) {
				foreach (var pair in map) if (pair.Value.IsInContext) ret.Add(pair.Key);
			} else ret.Add(product);

			return ret;
		}

		/// <summary>
		/// Lookup table behind every name and conversion method; the three placeholder values carry
		/// no names and are marked out of context, while city entries carry CityState, which
		/// GetCityShortNamesByState filters on. A new enum member needs an entry here, or it gets
		/// the out-of-context fallback.
		/// </summary>
		private static readonly Dictionary<BelritecProduct, BelritecProductInfo> map = new Dictionary<BelritecProduct, BelritecProductInfo> {
			//Base products
			{BelritecProduct.None, new BelritecProductInfo {IsInContext=false}},
			{BelritecProduct.All, new BelritecProductInfo {IsInContext=false}},
			{BelritecProduct.Federal, new BelritecProductInfo {LongName="Federal",ShortName="FED"}},
			{BelritecProduct.AL,new BelritecProductInfo {LongName="Alabama",ShortName="AL"}},
			{BelritecProduct.AR,new BelritecProductInfo {LongName="Arkansas",ShortName="AR"}},
			{BelritecProduct.AK,new BelritecProductInfo {LongName="Alaska",ShortName="AK"}},
			{BelritecProduct.AZ,new BelritecProductInfo {LongName="Arizona",ShortName="AZ"}},
			{BelritecProduct.CA,new BelritecProductInfo {LongName="California",ShortName="CA"}},
			{BelritecProduct.CO,new BelritecProductInfo {LongName="Colorado",ShortName="CO"}},
			{BelritecProduct.CT,new BelritecProductInfo {LongName="Connecticut",ShortName="CT"}},
			{BelritecProduct.DC,new BelritecProductInfo {LongName="Washington D.C.",ShortName="DC"}},
			{BelritecProduct.DE,new BelritecProductInfo {LongName="Delaware",ShortName="DE"}},
			{BelritecProduct.FL,new BelritecProductInfo {LongName="Florida",ShortName="FL"}},
			{BelritecProduct.GA,new BelritecProductInfo {LongName="Georgia",ShortName="GA"}},
			{BelritecProduct.HI,new BelritecProductInfo {LongName="Hawaii",ShortName="HI"}},
			{BelritecProduct.ID,new BelritecProductInfo {LongName="Idaho",ShortName="ID"}},
			{BelritecProduct.IL,new BelritecProductInfo {LongName="Illinois",ShortName="IL"}},
			{BelritecProduct.IN,new BelritecProductInfo {LongName="Indiana",ShortName="IN"}},
			{BelritecProduct.IA,new BelritecProductInfo {LongName="Iowa",ShortName="IA"}},
			{BelritecProduct.KS,new BelritecProductInfo {LongName="Kansas",ShortName="KS"}},
			{BelritecProduct.KY,new BelritecProductInfo {LongName="Kentucky",ShortName="KY"}},
			{BelritecProduct.LA,new BelritecProductInfo {LongName="Louisiana",ShortName="LA"}},
			{BelritecProduct.MA,new BelritecProductInfo {LongName="Massachusetts",ShortName="MA"}},
			{BelritecProduct.MD,new BelritecProductInfo {LongName="Maryland",ShortName="MD"}},
			{BelritecProduct.ME,new BelritecProductInfo {LongName="Maine",ShortName="ME"}},
			{BelritecProduct.MI,new BelritecProductInfo {LongName="Michigan",ShortName="MI"}},
			{BelritecProduct.MN,new BelritecProductInfo {LongName="Minnesota",ShortName="MN"}},
			{BelritecProduct.MO,new BelritecProductInfo {LongName="Missouri",ShortName="MO"}},
			{BelritecProduct.MS,new BelritecProductInfo {LongName="Mississippi",ShortName="MS"}},
			{BelritecProduct.MT,new BelritecProductInfo {LongName="Montana",ShortName="MT"}},
			{BelritecProduct.NE,new BelritecProductInfo {LongName="Nebraska",ShortName="NE"}},
			{BelritecProduct.NV,new BelritecProductInfo {LongName="Nevada",ShortName="NV"}},
			{BelritecProduct.NH,new BelritecProductInfo {LongName="New Hampshire",ShortName="NH"}},
			{BelritecProduct.NJ,new BelritecProductInfo {LongName="New Jersey",ShortName="NJ"}},
			{BelritecProduct.NM,new BelritecProductInfo {LongName="New Mexico",ShortName="NM"}},
			{BelritecProduct.NY,new BelritecProductInfo {LongName="New York",ShortName="NY"}},
			{BelritecProduct.NC,new BelritecProductInfo {LongName="North Carolina",ShortName="NC"}},
			{BelritecProduct.ND,new BelritecProductInfo {LongName="North Dakota",ShortName="ND"}},
			{BelritecProduct.OH,new BelritecProductInfo {LongName="Ohio",ShortName="OH"}},
			{BelritecProduct.OK,new BelritecProductInfo {LongName="Oklahoma",ShortName="OK"}},
			{BelritecProduct.OR,new BelritecProductInfo {LongName="Oregon",ShortName="OR"}},
			{BelritecProduct.PA,new BelritecProductInfo {LongName="Pennsylvania",ShortName="PA"}},
			{BelritecProduct.RI,new BelritecProductInfo {LongName="Rhode Island",ShortName="RI"}},
			{BelritecProduct.SC,new BelritecProductInfo {LongName="South Carolina",ShortName="SC"}},
			{BelritecProduct.SD,new BelritecProductInfo {LongName="South Dakota",ShortName="SD"}},
			{BelritecProduct.TN,new BelritecProductInfo {LongName="Tennessee",ShortName="TN"}},
			{BelritecProduct.TX,new BelritecProductInfo {LongName="Texas",ShortName="TX"}},
			{BelritecProduct.UT,new BelritecProductInfo {LongName="Utah",ShortName="UT"}},
			{BelritecProduct.VT,new BelritecProductInfo {LongName="Vermont",ShortName="VT"}},
			{BelritecProduct.VA,new BelritecProductInfo {LongName="Virginia",ShortName="VA"}},
			{BelritecProduct.WA,new BelritecProductInfo {LongName="Washington",ShortName="WA"}},
			{BelritecProduct.WV,new BelritecProductInfo {LongName="West Virginia",ShortName="WV"}},
			{BelritecProduct.WI,new BelritecProductInfo {LongName="Wisconsin",ShortName="WI"}},
			{BelritecProduct.WY,new BelritecProductInfo {LongName="Wyoming",ShortName="WY"}},
			{BelritecProduct.Unused1, new BelritecProductInfo {IsInContext=false}},
			//Michigan cities
			{BelritecProduct.BC,new BelritecProductInfo {LongName="Battle Creek",ShortName="BC",CityState=BelritecProduct.MI}},
			{BelritecProduct.DT,new BelritecProductInfo {LongName="Detroit",ShortName="DT",CityState=BelritecProduct.MI}},
			{BelritecProduct.FT,new BelritecProductInfo {LongName="Flint",ShortName="FT",CityState=BelritecProduct.MI}},
			{BelritecProduct.GR,new BelritecProductInfo {LongName="Grand Rapids",ShortName="GR", CityState=BelritecProduct.MI}},
			{BelritecProduct.HP,new BelritecProductInfo {LongName="Highland Park",ShortName="HP", CityState=BelritecProduct.MI}},
			{BelritecProduct.LN,new BelritecProductInfo {LongName="Lansing",ShortName="LN",CityState=BelritecProduct.MI}},
			{BelritecProduct.PT,new BelritecProductInfo {LongName="Pontiac",ShortName="PT",CityState=BelritecProduct.MI}},
			{BelritecProduct.SG,new BelritecProductInfo {LongName="Saginaw",ShortName="SG",CityState=BelritecProduct.MI}},
			{BelritecProduct.WL,new BelritecProductInfo {LongName="Walker",ShortName="WL",CityState=BelritecProduct.MI}},
			{BelritecProduct.BR,new BelritecProductInfo {LongName="Big Rapids",ShortName="BR",CityState=BelritecProduct.MI}},
			{BelritecProduct.HC,new BelritecProductInfo {LongName="Hamtramck",ShortName="HC",CityState=BelritecProduct.MI}},
			{BelritecProduct.IC,new BelritecProductInfo {LongName="Ionia",ShortName="IC",CityState=BelritecProduct.MI}},
			{BelritecProduct.JC,new BelritecProductInfo {LongName="Jackson",ShortName="JC",CityState=BelritecProduct.MI}},
			{BelritecProduct.MC,new BelritecProductInfo {LongName="Muskegon",ShortName="MC",CityState=BelritecProduct.MI}},
			{BelritecProduct.MH,new BelritecProductInfo {LongName="Muskegon Heights",ShortName="MH",CityState=BelritecProduct.MI}},
			{BelritecProduct.PC,new BelritecProductInfo {LongName="Portland City",ShortName="PC",CityState=BelritecProduct.MI}},
			{BelritecProduct.PH,new BelritecProductInfo {LongName="Port Huron",ShortName="PH",CityState=BelritecProduct.MI}},
			//Delaware cities
			{BelritecProduct.WM, new BelritecProductInfo {LongName = "Wilmington", ShortName = "WM", CityState = BelritecProduct.DE}},
			//PA cities
			{BelritecProduct.PI, new BelritecProductInfo {LongName="Pittsburg",ShortName="PI",CityState=BelritecProduct.PA}},
			{BelritecProduct.PL, new BelritecProductInfo {LongName="Philadelphia",ShortName="PL",CityState=BelritecProduct.PA}},
			{BelritecProduct.AC, new BelritecProductInfo {LongName="Albion City",ShortName="AC",CityState=BelritecProduct.MI}},
			{BelritecProduct.GC, new BelritecProductInfo {LongName="Grayling",ShortName="GC",CityState=BelritecProduct.MI}},
			{BelritecProduct.HU, new BelritecProductInfo {LongName="Hudson",ShortName="HU",CityState=BelritecProduct.MI}},
			{BelritecProduct.LP, new BelritecProductInfo {LongName="Lapeer",ShortName="LP",CityState=BelritecProduct.MI}},
			{BelritecProduct.SF, new BelritecProductInfo {LongName="Springfield",ShortName="SF",CityState=BelritecProduct.MI}},
			{BelritecProduct.BK, new BelritecProductInfo {LongName="Berkheimer",ShortName="BK",CityState=BelritecProduct.PA}},
			{BelritecProduct.GN, new BelritecProductInfo {LongName="Greencastle",ShortName="GN",CityState=BelritecProduct.PA}},
			{BelritecProduct.LC, new BelritecProductInfo {LongName="PA Local",ShortName="LC",CityState=BelritecProduct.PA}},
			{BelritecProduct.BH, new BelritecProductInfo {LongName="Benton Harbor", ShortName = "BH", CityState = BelritecProduct.MI}},
			{BelritecProduct.EL, new BelritecProductInfo {LongName="East Lansing", ShortName = "EL", CityState = BelritecProduct.MI}}
		};

		/// <summary>
		/// Matches text case-insensitively against the map: strings longer than three characters
		/// are compared with long names and shorter ones with short names, so "FED" or "mi" use
		/// short names and "michigan" or "Detroit" use long names; null or no match gives None.
		/// </summary>
		public static BelritecProduct ToBelritecProduct(this string product) {
			if (product == null) return BelritecProduct.None;
			string prod = product.ToLower();

			// Every long name in the map has at least four characters, so none is reachable
			// through the short-name path; a long name of three characters or fewer would never
			// match.
			if (product.Length > 3) {
				foreach (var pair in map)
					if (pair.Value.LongName.ToLower().Equals(prod)) return pair.Key;
				return BelritecProduct.None;
			}

			foreach (var pair in map)
				if (pair.Value.ShortName.ToLower().Equals(prod)) return pair.Key;
			return BelritecProduct.None;
		}

		/// <summary>
		/// Casts any value from 0 through 83 directly, so 23 gives MI and 54 gives DT; 52
		/// (Unused1), negatives, and 84 (All) or higher give None.
		/// </summary>
		public static BelritecProduct ToBelritecProduct(this int product) {
			if (product >= PRODUCT_MINIMUM && product<= PRODUCT_MAXIMUM) {
				if (product == (int) BelritecProduct.Unused1) return BelritecProduct.None;
				return (BelritecProduct) product;
			}

			return BelritecProduct.None;
		}

		/// <summary>
		/// Works like the int overload but has no lower check, since a byte cannot be negative;
		/// values from 84 through 255 give None.
		/// </summary>
		public static BelritecProduct ToBelritecProduct(this byte product) {
			if (product <= PRODUCT_MAXIMUM) {
				if (product == (int)BelritecProduct.Unused1) return BelritecProduct.None;
				return (BelritecProduct)product;
			}

			return BelritecProduct.None;
		}
	}
}

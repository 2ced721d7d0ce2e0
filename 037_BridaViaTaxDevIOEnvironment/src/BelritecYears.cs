/*
 * Derives the current and prior years, and the SOURCE and BELRITEC names, from one fixed two-digit
 * year, and converts between four-digit years and SOURCE names. The range helpers return inclusive
 * ascending lists, and the PY variants end at the current year.
 */
using System;
using System.Collections.Generic;

namespace BridaVia.TaxDev.IO.Environment {
	public static class BelritecYears {
		/// <summary>
		/// Every derived name and year below comes from this two-digit value, e.g. 19 gives 2019,
		/// SOURCE19 and BELRITEC19.
		/// </summary>
		public static int CurrentYY => 19;

		public static int CurrentYear => 2000 + CurrentYY;

		public static int PriorYY => CurrentYY - 1;

		public static int PriorYear => CurrentYear - 1;

		public static string SourceCY => $"SOURCE{CurrentYY:00}";

		public static string SourcePY => $"SOURCE{PriorYY:00}";

		public static string BelritecCY => $"BELRITEC{CurrentYY:00}";

		public static string BelritecPY => $"BELRITEC{PriorYY:00}";

		/// <summary>
		/// Keeps only the last two digits, so 2005 and 1905 both give "SOURCE05".
		/// </summary>
		public static string GetSourceYYFromYear(this int year) {
			int CurYY = year % 100;
			return $"SOURCE{CurYY:00}";
		}

		/// <summary>
		/// Needs exactly eight characters and parses the last two without checking the prefix;
		/// null, any other length or a failed parse gives -1. Values above CurrentYY map to the
		/// 1900s, so "SOURCE98" gives 1998 and "SOURCE19" gives 2019.
		/// </summary>
		public static int GetYearFromSourceYY(this string source) {
			int year = -1;
			if (source?.Length != 8) return year;
			if (!int.TryParse(source.Substring(6), out year)) return -1;

			if (year > CurrentYY) return 1900 + year;
			return 2000 + year;
		}

		/// <summary>
		/// Starts at the smaller bound but always stops at last, so (2017, 2019) gives "2017",
		/// "2018", "2019", while (2021, 2019) gives only "2019".
		/// </summary>
		public static List<string> GetYearListFromRange(int first, int last) {
			var ret = new List<string>();
			int notLast = first > last ? last : first;
			for (int i = notLast; i <= last; ++i) ret.Add($"{i:0000}");
			return ret;
		}

		public static List<string> GetYearListFromPY(this int priorYear) => GetYearListFromRange(priorYear,CurrentYear);

		public static List<string> GetSourceListFromRange(int first, int last) {
			var ret = new List<string>();

			int notLast = first > last ? last : first;
			for(int i=notLast; i<=last; ++i) {
				string dbName = GetSourceYYFromYear(i);
				ret.Add(dbName);
			}
			return ret;
		}

		public static List<string> GetSourceListFromPY(this int priorYear) => GetSourceListFromRange(priorYear,CurrentYear);
	}
}

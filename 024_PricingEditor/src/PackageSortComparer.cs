/*
 * Orders drop-down items by where their value sits in a fixed package list.
 */
using System;
using System.Collections.Generic;

namespace PricingEditor
{
	public class PackageSortComparer : IComparer<CustomDropDownItem>
	{
		private List<string> packageOrder = new List<string>
		{
			"PER",
			"FID",
			"CRP",
			"SBS",
			"PTR",
			"TEX",
			"EST"
		};

		public int Compare(CustomDropDownItem item1, CustomDropDownItem item2)
		{
			// Values not in the list give -1, so they sort before listed ones.
			return packageOrder.IndexOf(item1.value) - packageOrder.IndexOf(item2.value);
		}
	}
}

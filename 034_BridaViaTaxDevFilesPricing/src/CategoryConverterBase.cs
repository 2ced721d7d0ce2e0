/*
 * Turns a category code into its label by list position, and a label back into its code.
 * Out-of-range codes show as "All forms only" and an unknown label gives -1. "NOT USED" always
 * converts back to 2, its first position.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace BridaVia.TaxDev.Files.Pricing
{
    public abstract class CategoryConverterBase
    {

        public static readonly List<string> categories =
            new List<string> {
                "All forms only", "Forms", "NOT USED", "EF", "Bank", "NOT USED", "NOT USED",
                "Worksheets", "Miscellaneous", "Statements", "Per Item Charges"
            };

        public Object Convert(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            return convert((int)value);
        }

        public Object ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            return categories.IndexOf((string)value);
        }

        public static string convert(int value)
        {
            if (value > -1 && value < categories.Count)
                return categories[value];

            return categories[0];
        }

    }
}

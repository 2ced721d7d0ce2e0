/*
 * Maps an allow-per-item code to its display label and back, in the Convert/ConvertBack shape of a
 * value converter. Codes outside 0 to 3 show as "Per Item", and an unknown label converts back to
 * -1.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace BridaVia.TaxDev.Files.Pricing
{
    public abstract class AllowPerItemConverterBase
    {

        public static readonly List<string> allowPerItems = new List<string> { "Per Item", "None", "Per Form", "Both" };

        public Object Convert(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            return convert((int)value);
        }

        public Object ConvertBack(Object value, Type targetType, Object parameter, CultureInfo culture)
        {
            return allowPerItems.IndexOf((string)value);
        }

        public static string convert(int value)
        {
            if (value > -1 && value < allowPerItems.Count)
                return allowPerItems[value];

            return allowPerItems[0];
        }

    }
}

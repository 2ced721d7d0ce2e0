/*
 * Converts colours to and from hexadecimal text: reading accepts six digits (made opaque) or eight
 * digits (alpha first), and writing always gives eight digits, so written text reads back
 * unchanged.
 */
using System.Drawing;
using System.Globalization;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// Colours as hex text: "#RRGGBB" or "AARRGGBB" (as in SchColors.cfg), with or without "#".
    /// </summary>
    public class CalendarColorTable
    {
        public static Color FromHex(string hex)
        {
            // Null becomes empty and then fails the length check with a FormatException; TrimStart
            // drops every leading '#'.
            string h = (hex ?? "").Trim().TrimStart('#');
            if (h.Length != 6 && h.Length != 8)
                throw new FormatException("Not a hex colour: " + hex);
            int value = int.Parse(h, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            // Six digits parse with alpha byte 0, so alpha is forced to 255: "#336699" gives
            // 0x00336699, which is then drawn opaque.
            return h.Length == 6 ? Color.FromArgb(255, Color.FromArgb(value)) : Color.FromArgb(value);
        }

        public static string ToHex(Color color)
        {
            // Uppercase, with no '#', and always with the alpha pair.
            return color.ToArgb().ToString("X8", CultureInfo.InvariantCulture);
        }
    }
}

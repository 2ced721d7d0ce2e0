/*
 * Shared FontFamily instances for Calibri, Arial and Courier New, each built once and reused.
 */
using System.Windows;
using System.Windows.Media;

namespace Wpf.MelleTix
{
    public class FontConstants
    {
        public static readonly FontFamily Calibri = new FontFamily("Calibri");
        public static readonly FontFamily Arial = new FontFamily("Arial");
        public static readonly FontFamily CourierNew = new FontFamily("Courier New");
    }
}

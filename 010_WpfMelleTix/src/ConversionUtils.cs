using System.IO;
using System.Windows.Media.Imaging;

namespace Wpf.MelleTix
{
    /// <summary>
    /// This class handles conversions to and from WPF pixels
    /// </summary>
    public class ConversionUtils
    {
        /// <summary>
        /// Goes through a PNG stream; OnLoad reads the whole stream during EndInit, so the image
        /// stays usable after the using block disposes it.
        /// </summary>
        internal static BitmapImage BitmapToImageSource(System.Drawing.Bitmap bitmap)
        {
            using (MemoryStream memory = new MemoryStream())
            {
                bitmap.Save(memory, System.Drawing.Imaging.ImageFormat.Png);
                memory.Position = 0;
                BitmapImage bitmapimage = new BitmapImage();
                bitmapimage.BeginInit();
                bitmapimage.StreamSource = memory;
                bitmapimage.CacheOption = BitmapCacheOption.OnLoad;
                bitmapimage.EndInit();
                return bitmapimage;
            }
        }

        /// <summary>
        /// Converts DPIs from the print DPI to the wpf DPI
        /// </summary>
        public static double ToWpfDPI(double value)
        {
            // Print pixels to WPF pixels: 300 print pixels / 3.125 = 96.
            return (value / ConversionConstants.DpiConv);
        }

        /// <summary>
        /// Converts columns to wpf pixels
        /// </summary>
        public static double ColumnToPixel(double column, double  DPI = 96)
        {
            // Ten columns per inch: column 5 at 96 DPI is 5 * 9.6 = 48 pixels.
            return column * (DPI / 10);
        }

        /// <summary>
        /// Converts wpf pixels to columns
        /// </summary>
        public static double PixelToColumn(double pixel, double DPI = 96)
        {
            // Inverse of ColumnToPixel; the same DPI must be passed both ways or values drift.
            return pixel / (DPI / 10);
        }

        /// <summary>
        /// Converts rows to wpf pixels
        /// </summary>
        public static double RowToPixel(double row, double DPI = 96)
        {
            // Six rows per inch: row 3 at 96 DPI is 3 * 16 = 48 pixels.
            return row * (DPI / 6);
        }

        /// <summary>
        /// Converts wpf pixels to rows
        /// </summary>
        public static double PixelToRow(double pixel, double DPI = 96)
        {
            // Inverse of RowToPixel; fractional results mean the pixel falls inside a row.
            return pixel / (DPI / 6);
        }
    }
}

/*
 * Converts between character-grid positions and pixels or points. A column is a tenth and a row a
 * sixth of DPI, so at 72 DPI column 10 is 72 points. PDF field heights use a seventh instead.
 */
namespace Wpf.MelleTix
{
	class ConversionConstants
	{
		//Constants to convert columns and rows to pixels
		internal static readonly double WpfDpi = 96.0d;
		internal static readonly double DpiConv = 300.0d / WpfDpi;
		internal static readonly double RowF = WpfDpi / 6.0d;
		internal static readonly double ColumnF = WpfDpi / 10.0d;
		internal static readonly double PdfDPI = 72.0d;
		internal static readonly double PdfRowF = PdfDPI / 7.0d;
		internal static readonly double PdfColumnF = PdfDPI / 10.0d;
		internal static readonly int PageHeight = 1056;
		/// <summary>
		/// Both helpers scale a 300-DPI pixel value down to 96 DPI and add a small fixed offset.
		/// </summary>
		public static double XPosition(double x) => x / DpiConv + RowF * .2;
		public static double YPosition(double y) => y / DpiConv + ColumnF * 1.3;

		public static double ColumnToPixel(double column, double DPI = 300.0d) => column * (DPI / 10.0d);
		public static double PixelToColumn(double pixel, double DPI = 300.0d) => pixel / (DPI / 10.0d);

		public static double RowToPixel(double row, double DPI = 300.0d) => row * (DPI / 6.0d);
		public static double PixelToRow(double pixel, double DPI = 300.0d) => pixel / (DPI / 6.0d);
	}
}

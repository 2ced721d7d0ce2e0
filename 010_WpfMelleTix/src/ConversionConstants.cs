using System;
using System.Windows;
using System.Windows.Media;

namespace Wpf.MelleTix
{
    /// <summary>
    /// This class defines the standard constants for the pixel generating
    /// and conversions  
    /// </summary>
    public class ConversionConstants
    {
        /// <summary>
        /// The standard DPI is 96.  
        /// </summary>
        public static readonly Double WpfDpi = 96;

        /// <summary>
        /// Print DPI
        /// </summary>
        public static readonly Double PrintDpi = 300;

        /// <summary>
        /// Print pixels per WPF pixel: 300 / 96 = 3.125.
        /// </summary>
        public static readonly Double DpiConv = PrintDpi / WpfDpi;

        /// <summary>
        /// WPF pixels per print pixel: 96 / 300 = 0.32, the inverse of DpiConv.
        /// </summary>
        public static readonly Double Scale = WpfDpi / PrintDpi;

        /// <summary>
        /// The number of wpf pixels per row
        /// </summary>
        public static readonly Double RowF = WpfDpi / 6;

        /// <summary>
        /// The number of wpf pixels per column
        /// </summary>
        public static readonly Double ColumnF = WpfDpi / 10;

        /// <summary>
        /// This variable is used when creating scaled geometries
        /// </summary>
        public static readonly ScaleTransform ScaledGylph = new ScaleTransform(Scale, Scale);
        
        /// <summary>
        /// Each pdf page is 11" x 8.5".
        /// </summary>
        public static readonly int PageHeight = 1056;
    }
}

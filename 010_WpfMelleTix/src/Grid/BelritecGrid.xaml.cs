/*
 * Draws a ruled background one or two page widths wide and one or two page heights tall: dashed
 * light blue column and row lines, every fifth one solid and numbered, and in duplex mode a black
 * line between front and back. IsLandscape, IsDuplex and DuplexCutoff all route their change
 * callback to IsGridPropertyChanged. That callback rebuilds every child of the grid panel through
 * DrawGrid. The constructor draws once because property defaults never raise the callback. Spacing
 * comes from ConversionConstants, which the layout canvas also uses for its positions.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

namespace Wpf.MelleTix.Grid
{
    /// <summary>
    /// Interaction logic for BelritecGrid.xaml
    /// </summary>
    public partial class BelritecGrid : System.Windows.Controls.UserControl
    {
        #region Dependency Properties
        // Using a DependencyProperty as the backing store for Landscape.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty LandscapeProperty =
            DependencyProperty.Register("IsLandscape", typeof(bool),
            typeof(BelritecGrid),
             new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsGridPropertyChanged, DefaultValue = false });

        /// <summary>
        /// Registered under the name IsLandscape, and bindings to it are two-way unless a binding
        /// says otherwise.
        /// </summary>
        public bool IsLandscape
        {
            get { return (bool)GetValue(LandscapeProperty); }
            set { SetValue(LandscapeProperty, value); }
        }

        // Using a DependencyProperty as the backing store for IsDuplex.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty DuplexProperty =
            DependencyProperty.Register("IsDuplex", typeof(bool),
            typeof(BelritecGrid),
             new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsGridPropertyChanged, DefaultValue = false });

        public bool IsDuplex
        {
            get { return (bool)GetValue(DuplexProperty); }
            set { SetValue(DuplexProperty, value); }
        }

        // Using a DependencyProperty as the backing store for Cutoff.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty DuplexCutoffProperty =
            DependencyProperty.Register("DuplexCutoff", typeof(int),
            typeof(BelritecGrid),
             new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsGridPropertyChanged, DefaultValue = 1080});

        public int DuplexCutoff
        {
            get { return (int)GetValue(DuplexCutoffProperty); }
            set { SetValue(DuplexCutoffProperty, value); }
        }
        #endregion

        /// <summary>
        /// The callback runs only when a value differs from its previous one, so without the call
        /// below the default portrait, simplex grid would never be drawn.
        /// </summary>
        public BelritecGrid()
        {
            InitializeComponent();
            
            // Draw grid on first startup
            DrawGrid();
        }

        /// <summary>
        /// All three properties share this callback, so any change rebuilds the whole grid rather
        /// than patching it; objects of other types are ignored.
        /// </summary>
        public static void IsGridPropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
        {
            if (obj is BelritecGrid) ((BelritecGrid)obj).DrawGrid();
        }

        /// <summary>
        /// Each call clears the grid first, so repeated redraws replace earlier lines instead of
        /// stacking them.
        /// </summary>
        public void DrawGrid()
        {
            // Constants
            int Width = (IsLandscape ? 2 : 1);
            double WidthScale = (IsLandscape ? 1.45 : 1);
            int Height = (IsDuplex ? 2 : 1);
            DoubleCollection DashArray = new DoubleCollection() { 4, 4 };            

            Brush c1 = System.Windows.Media.Brushes.LightSkyBlue;
            Brush c2 = System.Windows.Media.Brushes.LightSkyBlue;
            Brush blk = System.Windows.Media.Brushes.Black;

            grid.Children.Clear();

            // Portrait gives 8.5 × WpfDpi; landscape doubles it and divides by 1.45, giving 17 /
            // 1.45 ≈ 11.72 × WpfDpi.
            double GRIDWIDTH = 8.5 * ConversionConstants.WpfDpi * Width/ WidthScale;
            // Duplex doubles the height to 22 × WpfDpi so front and back stack vertically.
            double GRIDHEIGHT = 11 * ConversionConstants.WpfDpi * Height;

            grid.Height = GRIDHEIGHT;
            grid.Width = GRIDWIDTH;

            // Top
            for (int i = IsLandscape ? 125 : 83, counter = 2; counter < i; counter++)
            {
                // Columns 2 through 82 in portrait, or 2 through 124 in landscape; each vertical
                // line starts at y = 20, leaving a band above it for the column numbers.
                Line l = new Line()
                {
                    Stroke = c1,
                    X1 = counter * ConversionConstants.ColumnF,
                    X2 = counter * ConversionConstants.ColumnF,
                    Y1 = 20,
                    Y2 = GRIDHEIGHT
                };

                // Example: column 13 stays dashed, while column 15 stays solid and gets the label
                // 15, placed five units left of its line.
                if (counter % 5 != 0)
                {
                    l.Stroke = c2;
                    l.StrokeDashArray = DashArray;
                }
                else
                {
                    TextBlock numberBlock = new TextBlock()
                    {
                        Text = counter.ToString(),
                        Foreground = Brushes.Black
                    };
                    Canvas.SetLeft(numberBlock, l.X1 - 5);
                    grid.Children.Add(numberBlock);
                }

                // The label is added before its line, so the line draws over it.
                grid.Children.Add(l);
            }

            // Left
            for (int i = 66 * (IsDuplex ? 2 : 1), counter = 2; counter < i; counter++)
            {
                // Rows 2 through 65, or through 131 in duplex; each horizontal line starts at x =
                // 20, leaving room for the row numbers on the left.
                Line l = new Line()
                {
                    Stroke = c1,
                    X1 = 20,
                    X2 = GRIDWIDTH,
                    Y1 = counter * ConversionConstants.RowF,
                    Y2 = counter * ConversionConstants.RowF
                };

                if (counter % 5 != 0)
                {
                    l.Stroke = c2;
                    l.StrokeDashArray = DashArray;
                }
                else
                {
                    TextBlock numberBlock = new TextBlock()
                    {
                        Text = counter.ToString(),
                        Foreground = Brushes.Black
                    };

                    // Moves the label eight units above its row line.
                    Canvas.SetTop(numberBlock, l.Y1 - 8);
                    grid.Children.Add(numberBlock);
                }

                grid.Children.Add(l);
            }

            // The separator is drawn at PageHeight pixels, the same offset the layout canvas uses
            // for the back side; DuplexCutoff is not read here.
            if (IsDuplex)
            {
                // Add a horizontal line to separate front and back
                Line dl = new Line()
                {
                    Stroke = blk,
                    X1 = 0,
                    X2 = GRIDWIDTH + 20,
                    Y1 = ConversionConstants.PageHeight,
                    Y2 = ConversionConstants.PageHeight
                };

                // Added last, so it draws above the grid lines it crosses.
                grid.Children.Add(dl);
            }
        }
    }
}

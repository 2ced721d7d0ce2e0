/*
 * Turns layout elements into WPF shapes and text on two panels: ldslate for the front and
 * ldduplexslate for the back, which is shifted down one page height. Content arrives in one of two
 * ways. Source or DuplexSource can hold a file path, which UpdateSource or UpdateDuplexSource
 * reads through LDFile. LDContent or LDDuplexContent can hold a ready element list. Both ways
 * clear their panel before drawing, so for each side the property changed last decides what is
 * shown. DrawLDElements sends each element by runtime type to a Make method, which builds it and
 * places it with Canvas.Left and Canvas.Top after converting source units to WPF pixels.
 */
using BridaVia.TaxDev.Files.LD;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;

namespace Wpf.MelleTix.LD
{
    /// <summary>
    /// Interaction logic for LDStaticCanvas.xaml
    /// </summary>
    public partial class LDStaticCanvas : System.Windows.Controls.UserControl
    {
        #region Dependency Properties
        /// <summary>
        /// Element list for the front panel. Assigning a new list redraws the panel, but adding to
        /// the current list does not, because only replacing the value raises the change callback.
        /// </summary>
        public List<ILDElement> LDContent
        {
            get { return (List<ILDElement>)GetValue(LDContentProperty); }
            set { SetValue(LDContentProperty, value); }
        }

        public List<ILDElement> LDDuplexContent
        {
            get { return (List<ILDElement>)GetValue(LDDuplexContentProperty); }
            set { SetValue(LDDuplexContentProperty, value); }
        }

        /// <summary>
        /// Path of the file read into the front panel whenever this value changes.
        /// </summary>
        public string Source
        {
            get { return (string)GetValue(SourceProperty) as string; }
            set { SetValue(SourceProperty, value); }
        }

        public string DuplexSource
        {
            get { return (string)GetValue(DuplexSourceProperty) as string; }
            set { SetValue(DuplexSourceProperty, value); }
        }

        // Using a DependencyProperty as the backing store for LDContent.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty LDContentProperty =
            DependencyProperty.Register("LDContent", typeof(List<ILDElement>), typeof(LDStaticCanvas),
                new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsLDContentPropertyChanged });

        // Using a DependencyProperty as the backing store for LDDuplexContent.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty LDDuplexContentProperty =
            DependencyProperty.Register("LDDuplexContent", typeof(List<ILDElement>), typeof(LDStaticCanvas),
                new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsLDDuplexContentPropertyChanged });

        // Using a DependencyProperty as the backing store for Source.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty SourceProperty =
            DependencyProperty.Register("Source", typeof(string), typeof(LDStaticCanvas),
             new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsSourcePropertyChanged });

        // Using a DependencyProperty as the backing store for DuplexSource.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty DuplexSourceProperty =
            DependencyProperty.Register("DuplexSource", typeof(string), typeof(LDStaticCanvas),
            new FrameworkPropertyMetadata { BindsTwoWayByDefault = true, PropertyChangedCallback = IsDuplexSourcePropertyChanged });
        #endregion

        private static void IsDuplexSourcePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var obj = d as LDStaticCanvas;
            if (obj != null) obj.UpdateDuplexSource();
        }

        private static void IsSourcePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var obj = d as LDStaticCanvas;
            if (obj != null) obj.UpdateSource();
        }
        /// <summary>
        /// Clears before drawing so a new list replaces the old elements instead of stacking on
        /// them; a null list leaves the canvas cleared.
        /// </summary>
        private static void IsLDContentPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var obj = d as LDStaticCanvas;
            if (obj != null)
            {
                obj.ldslate.Children.Clear();
                if (obj.LDContent != null) obj.DrawLDElements(obj.ldslate.Children, obj.LDContent);
            }
        }

        /// <summary>
        /// Mirrors IsLDContentPropertyChanged for the back panel.
        /// </summary>
        private static void IsLDDuplexContentPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var obj = d as LDStaticCanvas;
            if (obj != null)
            {
                obj.ldduplexslate.Children.Clear();
                if (obj.LDDuplexContent != null) obj.DrawLDElements(obj.ldduplexslate.Children, obj.LDDuplexContent);
            }
        }


        public LDStaticCanvas()
        {
            // Must run first because it creates ldslate and ldduplexslate, which the following
            // lines use. The back panel is then moved down by PageHeight, the same offset at which
            // the grid draws its duplex separator.
            InitializeComponent();
            // For duplex
            ldduplexslate.RenderTransform = new TranslateTransform(0, ConversionConstants.PageHeight);

            // Draws from whatever Source and DuplexSource hold at construction, since defaults
            // never raise the change callbacks.
            UpdateSource();
            UpdateDuplexSource();
        }


        /// <summary>
        /// Reads the file named by Source and draws its elements; unlike TryOpen, any exception
        /// from LDFile.Read passes on to the caller.
        /// </summary>
        public void UpdateSource()
        {
            // Clear children
            ldslate.Children.Clear();

            LDFile ld = new LDFile();
            ld.Read(Source);
            DrawLDElements(ldslate.Children, ld.LDElements);            
        }

        public void UpdateDuplexSource()
        {
            // Clear children
            ldduplexslate.Children.Clear();

            LDFile ld = new LDFile();
            ld.Read(DuplexSource);
            DrawLDElements(ldduplexslate.Children, ld.LDElements);    
        }

        /// <summary>
        /// Returns the read file, or null when the path is null or empty or when reading throws, so
        /// callers must check for null; the exception itself is discarded.
        /// </summary>
        public LDFile TryOpen(string path)
        {
            if (!string.IsNullOrEmpty(path))
            {
                try
                {
                    LDFile dm = new LDFile();
                    dm.Read(path);
                    return dm;
                }
                catch (Exception)
                {
                }
            }

            return null;
        }

        /// <summary>
        /// Same type dispatch as DrawLDElements, but it takes the elements from an LDFile.
        /// </summary>
        void DrawLD(UIElementCollection target, LDFile source)
        {
            foreach (var cur in source.LDElements)
            {
                if (cur is LDText)
                {
                    var newText = MakeText((LDText)cur);
                    target.Add(newText);
                }
                else if (cur is LDLine)
                {
                    var newLine = MakeLine((LDLine)cur);
                    target.Add(newLine);
                }
                else if (cur is LDCheckbox)
                {
                    var newCheckbox = MakeCheckbox((LDCheckbox)cur);
                    target.Add(newCheckbox);
                }
                else if (cur is LDLeaderDots)
                {
                    var newDots = MakeDots((LDLeaderDots)cur);
                    target.Add(newDots);
                }
                else if (cur is LDGlyph)
                {
                    var newGlyph = MakeGlyph((LDGlyph)cur);
                    target.Add(newGlyph);
                }
                else if (cur is LDShader)
                {
                    var newShader = MakeShader((LDShader)cur);
                    target.Add(newShader);
                }
            }
        }

        /// <summary>
        /// Adds one WPF element per recognised element, in list order, so later entries draw on
        /// top; elements of any other type are skipped. The source must not be null, which the
        /// content callbacks check before calling.
        /// </summary>
        void DrawLDElements(UIElementCollection target, List<ILDElement> source)
        {
            foreach (var cur in source)
            {
                if (cur is LDText)
                {
                    var newText = MakeText((LDText)cur);
                    target.Add(newText);
                }
                else if (cur is LDLine)
                {
                    var newLine = MakeLine((LDLine)cur);
                    target.Add(newLine);
                }
                else if (cur is LDCheckbox)
                {
                    var newCheckbox = MakeCheckbox((LDCheckbox)cur);
                    target.Add(newCheckbox);
                }
                else if (cur is LDLeaderDots)
                {
                    var newDots = MakeDots((LDLeaderDots)cur);
                    target.Add(newDots);
                }
                else if (cur is LDGlyph)
                {
                    var newGlyph = MakeGlyph((LDGlyph)cur);
                    target.Add(newGlyph);
                }
                else if (cur is LDShader)
                {
                    var newShader = MakeShader((LDShader)cur);
                    target.Add(newShader);
                }
            }
        }

        /// <summary>
        /// Stretches a run of Courier New dots so that it spans exactly DotLength columns.
        /// </summary>
        TextBlock MakeDots(LDLeaderDots entry)
        {
            double fontSize = 13.3;
            Typeface f = new Typeface(FontConstants.CourierNew, FontStyles.Normal, FontWeights.Normal, FontStretches.Normal);
            // Natural width of the run: the measured width of one dot times DotLength.
            double Width = new FormattedText(".", System.Globalization.CultureInfo.CurrentCulture, FlowDirection.LeftToRight, f, fontSize, Brushes.Black).Width * entry.DotLength;

            TextBlock result = new TextBlock()
            {
                FontFamily = FontConstants.CourierNew,
                FontSize = fontSize,
                Text = new String('.', entry.DotLength),                
                MaxWidth = ConversionConstants.ColumnF * entry.DotLength
            };

            // The scale is target width divided by natural width, and DotLength cancels out, so
            // the factor is ColumnF over one dot's width; if a dot measured half a column, every
            // run would be stretched twofold.
            result.RenderTransform = new ScaleTransform(result.MaxWidth / Width, 1.0);

            // Starts half a column to the left and a twentieth of a row below the entry's cell, at
            // 96 dpi.
            Canvas.SetLeft(result, ConversionUtils.ColumnToPixel(entry.Column - .5, 96));
            Canvas.SetTop(result, ConversionUtils.RowToPixel(entry.Row + .05, 96));

            return result;
        }

        /// <summary>
        /// Size follows the BoxSize code: S gives 32 × 52, T gives 32 × 38, and any other value,
        /// null included, gives 45 × 52. All sizes are in source units converted by ToWpfDPI.
        /// </summary>
        Rectangle MakeCheckbox(LDCheckbox entry)
        {
            Rectangle result = new Rectangle();

            // Copies the control's current Foreground brush. The same holds in MakeLine and
            // MakeText, so a later Foreground change does not reach elements already drawn.
            result.Stroke = Foreground;
            result.StrokeThickness = ConversionUtils.ToWpfDPI(2);            
            switch (entry.BoxSize)
            {
                case "S":
                    result.Width = ConversionUtils.ToWpfDPI(32);
                    result.Height = ConversionUtils.ToWpfDPI(52);
                    break;
                case "T":
                    result.Width = ConversionUtils.ToWpfDPI(32);
                    result.Height = ConversionUtils.ToWpfDPI(38);
                    break;
                default:
                    result.Width = ConversionUtils.ToWpfDPI(45);
                    result.Height = ConversionUtils.ToWpfDPI(52);
                    break;
            }

            Canvas.SetLeft(result, ConversionUtils.ToWpfDPI(entry.X));
            Canvas.SetTop(result, ConversionUtils.ToWpfDPI(entry.Y));

            return result;
        }

        /// <summary>
        /// A gray block at 80 % opacity whose Width and Height count columns and rows, converted at
        /// 96 dpi like its position.
        /// </summary>
        Rectangle MakeShader(LDShader entry)
        {
            Rectangle result = new Rectangle()
            {
                Width = ConversionUtils.ColumnToPixel(entry.Width, 96),
                Height = ConversionUtils.RowToPixel(entry.Height, 96),
                Fill = Brushes.Gray,
                Opacity = 0.8
            };

            Canvas.SetLeft(result, ConversionUtils.ColumnToPixel(entry.Column, 96));
            Canvas.SetTop(result, ConversionUtils.RowToPixel(entry.Row, 96));

            return result;
        }

        Line MakeLine(LDLine cur)
        {
            Line newLine = new Line();

            newLine.Stroke = Foreground;
            // Thickness and coordinates become pixels by dividing by DpiConv.
            newLine.StrokeThickness = cur.RealThickness / ConversionConstants.DpiConv;

            // A horizontal line extends RealLength along X and a vertical one along Y. For
            // example, a horizontal line at X 200 with RealLength 100 runs from 200/DpiConv to
            // 300/DpiConv before the shift below.
            if (cur.IsHorizontal)
            {
                newLine.X1 = cur.X / ConversionConstants.DpiConv;
                newLine.X2 = (cur.X + cur.RealLength) / ConversionConstants.DpiConv;
                newLine.Y1 = cur.Y / ConversionConstants.DpiConv;
                newLine.Y2 = newLine.Y1;
            }
            else
            {
                newLine.X1 = cur.X / ConversionConstants.DpiConv;
                newLine.X2 = newLine.X1;
                newLine.Y1 = cur.Y / ConversionConstants.DpiConv;
                newLine.Y2 = (cur.Y + cur.RealLength) / ConversionConstants.DpiConv;
            }

            // Hacky
            newLine.X1 += 4;
            // Both endpoints get the same shift, so the line moves without changing its length.
            newLine.X2 += 4;
            newLine.Y1 += 13;
            newLine.Y2 += 13;

            return newLine;
        }

        TextBlock MakeText(LDText cur)
        {
            // Font code F selects Courier New and any other code selects Arial; the size is
            // RealSize divided by DpiConv.
            TextBlock newText = new TextBlock()
            {
               Foreground = Foreground,
                FontFamily = cur.Font == "F" ? FontConstants.CourierNew : FontConstants.Arial,
                FontSize = cur.RealSize / ConversionConstants.DpiConv,
            };

            // Each block becomes one Run, in order, with bold, italic and underline set per block,
            // so mixed formatting stays within one TextBlock.
            foreach (LDText.Block block in cur.LDTextBlocks)
            {
                Run newRun = new Run();
                newRun.Text = block.Text;

                if (block.IsBold) newRun.FontWeight = FontWeights.Bold;
                if (block.IsItalic) newRun.FontStyle = FontStyles.Italic;
                if (block.IsUnderlined) newRun.TextDecorations = System.Windows.TextDecorations.Underline;

                newText.Inlines.Add(newRun);
            }

            // Add rotation
            if (cur.Rotation > 0) newText.RenderTransform = new RotateTransform(cur.Rotation);

            // Add X and Y
            Canvas.SetLeft(newText, cur.X / ConversionConstants.DpiConv + (ConversionConstants.RowF) * 0.2);
            // After conversion a fixed offset is added to each coordinate: a fifth of RowF to X
            // and 1.3 × ColumnF to Y. Only positive rotations are applied, and they turn about the
            // block's top-left corner.
            Canvas.SetTop(newText, cur.Y / ConversionConstants.DpiConv + (ConversionConstants.ColumnF) * 1.3);

            return newText;
        }

        /// <summary>
        /// When GetBitmap returns null, the result is an empty Image with no source or position,
        /// and DrawLDElements still adds it to the panel.
        /// </summary>
        Image MakeGlyph(LDGlyph entry)
        {
            System.Drawing.Bitmap bmp = entry.GetBitmap();

            Image result = new Image();
            // Hacky, but no way to correctly draw it without knowing exactly how many bytes a chunk has
            if (bmp != null)
            {
                result.Source = ConversionUtils.BitmapToImageSource(entry.GetBitmap());
                result.RenderTransform = ConversionConstants.ScaledGylph;

                // The offsets of 15 and 37 source units are added before conversion, whereas
                // MakeText and MakeLine add theirs after it.
                Canvas.SetLeft(result, ConversionUtils.ToWpfDPI(entry.X + 15));
                Canvas.SetTop(result, ConversionUtils.ToWpfDPI(entry.Y + 37));
            }

            return result;
        }
    }
}

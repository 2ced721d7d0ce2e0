/*
 * Draws one element as a one-row box whose label and colours come from nine dependency properties.
 * Every property uses the same change callback, which calls Update; Update picks one of three
 * renderers by DisplayMode. Each renderer sets the text, the text brush and the inner background
 * from brush keys looked up in this element's own Resources dictionary, not in its ancestors. The
 * constructor sizes the box and renders it once before any property changes.
 */
using System.Windows;
using System.Windows.Media;

namespace Wpf.MelleTix.PG
{
    /// <summary>
    /// Interaction logic for Element.xaml
    /// </summary>
    public partial class Element
    {
        /// <summary>
        /// Shown as-is in Regular mode; with no default it starts null, so the label starts empty.
        /// </summary>
        public static readonly DependencyProperty TextProperty =
            DependencyProperty.Register("Text", typeof(string), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault      = true,
                    PropertyChangedCallback   = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        /// <summary>
        /// Defaults to an empty string so SetRegular's Contains check has a value before any
        /// binding sets it; in Regular mode a capital E anywhere in it picks the EFBrush
        /// background.
        /// </summary>
        public static readonly DependencyProperty VariableProperty =
            DependencyProperty.Register("Variable", typeof(string), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    DefaultValue = "",
                    BindsTwoWayByDefault = true,
                    PropertyChangedCallback = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        /// <summary>
        /// Only compared against 10, in SetRegular, where 10 gives the EFBrush background just as
        /// an E in Variable does; defaults to 0.
        /// </summary>
        public static readonly DependencyProperty ElementFontProperty =
            DependencyProperty.Register("ElementFont", typeof(int), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault      = true,
                    PropertyChangedCallback   = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        /// <summary>
        /// Registered under the name ForceZero, which the ForceZero wrapper reads and writes; its
        /// value picks the Regular-mode text brush.
        /// </summary>
        public static readonly DependencyProperty FormattingProperty =
            DependencyProperty.Register("ForceZero", typeof(string), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault      = true,
                    PropertyChangedCallback   = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        public static readonly DependencyProperty ElementNumberProperty =
            DependencyProperty.Register("ElementNumber", typeof(string), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault    = true,
                    PropertyChangedCallback = new PropertyChangedCallback(IsElementPropertyChanged)
                });
        /// <summary>
        /// Shown in brackets in EFID mode, and in XML mode when XmlName is null or empty; EFID 12
        /// reads [12].
        /// </summary>
        public static readonly DependencyProperty EFIdProperty =
            DependencyProperty.Register("EFID", typeof(string), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault      = true,
                    PropertyChangedCallback   = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        /// <summary>
        /// Null or empty counts as unbound: when not selected it gives the UnboundXML background in
        /// XML and EFID modes.
        /// </summary>
        public static readonly DependencyProperty XmlNameProperty =
            DependencyProperty.Register("XmlName", typeof(string), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault = true,
                    PropertyChangedCallback = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        /// <summary>
        /// Defaults to the enum's zero value; Update sends Regular and XML to their own renderers
        /// and every other value to SetEFID.
        /// </summary>
        public static readonly DependencyProperty DisplayModeProperty =
            DependencyProperty.Register("DisplayMode", typeof(DisplayMode), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault    = true,
                    PropertyChangedCallback = new PropertyChangedCallback(IsElementPropertyChanged)
                });
        /// <summary>
        /// When true, every mode paints the Selected background, overriding the binding and font
        /// checks; the text brush is still chosen as usual.
        /// </summary>
        public static readonly DependencyProperty IsSelectedProperty =
            DependencyProperty.Register("IsSelected", typeof(bool), typeof(Element),
                new FrameworkPropertyMetadata
                {
                    BindsTwoWayByDefault    = true,
                    PropertyChangedCallback = new PropertyChangedCallback(IsElementPropertyChanged)
                });

        public Element()
        {
            // Must run before the parts are touched, since it creates text, innerBorder and
            // outerBorder from the markup.
            InitializeComponent();
            
            // RowF is 96 / 6 = 16 pixels, so the box is exactly one text row tall.
            outerBorder.Height = ConversionConstants.RowF;
            // Default values raise no change callback, so without this call the parts would keep
            // their markup look until a property is set.
            Update();
        }

        #region DependEncyProperties
        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }

        public string Variable
        {
            get { return (string)GetValue(VariableProperty); }
            set { SetValue(VariableProperty, value); }
        }

        public int ElementFont
        {
            get { return (int)GetValue(ElementFontProperty); }
            set { SetValue(ElementFontProperty, value); }
        }

        public string ForceZero
        {
            get { return ((string)GetValue(FormattingProperty)); }
            set { SetValue(FormattingProperty, value); }
        }
        public string ElementNumber
        {
            get { return ((string)GetValue(ElementNumberProperty)); }
            set { SetValue(ElementNumberProperty, value); }
        }

        public string EFID
        {
            get { return ((string)GetValue(EFIdProperty)); }
            set { SetValue(EFIdProperty, value); }
        }
        public string XmlName
        {
            get { return ((string)GetValue(XmlNameProperty)); }
            set { SetValue(XmlNameProperty, value); }
        }
        public DisplayMode DisplayMode
        {
            get { return ((DisplayMode)GetValue(DisplayModeProperty)); }
            set { SetValue(DisplayModeProperty, value); }
        }
        public bool IsSelected
        {
            get { return ((bool)GetValue(IsSelectedProperty)); }
            set { SetValue(IsSelectedProperty, value); }
        }
        #endregion

        #region Method Definitions

        /// <summary>
        /// Each renderer writes text, text brush and background in full, so calling this after any
        /// change replaces the whole previous look.
        /// </summary>
        private void Update()
        {
            switch (DisplayMode)
            {
                case DisplayMode.Regular:
                    SetRegular();
                    break;
                case DisplayMode.XML:
                    SetXML();
                    break;
                // Takes any DisplayMode other than Regular and XML, including values outside the
                // named members.
                default:
                    SetEFID();
                    break;
            }
        }

        /// <summary>
        /// Static because the metadata is shared by all instances; d is the object whose property
        /// changed, and anything not an Element is ignored.
        /// </summary>
        private static void IsElementPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is Element)
            {
                ((Element)d).Update();
            }
        }

        private void SetEFID()
        {
            // The label always shows the bracketed identifier, e.g. EFID 7 gives [7], ignoring
            // Text and XmlName.
            text.Text = "[" + EFID + "]";
            text.Foreground = Resources["FontDefault"] as SolidColorBrush;
            if (IsSelected)
            {
                innerBorder.Background = Resources["Selected"] as SolidColorBrush;
            }
            else
            {
                // The background shows whether an XML name is set: null or empty gives UnboundXML,
                // anything else BoundXML.
                if (string.IsNullOrEmpty(XmlName))
                {
                    innerBorder.Background = Resources["UnboundXML"] as SolidColorBrush;
                }
                else
                {
                    innerBorder.Background = Resources["BoundXML"] as SolidColorBrush;
                }
            }
        }

        private void SetXML()
        {
            if (string.IsNullOrEmpty(XmlName))
            {
                // An unbound element still shows its bracketed EFID rather than an empty label.
                text.Text = "[" + EFID + "]";
            }
            else
            {
                text.Text = XmlName;
            }
            text.Foreground = Resources["FontDefault"] as SolidColorBrush;
            if (IsSelected)
            {
                innerBorder.Background = Resources["Selected"] as SolidColorBrush;
            }
            else
            {
                if (string.IsNullOrEmpty(XmlName))
                {
                    innerBorder.Background = Resources["UnboundXML"] as SolidColorBrush;
                }
                else
                {
                    innerBorder.Background = Resources["BoundXML"] as SolidColorBrush;
                }
            }
        }
        private void SetRegular()

        {
            text.Text = Text;
            // The text brush encodes the ForceZero code: X gives FZPrint, Y FZEF, Z FZBoth; null,
            // empty or any other string, lower case included, gives FontDefault.
            switch (ForceZero)
            {
                case "X":
                    text.Foreground = Resources["FZPrint"] as SolidColorBrush;
                    break;
                case "Y":
                    text.Foreground = Resources["FZEF"] as SolidColorBrush;
                    break;
                case "Z":
                    text.Foreground = Resources["FZBoth"] as SolidColorBrush;
                    break;
                default:
                    text.Foreground = Resources["FontDefault"] as SolidColorBrush;
                    break;
            }
            if (IsSelected)
            {
                innerBorder.Background = Resources["Selected"] as SolidColorBrush;
            }
            else
            {
                // Contains is ordinal and case sensitive: Variable E12 or font 10 gives EFBrush,
                // while e12 with font 9 gives Default.
                if (ElementFont == 10 || Variable.Contains("E"))
                {
                    innerBorder.Background = Resources["EFBrush"] as SolidColorBrush;
                }
                else
                {
                    innerBorder.Background = Resources["Default"] as SolidColorBrush;
                }
            }
        }

        #endregion
    }
}

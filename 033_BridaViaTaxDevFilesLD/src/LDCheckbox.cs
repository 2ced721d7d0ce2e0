using System;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// A checkbox drawn as an outline rectangle whose size depends on BoxSize; the fourth field
    /// holds the size letter.
    /// </summary>
    public class LDCheckbox : LDElement
    {
        #region Properties
        /// <summary>
        /// Checkboxes have type identifier 'X'
        /// </summary>
        public override string TypeIdentifier
        {
            get { return "X";  }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float X
        {
            // Unlike the base class there is no half-column shift; the pixel offset depends on the
            // box size chosen.
            get { return (float)(Math.Round(this.Column * 30) - xAdjustment); }
            set { Column = Math.Round((value + xAdjustment) / 30, 3); }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float Y
        {
            get { return (float)(Math.Round(this.Row * 50) - yAdjustment); }
            // A negative yAdjustment moves the drawn box down; with box size L, row 2 gives y 100
            // - (-8) = 108.
            set { Row = Math.Round((value + yAdjustment) / 50, 3); }
        }

        /// <summary>
        /// The size of the checkbox. The options
        /// are L(arge), S(hort), or T(iny)
        /// </summary>
        public string BoxSize
        {
            get { return this.boxSize; }
            set
            {
                // An empty size falls back to Large; a null value would throw in ToUpper below.
                if ("".Equals(value))
                {
                    boxSize = "L";
                }
                else
                {
                    // Contains is a substring test, so "LS" or "ST" would also pass and be stored
                    // as is, and the size would then be rendered as Large.
                    boxSize = "LST".Contains(value.ToUpper()) ? value.ToUpper() : "L";
                }

                // Adjust for graphics translation
                if (boxSize == "L")
                {
                    // The offsets must be set together with boxSize, because the X and Y getters
                    // and setters read them.
                    xAdjustment = 1;
                    yAdjustment = -8;
                }
                else if (boxSize == "S")
                {
                    xAdjustment = -4;
                    yAdjustment = -8;
                }
                else
                {
                    // Tiny
                    xAdjustment = -4;
                    yAdjustment = -7;
                }
            }
        }
        #endregion

        #region Instance Members
        private double xAdjustment;
        private double yAdjustment;
        private string boxSize = "";
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a checkbox
        /// </summary>
        public LDCheckbox()
        {
            // Set through the property so the offsets are initialised; a default of zero would
            // misplace the box.
            this.BoxSize = "L";
        }

        /// <summary>
        /// Initializes a checkbox and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDCheckbox(string line) : base(line)
        {
            // The size comes from the fourth field, for example "…|S".
            this.BoxSize = this.LDSubElements[3];
        }
        #endregion

        #region Methods
        [ExcludeFromCodeCoverage]
        public override void Render(Graphics g, Brush b)
        {
            Rectangle sizer = new Rectangle((int)this.X, (int)this.Y, 0, 0);
            switch(this.BoxSize)
            {
                case "S": // Short
                    sizer.Width = 32;
                    sizer.Height = 52;
                    break;
                case "T": // Tiny
                    sizer.Width = 32;
                    sizer.Height = 38;
                    break;
                // Any value other than S or T, including an unexpected one, is drawn at the large
                // size.
                default: // Large (or Square)
                    sizer.Width = 45;
                    sizer.Height = 52;
                    break;
            }

            g.DrawRectangle(Pens.Black, sizer);
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            return BoxSize;
        }
        #endregion
    }
}

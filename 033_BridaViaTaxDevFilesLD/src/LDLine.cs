using System;
using System.Drawing;
using System.Globalization;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// A rule: the third field is the thickness followed by H or V, and the fourth is the length in
    /// columns or rows.
    /// </summary>
    public class LDLine : LDElement
    {
        #region Properties
        /// <summary>
        /// Lines have type identifier 'L'
        /// </summary>
        public override string TypeIdentifier
        {
            get { return "L";  }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float X
        {
            // The horizontal offset is 0.4 of a column, unlike the 0.5 used in the base class.
            get { return (float)((this.Column - .4) * 30); }
            set { Column = Math.Round(value / 30d + .4, 3); }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float Y
        {
            get { return (float)((this.Row - this.yAdjustment) * 50); }
            // yAdjustment is read here, so Orientation must be set before Y is assigned.
            set { Row = Math.Round(value / 50d + yAdjustment, 3); }
        }

        /// <summary>
        /// The orientation of the line. Possible options are
        /// V(ertical) or H(orizontal)
        /// </summary>
        public string Orientation
        {
            get { return this.orientation; }
            set
            {
                orientation = value;
                // Any orientation other than "H" uses the vertical offset 0.8.
                yAdjustment = (IsHorizontal ? 0.3 : 0.8);
            }
        }

        /// <summary>
        /// Convenience method
        /// Gets if the line is horizontal or not
        /// </summary>
        public bool IsHorizontal { get { return "H".Equals(this.Orientation); } }

        /// <summary>
        /// The thickness of the line, as written in the file.
        /// </summary>
        public int Thickness
        {
            get { return this.thickness; }
            set { this.thickness = value; }
        }

        /// <summary>
        /// The actual thickness of the line. This
        /// thickness translates to how wide it should be on a piece of paper
        /// </summary>
        public double RealThickness
        {
            get { return this.thickness * 0.5; }
            // A real thickness of 1.5 becomes file thickness 3.
            set { this.thickness = (int)(Math.Round(value * 2, 0)); }
        }

        /// <summary>
        /// The length of the line, as written in the file.
        /// </summary>
        public double Length
        {
            get { return this.length; }
            set { this.length = value; }
        }

        /// <summary>
        /// The actual length of the line. This
        /// length translates to how long the line
        /// should be on a piece of paper
        /// </summary>
        public double RealLength
        {
            // A horizontal length is in columns (30 pixels each) and a vertical one in rows (50
            // pixels each); a length of 2 is 60 or 100 pixels.
            get { return IsHorizontal ? this.length * 30 : this.length * 50; }
            // Orientation must be set before this setter, or the wrong scale is used.
            set { this.length = IsHorizontal ? value / 30 : value / 50; }
        }
        #endregion

        #region Instance Members
        private double yAdjustment;
        private int thickness;
        private double length;
        private string orientation = "";
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a line element
        /// </summary>
        public LDLine()
        {
        }

        /// <summary>
        /// Initializes a line element and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDLine(string line) : base(line)
        {
            // At least the orientation letter is required before Substring is used.
            if (LDSubElements[2].Length == 0)
            {
                throw LDException.InvalidLineFormat.Invoke("thickness/orientation", LDSubElements[2], line);
            }
            // The last character is the orientation, for example "03H" gives "H".
            this.Orientation = LDSubElements[2].Substring(LDSubElements[2].Length - 1, 1);
            string thicknessString = LDSubElements[2].Substring(0, LDSubElements[2].Length - 1);
            // An orientation letter alone gives an empty thickness and is rejected, as is a
            // negative value.
            if (!Int32.TryParse(thicknessString, out thickness) || thickness < 0)
            {
                throw LDException.InvalidLineValue.Invoke("thickness", thicknessString, line);
            }

            if (!Double.TryParse(LDSubElements[3], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out length) || length < 0)
            {
                throw LDException.InvalidLineValue.Invoke("length", LDSubElements[3], line);
            }
        }
        #endregion

        #region Methods
        public override void Render(Graphics g, Brush b)
        {
            Pen p = new Pen(Color.Black);

            // Only "V" is drawn vertically; any other orientation is drawn horizontally.
            if (this.Orientation == "V")
            {
                p.Width = (float)this.RealThickness;
                g.DrawLine(p, this.X, this.Y, this.X, (float)(this.Y + RealLength));
                return;
            }

            // Horizontal
            p.Width = (float)this.RealThickness;
            g.DrawLine(p, this.X, this.Y, (float)(this.X + this.RealLength), this.Y);
        }

        /// <summary>
        /// Gets the third element, which corrosponds to Thickness and Orientation
        /// </summary>
        /// <returns>The third subelement in a LD line from Thickness and Orientation</returns>
        public override string GetThirdElement()
        {
            // An orientation other than H is written as V.
            return String.Format("{0:00}{1}", Thickness, (this.IsHorizontal ? "H" : "V"));
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            // Rounded to one decimal: 2.0 is written as "2" and 12.34 as "12.3".
            return String.Format(CultureInfo.InvariantCulture, "{0:##0.#}", Math.Round(length, 1));
        }
        #endregion
    }
}

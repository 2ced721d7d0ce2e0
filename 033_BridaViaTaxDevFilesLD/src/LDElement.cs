using System;
using System.Globalization;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// The base element of all LD elements.
    /// </summary>
    public abstract class LDElement : ILDElement
    {
        #region Instance Members
        /// <summary>
        /// The Row position of this element
        /// </summary>
        private double row = 0;

        /// <summary>
        /// The Column position of this element
        /// </summary>
        private double column = 0;

        /// <summary>
        /// Holds the subelements of the LD element. [0] = Type [1] = Position [2] = Size [3] = Value
        /// </summary>
        private string[] ldSubElements;

        /// <summary>
        /// The identifier set by inheriting elements
        /// </summary>
        internal string typeIdentifier = "";

        #endregion

        #region Methods
        /// <summary>
        /// Renders the element
        /// </summary>
        /// <param name="g">The graphics to draw to</param>
        /// <param name="b">The brush to draw with</param>
        public abstract void Render(System.Drawing.Graphics g, System.Drawing.Brush b);

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public abstract string GetFourthElement();
        #endregion

        #region Properties
        /// <summary>
        /// Represents how the LD format identifies an LDElement
        /// </summary>
        public virtual string TypeIdentifier { get { return typeIdentifier; } }
        /// <summary>
        /// The graphics x position this object is rendered
        /// at. This representation is scaled by 30.
        /// </summary>
        public virtual float X
        {
            // Column .5 maps to x 0, so each column is 30 pixels and the half-column offset
            // centres the element; column 2.5 gives x 60.
            get { return (float)((Column - .5) * 30); }
            // Inverse of the getter, rounded to three decimals so the value round-trips through
            // the "00.000" format written by GetRowColumnElement.
            set { Column = Math.Round(value / 30d + .5, 3); }
        }

        /// <summary>
        /// The graphics y position this object is rendered
        /// at. This representation is scaled by 50.
        /// </summary>
        public virtual float Y
        {
            // Row 1.234 gives y 61.7, rounded to 62; the setter does not undo this rounding, so a
            // row can drift by up to 0.01 after a round trip.
            get { return (float)Math.Round(Row * 50); }
            set { Row = Math.Round(value / 50d, 3); }
        }

        /// <summary>
        /// The Row position of this object.
        /// </summary>
        public virtual double Row
        {
            get { return row; }
            set { row = value; }
        }

        /// <summary>
        /// The Column position of this object.
        /// </summary>
        public virtual double Column
        {
            get { return column; }
            set { column = value; }
        }

        /// <summary>
        /// Holds the subelements of the LD element. [0] = Type [1] = Position [2] = Size [3] = Value
        /// </summary>
        internal string[] LDSubElements { get { return ldSubElements; } }
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes an element
        /// </summary>
        public LDElement()
        {
            // The four slots exist from construction so that subclasses can index LDSubElements
            // without a null check.
            ldSubElements = new string[4];
        }

        /// <summary>
        /// Initializes a base element and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDElement(string line) : this()
        {
            if (String.IsNullOrEmpty(line))
            {
                // A null or empty line has no type or position, so it is rejected before any
                // split.
                throw LDException.InvalidLineFormat.Invoke("line", "passed", (line == null ? "null" : "empty"));
            }

            const char delimiter = '|';
            string[] elementStrings = line.Split(delimiter);

            // Fewer than four fields means a delimiter is missing; more than four is allowed and
            // is treated as pipes inside the value.
            if (elementStrings.Length < 4)
            {
                throw LDException.InvalidLineFormat.Invoke("missing delimiters", elementStrings.Length.ToString(), line);
            }

            ldSubElements[0] = elementStrings[0];
            // The position is upper-cased so that a lower-case "r" or "c" is still split below.
            ldSubElements[1] = elementStrings[1].ToUpper();
            ldSubElements[2] = elementStrings[2];
            ldSubElements[3] = elementStrings[3];

            // Text elements might have escaped pipes
            for (int i = 4; i < elementStrings.Length; i++)
            {
                // Fields after the fourth are joined back with '|' so text holding a pipe keeps
                // its full value.
                ldSubElements[3] += '|' + elementStrings[i];
            }

            const char positionDelimiter = 'R';
            const char positionDelimiter2 = 'C';
            // "12.000R05.500C" splits into "12.000", "05.500" and an empty trailing part, so a
            // valid position always gives exactly three parts.
            string[] positionParts = ldSubElements[1].Split(positionDelimiter, positionDelimiter2);
            if (positionParts.Length != 3)
            {
                throw LDException.InvalidLineFormat.Invoke("position element", ldSubElements[1], line);
            }
            double row = 0;
            // TryParse uses the invariant culture, so these dot-formatted values parse the same
            // on every machine.
            if (!Double.TryParse(positionParts[0], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out row))
            {
                throw LDException.InvalidLineValue.Invoke("row", positionParts[0], line);
            }
            this.Row = row;

            double column;
            if (!Double.TryParse(positionParts[1], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out column))
            {
                throw LDException.InvalidLineValue.Invoke("column", positionParts[1], line);
            }
            this.Column = column;
        }
        #endregion

        #region Existing LD Handling
        /// <summary>
        /// Inherting classes should override this function to put together
        /// their element attributes into a string that the LD format recognizes
        /// </summary>
        /// <returns>A string representation of the attributes of this element in the LD format</returns>
        public virtual string ToLDString()
        {
            // Subclasses that set a TypeIdentifier and the third and fourth fields get the
            // standard four-field line from this method.
            return String.Format("{0}|{1}|{2}|{3}", TypeIdentifier, GetRowColumnElement(), GetThirdElement(), GetFourthElement());
        }

        /// <summary>
        /// Gets the string used to describe the Row and Column element
        /// </summary>
        /// <returns>A string representation of Row and Column suitable for an LD file</returns>
        public virtual string GetRowColumnElement()
        {
            // Writes row and column with two integer digits and three decimals, matching the
            // three-decimal rounding in the X and Y setters.
            return String.Format(CultureInfo.InvariantCulture, "{0:00.000}R{1:00.000}C", Row, Column);
        }

        /// <summary>
        /// Gets the third element, returns XXX by default
        /// Will be overriden in inheriting child element for
        /// font, size, or box type
        /// </summary>
        /// <returns>A string that represents the third slot in the element line</returns>
        public virtual string GetThirdElement()
        {
            // Elements without a meaningful third field write this placeholder.
            return "XXX";
        }
        #endregion
    }
}

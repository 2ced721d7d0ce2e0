using System;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Globalization;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// A grey filled rectangle; the fourth field has the form heightHwidthW.
    /// </summary>
    public class LDShader : LDElement
    {
        #region Properties
        /// <summary>
        /// Shaders have type identifier 'S'
        /// </summary>
        public override string TypeIdentifier
        {
            get { return "S";  }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float Y
        {
            // Same 0.8-row offset as a vertical line; X uses the base class mapping.
            get { return (float)((Row - 0.8) * 50); }
            set { Row = Math.Round(value / 50d + .8, 3); }
        }

        /// <summary>
        /// The height of the entity, as written in the file
        /// </summary>
        public float Height
        {
            get { return this.height; }
            set { this.height = value; }
        }

        /// <summary>
        /// The actual height of the entity, which represents
        /// how tall the item is on a physical paper
        /// </summary>
        public float RealHeight
        {
            get { return this.height * 50; }
            set { this.height = value / 50; }
        }

        /// <summary>
        /// The width of the entity, as written in the file
        /// </summary>
        public float Width
        {
            get { return this.width; }
            set { this.width = value; }
        }

        /// <summary>
        /// The actual width of the entity, which represents
        /// how wide the item is on a physical paper
        /// </summary>
        public float RealWidth
        {
            get { return this.width * 30; }
            set { this.width = value / 30; }
        }
        #endregion

        #region Instance Members
        private float height;
        private float width;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a shader element
        /// </summary>
        public LDShader()
        {
        }

        /// <summary>
        /// Initializes a shader element and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDShader(string line) : base(line)
        {
            this.typeIdentifier = "S";

            // Split dimensions and parse the height and width
            const char widthDelimiter = 'W';
            const char heightDelimiter = 'H';
            // "02.5H10W" splits into "02.5", "10" and a trailing empty part, so a valid value
            // always gives exactly three parts.
            string[] dimensionStrings = this.LDSubElements[3].Split(heightDelimiter, widthDelimiter);
            if (dimensionStrings.Length != 3)
            {
                throw LDException.InvalidLineFormat.Invoke("dimensions", this.LDSubElements[3], line);
            }

            if (!Single.TryParse(dimensionStrings[0], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out this.height))
            {
                throw LDException.InvalidLineValue.Invoke("height", dimensionStrings[0], line);
            }

            if (!Single.TryParse(dimensionStrings[1], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out this.width))
            {
                throw LDException.InvalidLineValue.Invoke("width", dimensionStrings[1], line);
            }
        }
        #endregion

        #region Methods
        [ExcludeFromCodeCoverage]
        public override void Render(Graphics g, Brush b)
        {
            g.FillRectangle(new SolidBrush(Color.Gray), this.X, this.Y, this.RealWidth, this.RealHeight);
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            double width = Math.Round(this.width, 1);
            double height =  Math.Round(this.height, 1);

            // Height 2.5 and width 10 are written as "02.5H10W".
            return String.Format(CultureInfo.InvariantCulture, "{0:00.#}H{1:00.#}W", height, width);
        }
        #endregion
    }
}

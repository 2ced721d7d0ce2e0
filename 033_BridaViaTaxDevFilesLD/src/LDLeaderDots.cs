using System;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// Leader dots: a row of DotLength dots, one per column.
    /// </summary>
    public class LDLeaderDots : LDElement
    {
        #region Properties
        public int DotLength
        {
            get { return this.dotLength; }
            set { this.dotLength = value; }
        }
        #endregion

        #region Instance Members
        private int dotLength;
        #endregion

        #region Constructors
        public LDLeaderDots(string line) : base(line)
        {
            // The identifier is set only by this constructor, since this class does not override
            // TypeIdentifier.
            this.typeIdentifier = "D";

            // The fourth field must be a plain integer, for example "12"; "12.0" is rejected.
            if (!Int32.TryParse(this.LDSubElements[3], out dotLength))
            {
                throw LDException.InvalidLineValue.Invoke("dot length", this.LDSubElements[3], line);
            }
        }
        #endregion

        #region Methods
        public override void Render(System.Drawing.Graphics g, System.Drawing.Brush b)
        {
            // One dot in the middle of each of the DotLength columns, 30 pixels apart.
            for (int i = 0; i < DotLength; i++)
            {
                g.FillEllipse(b, this.X + i * 30 + 13, this.Y - 2, 4, 4);
            }
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            // Padded to at least two digits: 5 is written as "05", and 123 stays "123".
            return String.Format("{0:00}", DotLength);
        }
        #endregion
    }
}

using System;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// A comment line keeps only its text; it is never drawn and it is written back as an
    /// apostrophe followed by that text.
    /// </summary>
    public class LDComment : LDElement
    {
        #region Properties
        /// <summary>
        /// LDComments have type identifier '
        /// </summary>
        public override string TypeIdentifier
        {
            get { return "'"; }
        }

        /// <summary>
        /// Gets and sets the text of the comment
        /// </summary>
        public string Comment
        {
            get { return this.comment; }
            set { comment = value; }
        }
        #endregion

        #region Instance Members
        private string comment = "";
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a comment element
        /// </summary>
        public LDComment()
        {
        }

        /// <summary>
        /// Initializes a comment element and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDComment(string line)
        {
            // This constructor does not call base(line), so row and column stay 0 and a comment
            // line needs no pipes.
            int delimiterIndex = line.IndexOf('\'');
            // Leading spaces after the apostrophe are dropped, so "'  note" is written back as
            // "'note".
            this.comment = line.Substring(delimiterIndex + 1).TrimStart();
        }
        #endregion

        #region Methods
        public override void Render(System.Drawing.Graphics g, System.Drawing.Brush b)
        {
            // Comments are not drawn
        }

        public override string GetThirdElement()
        {
            return "";
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            return comment;
        }

        public override string ToLDString()
        {
            // The standard four-field format is skipped so that the written line matches what the
            // constructor reads.
            return TypeIdentifier + comment;
        }
        #endregion
    }
}

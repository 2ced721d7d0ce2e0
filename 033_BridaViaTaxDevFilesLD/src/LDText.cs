using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text.RegularExpressions;

namespace BridaVia.TaxDev.Files.LD
{
    /// <summary>
    /// A text run: the third field is size followed by font, and the fourth is the text with an
    /// optional "{deg}" rotation at the end.
    /// </summary>
    public class LDText : LDElement
    {
        #region Instance Members
        /// <summary>
        /// The font. The options are [P]roportional,
        /// [B]old, or [F]ixed
        /// </summary>
        private string font = "";

        /// <summary>
        /// The font size of the text, in points
        /// </summary>
        private int size;

        /// <summary>
        /// The font size of the text, as rendered on-screen (300dpi)
        /// </summary>
        private float realSize;

        /// <summary>
        /// The text in the LD element
        /// </summary>
        private string text = "";

        /// <summary>
        /// The text in the LD element, sanitized
        /// </summary>
        private string sanitizedText = "";

        /// <summary>
        /// The Rotation
        /// </summary>
        private int rotation;

        /// <summary>
        /// The adjustment to account for
        /// font size graphically being off
        /// </summary>
        private double yAdjustment;

        /// <summary>
        /// Holds our styling
        /// </summary>
        private List<LDText.Block> ldTextBlocks;
        #endregion

        #region Properties
        /// <summary>
        /// Text has type identifier T
        /// </summary>
        public override string TypeIdentifier
        {
            get { return "T";  }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float X
        {
            // Text starts half a column to the right of Column, where most other elements are
            // shifted left.
            get { return (float)((Column + .5) * 30); }
            set { Column = Math.Round(value / 30d - .5, 3); }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float Y
        {
            get { return (float)((Row - this.yAdjustment) * 50); }
            set { Row = Math.Round(value / 50d + this.yAdjustment, 3); }
        }

        /// <summary>
        /// Gets and sets the size of the font
        /// for the element. The passed value is
        /// converted to the RealSize
        /// in 300dpi
        /// </summary>
        public int Size
        {
            get { return this.size; }
            set
            {
                this.size = value;
                // Converts points to pixels at 300 dpi: 10 points gives about 41.7 pixels.
                realSize = (float)((Size / 72.0) * 300);
                // Size 10 gives 0.8 + 2 * 0.02 = 0.84 rows, which raises the text relative to Row.
                this.yAdjustment = (Size * .08) + (Math.Floor(Size / 5.0) * .02);
            }
        }

        public float RealSize
        {
            get { return this.realSize; }
        }
        
        /// <summary>
        /// Gets and sets the font for the element.
        /// </summary>
        public string Font
        {
            get { return this.font; }
            // Accepts P, B, F or A; anything else, including null, becomes P. Contains also
            // accepts substrings such as "PB".
            set { this.font = (string.IsNullOrEmpty(value) ? "P" : "PBFA".Contains(value.ToUpper()) ? value.ToUpper() : "P"); }
        }

        /// <summary>
        /// Gets and sets the entire text body.
        /// </summary>
        public string Text
        {
            get { return this.text; }
            set 
            {
                this.text = value ?? "";
                // "//x\\" markup is converted to <b>x</b>, so Text returns the tag form and that
                // form is written back to the file.
                this.text = Regex.Replace(this.text, @"//(.*?)\\\\", "<b>$1</b>");
                // Length measurement uses this text with the i, b and u tags removed.
                this.sanitizedText = Regex.Replace(this.text, @"<[/]?[ibu]>", "");
                this.ldTextBlocks = LDText.Builder.ParseTexts(this.text);
            }
        }

        /// <summary>
        /// Gets the sanitized text, i.e.
        /// the text with any styling markup tags removed
        /// </summary>
        /// <value>The sanitized text.</value>
        public string SanitizedText
        {
            get { return this.sanitizedText; }
        }

        /// <summary>
        /// Gets and sets the rotation for the element.
        /// </summary>
        public int Rotation
        {
            get { return this.rotation; }
            set { this.rotation = value; }
        }

        /// <summary>
        /// The blocks of text
        /// </summary>
        /// <value>The LD text blocks.</value>
        public List<LDText.Block> LDTextBlocks
        {
            get { return this.ldTextBlocks; }
        }


        #region Text Blocks Sub class
        /// <summary>
        /// A Block of Text
        /// </summary>
        public class Block
        {
            public string Text { get; set; }
            public bool IsBold { get; set; }
            public bool IsItalic { get; set; }
            public bool IsUnderlined { get; set; }
        }
        #endregion
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a text element
        /// </summary>
        public LDText()
        {
        }

        /// <summary>
        /// Initializes a text element and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDText(string line) : base(line)
        {
            // Size is applied through the property so that RealSize and yAdjustment are kept in
            // step with it.
            typeIdentifier = "T";

            // Font is determined via the LD file format
            if (LDSubElements[2].Length == 0)
            {
                throw LDException.InvalidLineFormat.Invoke("size/font", LDSubElements[2], line);
            }
            // The last character is the font, for example "10P" gives size 10 and font P.
            this.Font = LDSubElements[2].Substring(LDSubElements[2].Length - 1, 1);
            string sizeString = LDSubElements[2].Substring(0, LDSubElements[2].Length - 1);
            int size = 0;
            if (!Int32.TryParse(sizeString, out size))
            {
                throw LDException.InvalidLineValue.Invoke("font size", sizeString, line);
            }
            this.Size = size;

            string theFormer = LDSubElements[3];

            // Save Rotation if it exists
            Match m = Regex.Match(theFormer.TrimEnd(), @"\{(\d{2,3})\}$");
            if (m.Success)
            {
                int tR = 0;
                Int32.TryParse(m.Groups[1].Value, out tR);
                Rotation = tR;
                // Unlike the match, this does not trim first, so a rotation followed by trailing
                // whitespace is read but stays in the text.
                theFormer = Regex.Replace(theFormer, @"\{\d{2,3}\}$", "");
            }

            this.Text = theFormer;
        }
        #endregion

        #region Methods
        // Draws the Text to Graphics
        public override void Render(Graphics g, Brush b)
        {
            // Rotation is around the element's own X and Y, and the whole transform is replaced,
            // not combined.
            if (RealSize > 0)
            {
                // magic position
                var curPos = new PointF(this.X - Size / 1.7f, this.Y + Size / 2.4f);

                // handle some sort of rotation
                if (this.Rotation > 0)
                {
                    Matrix m = new Matrix();
                    m.RotateAt(Rotation, new PointF(this.X, this.Y));
                    g.Transform = m;

                    // Offsets the rotated text by RealSize in both directions.
                    g.TranslateTransform(-RealSize, -RealSize);
                }

                // process each block individually
                foreach (var block in ldTextBlocks)
                {
                    FontStyle fs = FontStyle.Regular;
                    if (block.IsBold)
                        fs ^= FontStyle.Bold;
                    if (block.IsUnderlined)
                        fs ^= FontStyle.Underline;
                    if (block.IsItalic)
                        fs ^= FontStyle.Italic;

                    Font font = new Font(Font == "F" ? "Courier New" : "Arial", RealSize, fs, GraphicsUnit.Pixel);
                    g.DrawString(block.Text, font, b, curPos);
                    curPos.X += g.MeasureString(block.Text, font).Width;
                    font.Dispose();
                }

                // undo rotation
                if (this.Rotation > 0) 
                {
                    // Clears the transform, including any transform the caller had set.
                    g.ResetTransform();
                }
            }
            else
            {
                Console.WriteLine(String.Format("Can't draw {0} with {1}({2})", Text, RealSize, Size));
            }
        }

        /// <summary>
        /// Gets the third element, which corrosponds to Font and Size
        /// </summary>
        /// <returns>The third subelement in a LD line from font and size</returns>
        public override string GetThirdElement()
        {
            return String.Format("{0:00}{1}", Size, Font);
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            if (Rotation <= 0)
            {
                return String.Format("{0}", Text);
            }
            else
            {
                // Writes "{deg}" so the constructor can read the rotation back; a rotation of zero
                // is left out.
                return String.Format("{0}{{{1}}}", Text, Rotation);
            }
        }

        /// <summary>
        /// Convenience method
        /// Gets if this text is blank or not
        /// </summary>
        /// <returns>true, if blank, false otherwise.</returns>
        public bool IsBlank()
        {
            return this.Text.Trim().Length == 0;
        }

        /// <summary>
        /// Splits the text starting at the passed index and creates an LDText of the
        /// text to the right of this one into the returned text
        /// </summary>
        /// <param name="index">Index to split at</param>
        /// <returns>The right-half of this LDText</returns>
        public LDText Split(int index)
        {
            // The index is clamped to the range 0 to Text.Length, so Substring cannot throw.
            int innerIndex = index < 0 ? 0 : index;
            innerIndex = innerIndex > Text.Length ? Text.Length : innerIndex;
            LDText rightText = new LDText();

            // The index counts characters in Text with its markup, so a split can fall inside a
            // tag.
            string left = Text.Substring(0, innerIndex);
            string right = Text.Substring(innerIndex);

            Text = left;

            rightText.Row = Row;
            // The right part is placed after the measured width of the shortened left part; its
            // rotation is not copied.
            rightText.Column = Column + GetColumnLength();
            rightText.Size = Size;
            rightText.Font = Font;
            rightText.Text = right;
            return rightText;
        }

        /// <summary>
        /// Gets the pixel length at which this object's text is rendered.
        /// This length is in terms of rendering this object at 300 dpi.
        /// If you want a column-scaled length, use the GetColumnLength()
        /// method instead.
        /// </summary>
        /// <returns>The length in column space of this object's rendering at 300dpi.</returns>
        public double GetPixelLength()
        {
            return LDTextPixelLength(SanitizedText, Font, RealSize);
        }

        /// <summary>
        /// Gets the length of this object's text in columns.
        /// </summary>
        /// <returns>The column length this object's text measures at (if printed to a letter size piece of paper)</returns>
        public double GetColumnLength()
        {
            // Pixels divided by 30 gives columns: 90 pixels is 3 columns.
            double c = LDTextPixelLength(SanitizedText, Font, RealSize) / 30;
            return c;
        }

        private double LDTextPixelLength(string text, string font, float size)
        {
            if (size > 0)
            {
                // Measurement uses Courier New for F, as Render does, and Arial otherwise; bold
                // applies only for font B.
                Font littleFont = new Font(font == "F" ? "Courier New" : "Arial", size, font == "B" ? FontStyle.Bold : FontStyle.Regular, GraphicsUnit.Pixel);
                return System.Windows.Forms.TextRenderer.MeasureText(text, littleFont).Width;
            }
            return 0;
        }
        #endregion

        /// <summary>
        /// Parsing state is held in static fields, so ParseTexts is not safe to call from more than
        /// one thread at once.
        /// </summary>
        public static class Builder
        {
            private static bool isBold = false;
            private static bool isItalic = false;
            private static bool isUnderlined = false;
            private static Dictionary<string, Action> tags = new Dictionary<string, Action>
            {
                { "<i>", () => { isItalic = true; } }, { "</i>", () => { isItalic = false; } },
                { "<u>", () => { isUnderlined = true; } }, { "</u>", () => { isUnderlined = false; } },
                { "<b>", () => { isBold = true; } }, { "</b>", () => { isBold = false; } }
            };

            public static List<LDText.Block> ParseTexts(string text)
            {
                string chunk = "";
                string tagPart = "";
                Action styler = null;
                List<LDText.Block> texts = new List<LDText.Block>();
                // The style is reset on each call, so a tag left open does not carry over to the
                // next text.
                isBold = isItalic = isUnderlined = false;

                for (int i = 0; i < text.Length; i++)
                {
                    // A '<' starts a tag only when a known three- or four-character tag follows;
                    // otherwise it is kept as ordinary text.
                    if (text[i] == '<' && i + 3 <= text.Length)
                    {
                        if (text[i + 1] == '/' && i + 4 <= text.Length)
                        {
                            tagPart = text.Substring(i, 4).ToLower();
                            tags.TryGetValue(tagPart, out styler);
                        }
                        else
                        {
                            tagPart = text.Substring(i, 3).ToLower();
                            tags.TryGetValue(tagPart, out styler);
                        }

                        if (styler != null)
                        {
                            Add(texts, chunk);
                            chunk = "";
                            styler();
                            styler = null;
                            // Skips the rest of the tag; the loop increment steps past its last
                            // character.
                            i += tagPart.Length - 1;
                        }
                        else
                        {
                            chunk += text[i];
                        }
                    }
                    else
                    {
                        chunk += text[i];
                    }
                }
                Add(texts, chunk);

                return texts;
            }

            private static void Add(List<LDText.Block> blocks, string text)
            {
                if (!String.IsNullOrEmpty(text))
                {
                    // Empty chunks are skipped, so tags next to each other produce no empty
                    // blocks.
                    blocks?.Add(new LDText.Block { Text = text, IsBold = LDText.Builder.isBold, IsItalic = LDText.Builder.isItalic, IsUnderlined = LDText.Builder.isUnderlined });
                }
            }
        }
    }
}

/*
 * Reads and writes 'G' lines and draws them as bitmap glyphs from the project resources. The
 * GlyphId setter strips leading zeros, remaps a few IDs to others, and looks up two vertical pixel
 * offsets that the Y property adds to the row-scaled position; IDs missing from a table get 0 for
 * that offset. Render fetches the bitmap named "CC" plus the ID and draws it unscaled at X,Y, or
 * draws nothing if no resource matches. Because Y depends on those offsets, set GlyphId before
 * assigning Y.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using BridaVia.TaxDev.Files.LD.Properties;

namespace BridaVia.TaxDev.Files.LD
{
    public class LDGlyph : LDElement
    {
        #region Static Members
        /// <summary>
        /// Keys are normalized IDs, after remapping, so "42" also serves inputs such as "064" and
        /// "124".
        /// </summary>
        private static readonly Dictionary<String, int> YOffsetLookup = new Dictionary<String, int>()
        {
            { "42", -24 },
            { "106", -24 },
            { "100", -24 },
            { "119", -24 },
            { "115", -24 },
            { "107", -34 },
            { "108", -36 },
            { "67", -36 },
            { "68", -36 },
            { "97", -36 },
            { "113", -36 },
            { "19", -36 },
            { "88", -20 },
            { "101", -20 },
            { "59", -18 },
            { "102", -28 }
        };

        /// <summary>
        /// A second offset table that Y sums with YOffsetLookup; no key appears in both tables, so
        /// at most one of the two offsets is nonzero.
        /// </summary>
        private static readonly Dictionary<string, int> MergeOffsetLookup = new Dictionary<String, Int32>()
        {
            { "4", -37 },
            { "5", -37 },
            { "20", -37 },
            { "21", -37 },
            { "22", -37 },
            { "23", -37 },
            { "24", -37 },
            { "25", -37 },
            { "28", -37 },
            { "29", -37 },
            { "60", -37 },
            { "65", -37 },
            { "66", -37 },
            { "78", -37 },
            { "86", -37 },
            { "89", -37 },
            { "94", -37 },
            { "96", -37 },
            { "127", -37 },
            { "128", -37 },
            { "129", -37 },
            { "130", -37 },
            { "131", -37 },
            { "132", -37 },
            { "133", -37 },
            { "134", -37 },
            { "135", -37 },
            { "140", -37 },
            { "159", -37 },
            { "240", -37 },
            { "245", -37 }
        };
        #endregion

        #region Properties
        /// <summary>
        /// Glyphs have type identifier 'G'
        /// </summary>
        public override string TypeIdentifier
        {
            get { return "G";  }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float X
        {
            // Column 10 gives 300 - 15 = 285, and the setter maps 285 back to (285 + 15) / 30 =
            // 10.
            get { return (float)(Math.Round(this.Column * 30) - 15); }
            set { Column = Math.Round((value + 15) / 30d, 3); }
        }

        /// <summary>
        /// Sets scale
        /// </summary>
        public override float Y
        {
            // Row 2 with GlyphId "42" gives 100 - 24 + 0 = 76; the setter subtracts the same
            // offsets, so a round trip only holds while GlyphId is unchanged.
            get { return (float)(Math.Round(this.Row * 50) + this.yAdjustment + this.mergeAdjustment); }
            set { Row = Math.Round((value - this.yAdjustment - mergeAdjustment) / 50d, 3); }
        }

        /// <summary>
        /// Sets and gets the glyph ID for the element.
        /// Leading zeros are removed and some IDs are mapped
        /// to the glyph that is available.
        /// </summary>
        public string GlyphId
        {
            get { return this.glyphId; }
            set
            {
                // "042" becomes "42", and "000" becomes "", which matches no table and no mapping;
                // a null value throws here.
                string normalizedId = value.TrimStart(new char[] { '0' });
                switch (normalizedId)
                {
                    case "64":
                    case "124":
                        normalizedId = "42";
                        break;
                    case "62":
                        normalizedId = "106";
                        break;
                    case "92":
                        normalizedId = "107";
                        break;
                    case "47":
                        normalizedId = "108";
                        break;
                    case "69":
                    case "221":
                        normalizedId = "33";
                        break;
                }

                glyphId = normalizedId;

                // Adjust for graphics translation
                YOffsetLookup.TryGetValue(this.glyphId, out yAdjustment);
                // TryGetValue writes 0 when the key is absent, so offsets from a previous glyph
                // never carry over.
                MergeOffsetLookup.TryGetValue(this.glyphId, out mergeAdjustment);
            }
        }
        #endregion

        #region Instance Members
        private int yAdjustment;
        private int mergeAdjustment;
        private string glyphId = "0";
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a glyph element
        /// </summary>
        public LDGlyph()
        {
        }

        /// <summary>
        /// Initializes a glyph element and populates it with the passed line
        /// </summary>
        /// <param name="line">The line to initialize from</param>
        public LDGlyph(string line) : base(line)
        {
            // Runs after the base constructor has parsed Row and Column, so the offsets only
            // affect later Y reads.
            this.GlyphId = this.LDSubElements[3];
        }
        #endregion

        #region Methods
        [ExcludeFromCodeCoverage]
        public override void Render(Graphics g, Brush b)
        {
            Bitmap glyph = this.GetBitmap();
            if (glyph != null)
            {
                g.DrawImageUnscaled(glyph, (int)X, (int)Y);
            }
        }

        public Bitmap GetBitmap()
        {
            // For example, ID "42" looks up "CC42"; an unknown name yields null, which Render
            // skips.
            Bitmap glyphBitmap = (Bitmap)Resources.ResourceManager.GetObject("CC" + this.GlyphId);
            if (glyphBitmap != null)
            {
                // White pixels become transparent so the glyph overlays what is already drawn.
                glyphBitmap.MakeTransparent(Color.White);
            }
            return glyphBitmap;
        }

        /// <summary>
        /// Gets the fourth element (what follows the 3rd '|')
        /// </summary>
        /// <returns>The fourth element string of an LD line</returns>
        public override string GetFourthElement()
        {
            // Pads to three digits, so "7" is written as "007" and "" as "000"; an ID longer than
            // three characters keeps only its last three.
            string pad = "000" + GlyphId;
            return pad.Substring(pad.Length - 3);
        }
        #endregion
    }
}

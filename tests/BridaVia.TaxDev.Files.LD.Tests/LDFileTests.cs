/*
 * Tests the LD page-layout file: reading element lines into typed elements, writing them back
 * unchanged, rendering them to a bitmap, and reporting bad lines. Each element line holds a
 * one-letter type, a row and column position, a third field and a fourth field, separated by
 * pipes. Read, Write and ConvertToBitmap return a list of errors instead of throwing, and an empty
 * list means success. ConvertToBitmap draws whatever is in LDElements, so elements added in code
 * after Read are drawn too.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using BridaVia.TaxDev.Files.LD;
using Xunit;

namespace BridaVia.TaxDev.Files.LD.Tests
{
    public class LDFileTests : IDisposable
    {
        // One line of every element kind, written the way LDFile.Write puts them back.
        private static readonly string[] Elements =
        {
            "'layout of a test page",
            "T|02.000R05.000C|10P|Total <b>due</b>",
            "L|03.000R05.000C|03H|20",
            "G|04.000R05.000C|XXX|042",
            "S|05.000R05.000C|XXX|02.5H10W",
            "X|06.000R05.000C|XXX|S",
            "D|07.000R05.000C|XXX|12",
        };

        private readonly string dir = Path.Combine(Path.GetTempPath(), "ldtests-" + Guid.NewGuid().ToString("N"));

        public LDFileTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        private string WriteInput(string name, params string[] lines)
        {
            var path = Path.Combine(dir, name);
            File.WriteAllLines(path, lines);
            return path;
        }

        [Fact]
        public void ReadsEveryElementKindAndWritesThemBack()
        {
            // F and B lines, blank lines and the Ctrl-Z marker are skipped.
            var input = new[] { "F|font table" }.Concat(Elements).Concat(new[] { "", "\x1A" }).ToArray();
            var ld = new LDFile();

            Assert.Empty(ld.Read(WriteInput("page.ld", input)));
            Assert.Equal(new[] { typeof(LDComment), typeof(LDText), typeof(LDLine), typeof(LDGlyph),
                typeof(LDShader), typeof(LDCheckbox), typeof(LDLeaderDots) }, ld.LDElements.Select(e => e.GetType()));
            var text = (LDText)ld.LDElements[1];
            // The tags are stripped from the sanitized text but still split it into blocks, and
            // the block after the opening tag is bold.
            Assert.Equal("Total due", text.SanitizedText);
            Assert.True(text.LDTextBlocks[1].IsBold);

            var copy = Path.Combine(dir, "copy.ld");
            Assert.Empty(ld.Write(copy));
            // Every element line comes back exactly as read, including the comment and the
            // zero-padded positions.
            Assert.Equal(Elements, File.ReadAllLines(copy));
        }

        [Fact]
        public void DecimalPointsSurviveARoundTripUnderADecimalCommaCulture()
        {
            var lines = new[] { "L|03.500R05.250C|03H|20.5", "S|05.000R05.000C|XXX|02.5H10W" };
            var culture = CultureInfo.CurrentCulture;
            // Under de-DE, 3.5 is written as 3,5, so a culture-dependent parse or format would
            // change "03.500" or "20.5" on the way through.
            CultureInfo.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                var ld = new LDFile();
                Assert.Empty(ld.Read(WriteInput("page.ld", lines)));
                var copy = Path.Combine(dir, "copy.ld");
                Assert.Empty(ld.Write(copy));
                Assert.Equal(lines, File.ReadAllLines(copy));
            }
            finally { CultureInfo.CurrentCulture = culture; }
        }

        [Fact]
        public void RendersA300DpiLetterPageTurnedForLandscapeNames()
        {
            var portrait = new LDFile();
            portrait.Read(WriteInput("page.ld", Elements));
            Assert.Empty(portrait.ConvertToBitmap());
            using (var bmp = new Bitmap(Path.Combine(dir, "page.ld.bmp")))
            {
                // Worked: a letter page of 8.5 by 11 inches at 300 dpi is 2550 by 3300 pixels.
                Assert.Equal(new Size(2550, 3300), bmp.Size);
                // The 20-column line at row 3, column 5 runs from x 138 to 738 at y 135.
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(400, 135).ToArgb());
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(400, 160).ToArgb());
                // The 12 leader dots at row 7, column 5: one in each column, from x 150 to 480 at y 350.
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(150, 350).ToArgb());
                Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(480, 350).ToArgb());
                // The dots repeat every 30 pixels, so the twelfth sits at 150 + 11 × 30 = 480; x
                // 165 falls between the first two, and x 510 is where a thirteenth would be.
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(165, 350).ToArgb());
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(510, 350).ToArgb());
            }

            var landscape = new LDFile();
            landscape.Read(WriteInput("wide~.ld", Elements));
            // The name wide~.ld draws the page turned to 3300 by 2550, and the given path takes
            // the place of the input name, with .bmp added.
            Assert.Empty(landscape.ConvertToBitmap(Path.Combine(dir, "wide")));
            using (var bmp = new Bitmap(Path.Combine(dir, "wide.bmp")))
                Assert.Equal(new Size(3300, 2550), bmp.Size);
        }

        [Fact]
        public void AnElementThatCannotBeDrawnComesBackFromTheBitmap()
        {
            var ld = new LDFile();
            ld.Read(WriteInput("page.ld", Elements));
            // A text element made in code, given its size but no text yet.
            ld.LDElements.Add(new LDText { Row = 3, Column = 5, Size = 10 });

            // The element that cannot be drawn does not stop the render: one error comes back and
            // the bitmap is still saved.
            var errors = ld.ConvertToBitmap();

            Assert.Contains("(rendering element)", Assert.Single(errors).Message);
            Assert.True(File.Exists(Path.Combine(dir, "page.ld.bmp")));
        }

        [Fact]
        public void BadLinesComeBackWithTheirLineNumbers()
        {
            var ld = new LDFile();
            var errors = ld.Read(WriteInput("bad.ld", Elements[1], "Q|01.000R01.000C|XXX|x", "", "L|01.000R01.000C|03H|-4", "T|no pipes"));

            Assert.Equal(new[] { 2, 4, 5 }, errors.Select(e => e.LineInFile));
            Assert.Contains("(type)", errors[0].Message);
            Assert.Contains("(length)", errors[1].Message);
            Assert.Contains("(missing delimiters)", errors[2].Message);
            Assert.Single(ld.LDElements);

            // A missing input file, and a fresh LDFile written without a path, each give one error
            // instead of an exception.
            Assert.Single(new LDFile().Read(Path.Combine(dir, "missing.ld")));
            Assert.Single(new LDFile().Write());
        }

        [Fact]
        public void FixedFontTextIsMeasuredInTheFixedFace()
        {
            // Font F is drawn in a fixed-width face, so narrow and wide letters measure the same.
            Assert.Equal(new LDText("T|02.000R05.000C|10F|WWWW").GetPixelLength(),
                new LDText("T|02.000R05.000C|10F|iiii").GetPixelLength());
        }

        [Fact]
        public void GlyphIdsMapOntoTheShippedBitmaps()
        {
            // 064 is drawn with glyph 42; an id without a bitmap gives none.
            var glyph = new LDGlyph("G|04.000R05.000C|XXX|064");
            // GetFourthElement writes the glyph id as three digits, so 42 comes out as 042.
            Assert.Equal("42", glyph.GlyphId);
            Assert.Equal("042", glyph.GetFourthElement());
            using (var bmp = glyph.GetBitmap())
                Assert.NotNull(bmp);
            Assert.Null(new LDGlyph("G|04.000R05.000C|XXX|999").GetBitmap());
        }
    }
}

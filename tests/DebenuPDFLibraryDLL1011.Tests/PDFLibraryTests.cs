/*
 * Builds a two-page letter-size PDF form with iTextSharp in a fresh temporary folder for each
 * test, then drives the PDFLibrary wrapper against it. The tests read pages, outline and form
 * fields without an unlock, check that licensed calls report LockedError and write nothing, and
 * check that a library file that cannot be loaded makes calls return 0. The constructor writes
 * form.pdf before any test body runs, and Dispose deletes the whole folder.
 */
using System;
using System.IO;
using DebenuPDFLibraryDLL1011;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Xunit;

namespace DebenuPDFLibraryDLL1011.Tests
{
  public class PDFLibraryTests : IDisposable
  {
    /// <summary>
    /// A GUID in N format (32 hex digits, no dashes) makes a separate folder for each test
    /// instance, since xUnit builds a new instance per test.
    /// </summary>
    private readonly string dir = Path.Combine(Path.GetTempPath(), "pdflib-" + Guid.NewGuid().ToString("N"));
    private readonly string pdf;

    public PDFLibraryTests()
    {
      Directory.CreateDirectory(dir);
      pdf = Path.Combine(dir, "form.pdf");
      WriteForm(pdf);
    }

    public void Dispose() => Directory.Delete(dir, true);

    /// <summary>Two letter pages, a text field on page 1, a signature field on page 2, one outline.</summary>
    internal static void WriteForm(string path)
    {
      using (var stream = new FileStream(path, FileMode.Create))
      {
        var document = new Document(PageSize.Letter);
        var writer = PdfWriter.GetInstance(document, stream);
        document.Open();
        document.Add(new Paragraph("Page one"));
        // The outline attaches itself to the root outline in its constructor, so the object is not
        // kept; the test expects OutlineCount to be 1.
        new PdfOutline(writer.RootOutline, new PdfDestination(PdfDestination.FIT), "Form");
        writer.AddAnnotation(new TextField(writer, new Rectangle(72, 600, 272, 620), "Name").GetTextField());
        document.NewPage();
        document.Add(new Paragraph("Page two"));
        var signature = PdfFormField.CreateSignature(writer);
        signature.FieldName = "Ann@1040=jd";
        // The widget rectangle is in lower-left page coordinates: 100,92 to 300,142 is 200 wide
        // and 50 high, and its top edge sits 792 - 142 = 650 below the top of the page.
        signature.SetWidget(new Rectangle(100, 92, 300, 142), PdfAnnotation.HighlightInvert);
        signature.Flags = PdfAnnotation.FLAGS_PRINT;
        writer.AddAnnotation(signature);
        document.Close();
      }
    }

    [Fact]
    public void ReadsPagesFormFieldsAndOutlinesWhileLocked()
    {
      var lib = new PDFLibrary("QuickPDF10.dll");
      Assert.Equal(0, lib.UnlockKey("YOUR_QUICKPDF_LICENSE_KEY"));
      Assert.Equal(0, lib.Unlocked());
      Assert.Equal(1, lib.LoadFromFile(pdf, ""));
      Assert.Equal(2, lib.PageCount());
      Assert.Equal(612, lib.PageWidth());
      Assert.Equal(792, lib.PageHeight());
      Assert.Equal(1, lib.OutlineCount());
      Assert.Equal(2, lib.FormFieldCount());
      // Field order is not assumed. If field 1 reports type 6 it is taken as the signature,
      // otherwise field 2 is; 3 - sig picks the other field (3 - 1 = 2, 3 - 2 = 1), which must
      // report type 1.
      int sig = lib.GetFormFieldType(1) == 6 ? 1 : 2;
      Assert.Equal(1, lib.GetFormFieldType(3 - sig));
      Assert.Equal("Ann@1040=jd", lib.GetFormFieldTitle(sig));
      Assert.Equal(2, lib.GetFormFieldPage(sig));
      // Bounds are expected as left, top, width, height, with top measured from the page top, so
      // the rectangle above gives 100, 650, 200, 50.
      Assert.Equal(new[] { 100d, 650, 200, 50 }, new[] { lib.GetFormFieldBound(sig, 0), lib.GetFormFieldBound(sig, 1), lib.GetFormFieldBound(sig, 2), lib.GetFormFieldBound(sig, 3) });
      // Field indexes start at 1, so index 0 answers 0 and leaves InvalidIndexError as the last
      // error code.
      Assert.Equal(0, lib.GetFormFieldType(0));
      Assert.Equal(QuickPDFDLL.InvalidIndexError, lib.LastErrorCode());
    }

    [Fact]
    public void LicensedCallsFailAsLocked()
    {
      var lib = new PDFLibrary("QuickPDF10.dll");
      lib.UnlockKey("any key");
      string output = Path.Combine(dir, "out.pdf");
      Assert.Equal(0, lib.MergeFiles(pdf, pdf, output));
      Assert.Equal(QuickPDFDLL.LockedError, lib.LastErrorCode());
      Assert.Equal(0, lib.LoadFromString(File.ReadAllBytes(pdf), ""));
      Assert.Equal(0, lib.NewDocument());
      Assert.Equal(0, lib.EncryptFile(pdf, output, "o", "u", 1, 0));
      Assert.Equal(0, lib.DecryptFile(pdf, "", output));
      lib.LoadFromFile(pdf, "");
      lib.SelectPage(2);
      // Rendering, adding and selecting an image, and DrawImage below, are expected to succeed
      // while locked; only the final save is refused.
      Assert.True(lib.SelectImage(lib.AddImageFromString(lib.RenderPageToString(10, 2, 0), 0)) == 1);
      Assert.Equal(1, lib.DrawImage(100, 650, 200, 50));
      Assert.Equal(0, lib.SaveToFile(output));
      Assert.Equal(QuickPDFDLL.LockedError, lib.LastErrorCode());
      // A refused SaveToFile leaves no output file behind.
      Assert.False(File.Exists(output));
    }

    [Fact]
    public void MissingLibraryAnswersZero()
    {
      // When the library path cannot be loaded, both calls tried here return 0 instead of
      // throwing.
      var lib = new PDFLibrary("NoSuchLibrary.dll");
      Assert.Equal(0, lib.LoadFromFile(pdf, ""));
      Assert.Equal(0, lib.PageCount());
    }
  }
}

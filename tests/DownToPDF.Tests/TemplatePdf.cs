// Test helper: writes a template PDF like the ones DownToPDF fills: one letter-size page per form,
// each with a top-level bookmark that carries the form key in a custom /DataTitle entry.
// Data/PER/template.pdf was written by Write(path, Sample).
using System.IO;
using iTextSharp.text;
using iTextSharp.text.pdf;

namespace DownToPDF.Tests
{
	public static class TemplatePdf
	{
		public static readonly string[] Sample = { "F1040", "SCHA.PG1", "CKLIST", "DEPDETAIL" };

		public static void Write(string path, params string[] dataTitles)
		{
			using (var stream = new FileStream(path, FileMode.Create))
			{
				var document = new Document(PageSize.Letter);
				var writer = PdfWriter.GetInstance(document, stream);
				document.Open();
				// A cover page whose bookmark has no data title: listed but not filled.
				document.Add(new Paragraph("Cover"));
				new PdfOutline(writer.RootOutline, new PdfDestination(PdfDestination.FIT), "Cover");
				foreach (var title in dataTitles)
				{
					document.NewPage();
					document.Add(new Paragraph("Form " + title));
					var outline = new PdfOutline(writer.RootOutline, new PdfDestination(PdfDestination.FIT), title);
					outline.Put(new PdfName("DataTitle"), new PdfString(title));
				}
				document.Close();
			}
		}
	}
}

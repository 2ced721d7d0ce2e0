using System;
using System.IO;
using System.Linq;
using System.Text;
using BelritecPrintFileClass.Tests;
using ConsoleTest;
using iTextSharp.text.pdf;
using Xunit;

namespace DownToPDF.Tests
{
	/// <summary>
	/// Runs the program's Main in a temporary package folder (the .up file is found relative to the
	/// working directory, as ..\PER\PERc.org), so the tests of this class run one after another.
	/// </summary>
	public class DownToPdfTests : IDisposable
	{
		private static readonly string LogPath = Path.GetTempPath() + "DownToPdferror.log";
		private readonly string _oldDirectory = Environment.CurrentDirectory;
		private readonly string _root = Path.Combine(Path.GetTempPath(), "downtopdf-" + Guid.NewGuid().ToString("N"));
		private readonly string _dir;

		public DownToPdfTests()
		{
			_dir = Path.Combine(_root, "PER");
			Directory.CreateDirectory(_dir);
			Environment.CurrentDirectory = _dir;
		}

		public void Dispose()
		{
			Environment.CurrentDirectory = _oldDirectory;
			Directory.Delete(_root, true);
		}

		private static void Run(params string[] args) =>
			typeof(Fielder).Assembly.EntryPoint.Invoke(null, new object[] { args });

		private void CopySample()
		{
			foreach (var file in Directory.GetFiles(Path.Combine(Path.GetDirectoryName(typeof(DownToPdfTests).Assembly.Location), "Data", "PER")))
				File.Copy(file, Path.Combine(_dir, Path.GetFileName(file)));
		}

		/// <summary>The text of every stream in the PDF, where flattened fields leave their values.</summary>
		private static string StreamText(PdfReader reader)
		{
			var text = new StringBuilder();
			for (int i = 1; i < reader.XrefSize; i++)
				if (reader.GetPdfObject(i) is PrStream stream)
					text.Append(Encoding.ASCII.GetString(PdfReader.GetStreamBytes(stream)));
			return text.ToString();
		}

		private static int XObjectCount(PdfReader reader, int page) =>
			reader.GetPageN(page).GetAsDict(PdfName.Resources)?.GetAsDict(PdfName.Xobject)?.Size ?? 0;

		[Fact]
		public void FillsAndFlattensTheTemplateFromThePrintAndUpFiles()
		{
			CopySample();
			var template = File.ReadAllBytes("template.pdf");

			Run("00ECB570.OI5", "template.pdf", "out.pdf");

			Assert.Equal(template, File.ReadAllBytes("template.pdf"));
			var reader = new PdfReader("out.pdf");
			Assert.Empty(reader.AcroFields.Fields);
			var text = StreamText(reader);
			foreach (var value in new[] { "(JOHN Q SAMPLE)", "(123-45-6789)", "(12 MAIN ST)", "(SPRINGFIELD MI)", "(4,210)", "(6,000)" })
				Assert.Contains(value, text);
			Assert.DoesNotContain("HIDDEN", text);
			// The checklist page gets its three boxes and a blank, the detail page its rows.
			Assert.Equal(4, XObjectCount(reader, 4));
			Assert.True(XObjectCount(reader, 5) > 30);
			reader.Close();
			Assert.Contains("Complete.", File.ReadAllText(LogPath));
		}

		[Fact]
		public void WithoutAnOutputPathTheTemplateIsReplaced()
		{
			PrintFileWriter.Sample().Write("00ECB570.OI5");
			File.Copy(Path.Combine(Path.GetDirectoryName(typeof(DownToPdfTests).Assembly.Location), "Data", "PER", "PERc.org"), "PERc.org");
			TemplatePdf.Write("form.pdf", "F1040");

			Run("00ECB570.OI5", "form.pdf");

			var reader = new PdfReader("form.pdf");
			Assert.Contains("(123-45-6789)", StreamText(reader));
			reader.Close();
			Assert.False(File.Exists("form.pdf.pdf"));
		}

		[Fact]
		public void WhenStampingInPlaceFailsTheTemplateIsKept()
		{
			PrintFileWriter.Sample().Write("00ECB570.OI5");
			File.Copy(Path.Combine(Path.GetDirectoryName(typeof(DownToPdfTests).Assembly.Location), "Data", "PER", "PERc.org"), "PERc.org");
			// A PDF with no bookmarks, which the stamping cannot read its forms from.
			using (var stream = new FileStream("form.pdf", FileMode.Create))
			{
				var document = new iTextSharp.text.Document();
				PdfWriter.GetInstance(document, stream);
				document.Open();
				document.Add(new iTextSharp.text.Paragraph("Form"));
				document.Close();
			}
			var original = File.ReadAllBytes("form.pdf");

			Run("00ECB570.OI5", "form.pdf");

			Assert.Equal(original, File.ReadAllBytes("form.pdf"));
			Assert.False(File.Exists("form.pdf.pdf"));
		}

		[Fact]
		public void OtherArgumentCountsOnlyLogTheUsage()
		{
			Run("only-one.PF");

			var log = File.ReadAllText(LogPath);
			Assert.Contains("Usage: DownToPDF.exe input.PF input.pdf [output.pdf]", log);
			Assert.EndsWith("Complete." + Environment.NewLine, log);
		}

		[Fact]
		public void ErrorsAreLoggedAndNoOutputIsWritten()
		{
			CopySample();
			File.Move("PERc.org", "other.org");
			Run("00ECB570.OI5", "template.pdf", "out.pdf");
			Assert.Contains("ReadAllLines()", File.ReadAllText(LogPath));
			Assert.False(File.Exists("out.pdf"));

			// A return print file (.P) has no organizer program, so no .up file can be chosen.
			File.Move("00ECB570.OI5", "00ECB570.PI5");
			Run("00ECB570.PI5", "template.pdf", "out.pdf");
			Assert.Contains("'None' is not a valid program", File.ReadAllText(LogPath));
			Assert.False(File.Exists("out.pdf"));
		}
	}
}

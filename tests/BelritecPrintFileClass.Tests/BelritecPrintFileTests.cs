/*
 * Checks the print-file class against the sample return in Data/00ECB570.PI5 and against files
 * built in code. Each test reads through the constructor, which takes a path and a second string;
 * the tests pair .PI5 files with "2015" and Twofish-encrypted .PI6 files with "2016". One test
 * saves a parsed file and reads the result back, so the save path and the reader are checked
 * against each other. SetUp gives every test its own temporary directory under a GUID name, and
 * TearDown deletes it with everything in it.
 */
using System;
using System.IO;
using System.Linq;
using main.belritec.prt.printfilecomparer;
using NUnit.Framework;
using twofishnetwrapper;

namespace BelritecPrintFileClass.Tests
{
	[TestFixture]
	public class BelritecPrintFileTests
	{
		private string _dir;

		[SetUp]
		public void SetUp()
		{
			_dir = Path.Combine(Path.GetTempPath(), "pf019-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(_dir);
		}

		[TearDown]
		public void TearDown() => Directory.Delete(_dir, true);

		/// <summary>
		/// Resolved against the test assembly's folder, so the sample must sit under Data there.
		/// </summary>
		private string SamplePath => Path.Combine(TestContext.CurrentContext.TestDirectory, "Data", "00ECB570.PI5");

		[Test]
		public void PlainFileGivesFormsWithRepeatSuffixesMessagePagesAndHeader()
		{
			var pf = new BelritecPrintFile(SamplePath, "2015");

			Assert.AreEqual("JOHN Q SAMPLE", pf.NameOnReturn);
			Assert.AreEqual("orc", pf.orgHeaderType);
			Assert.AreEqual("<email>john@example.com</email>", pf.orgHeaderEmail);
			CollectionAssert.IsSubsetOf(new[] { "W2(0001)", "W2(0002)", "W2(0003)" }, pf.Forms.Keys);
			Assert.IsFalse(pf.Forms.ContainsKey("W2"));
			// The third W2 record gets the (0003) suffix and instance number 3, and keeps the
			// group value of 2 stored in its record.
			Assert.AreEqual(3, pf.Forms["W2(0003)"].instanceNumber);
			Assert.AreEqual(2, pf.Forms["W2(0003)"].groupID);
			Assert.IsFalse(pf.Forms.ContainsKey("LETTER") || pf.Forms.ContainsKey("PRIVACY"));
			CollectionAssert.AreEqual(new[] { "FED-3", "FED-7", "ETD-1", "MI-2" }, pf.MessagePages);

			var f1040 = pf.Forms["F1040"].Fields;
			Assert.AreEqual("123-45-6789", f1040["G-SSN"].FieldData);
			// Rows are stored in hundredths: PrintFileWriter.Sample writes G-SSN at row 500, which
			// reads back as 5.0.
			Assert.AreEqual(5.0, f1040["G-SSN"].Row);
			// Unnamed fields are keyed by row and column; amounts (0x4E) by their right edge, in
			// plain form.
			Assert.AreEqual("SPRINGFIELD MI", f1040["9.79_5"].FieldData);
			// Worked: the unnamed city field at row 979, column 500 is keyed "9.79_5"; the amount
			// at row 1600, column 6000 has its left edge at 60, and "(1,234)" is 7 characters
			// wide, so its key is "16_67", while the parentheses become a minus sign and the comma
			// is dropped.
			Assert.AreEqual("-1234", f1040["16_67"].FieldData);
		}

		[Test]
		public void TwofishEncryptedFileReadsLikeThePlainOne()
		{
			var path = Path.Combine(_dir, "00ECB570.PI6");
			File.Copy(SamplePath, path);
			new TwoFish().EncryptPrintFile(path);
			// The first 22 bytes hold the name on the return, so a difference there shows that the
			// copy really was encrypted before it is read.
			Assert.AreNotEqual(File.ReadAllBytes(SamplePath).Take(22), File.ReadAllBytes(path).Take(22));

			var pf = new BelritecPrintFile(path, "2016");

			// The encrypted copy yields the same 31 forms as the plain file, with LETTER and
			// PRIVACY still left out.
			Assert.AreEqual(31, pf.Forms.Count);
			Assert.AreEqual("JOHN Q SAMPLE", pf.NameOnReturn);
			Assert.AreEqual("4,210", pf.Forms["SCHA.PG1"].Fields["A-MED"].FieldData);
			CollectionAssert.AreEqual(new[] { "FED-3", "FED-7", "ETD-1", "MI-2" }, pf.MessagePages);
		}

		[Test]
		public void SavedEncryptedFileReadsBackToTheSameFormsAndFields()
		{
			var original = new BelritecPrintFile(SamplePath, "2015");
			var path = Path.Combine(_dir, "00ECB570.PI6");
			// The .PI6 target comes out encrypted, as the differing leading bytes show.
			original.save(path);
			Assert.AreNotEqual(File.ReadAllBytes(SamplePath).Take(22), File.ReadAllBytes(path).Take(22));

			var copy = new BelritecPrintFile(path, "2016");

			Assert.AreEqual(original.NameOnReturn, copy.NameOnReturn);
			Assert.AreEqual(original.orgHeaderType, copy.orgHeaderType);
			Assert.AreEqual(original.orgHeaderEmail, copy.orgHeaderEmail);
			CollectionAssert.AreEqual(original.MessagePages, copy.MessagePages);
			CollectionAssert.AreEqual(original.Forms.Keys, copy.Forms.Keys);
			foreach (var key in original.Forms.Keys)
			{
				BelritecPrintFileForm a = original.Forms[key], b = copy.Forms[key];
				// The six per-form values are compared as one array, and the form key is passed as
				// the message so a failure names the form.
				Assert.AreEqual(new[] { a.eNumber, a.instanceNumber, a.flags, a.category, a.groupID, a.extra },
					new[] { b.eNumber, b.instanceNumber, b.flags, b.category, b.groupID, b.extra }, key);
				// Anonymous objects compare by value, so the field lists must match in order as
				// well as in content.
				Assert.AreEqual(a.Fields.Values.Select(f => new { f.FieldId, f.FieldData, f.Row, f.Column, f.FontType, f.EFType }),
					b.Fields.Values.Select(f => new { f.FieldId, f.FieldData, f.Row, f.Column, f.FontType, f.EFType }), key);
			}
		}

		[Test]
		public void SaveKeepsTheHeaderBytesItDoesNotHold()
		{
			// Every byte value after the name, as a return's resident state, refunds and state
			// entries have them (some under the place the organizer's e-mail is read from).
			byte[] bytes = File.ReadAllBytes(SamplePath);
			// Worked: byte 300 becomes 44 (300 mod 256). None of these values come from the
			// sample, so a save that rebuilt any header byte from parsed values would show up as a
			// mismatch.
			for (int i = 22; i < 1300; i++) bytes[i] = (byte)i;
			string path = Path.Combine(_dir, "00ECB570.PI5"), copy = Path.Combine(_dir, "00ECB571.PI5");
			File.WriteAllBytes(path, bytes);

			new BelritecPrintFile(path, "2015").save(copy);

			CollectionAssert.AreEqual(bytes.Take(1300), File.ReadAllBytes(copy).Take(1300));
			// Form records start at offset 1300, so the altered header still leaves all 31 forms
			// readable.
			Assert.AreEqual(31, new BelritecPrintFile(copy, "2015").Forms.Count);
		}

		[Test]
		public void NegativeFieldLengthEndsTheFormAndLaterIdsReplaceEarlierOnes()
		{
			var writer = new PrintFileWriter();
			// Two fields share the id "A", and the form's dictionary keeps the later content.
			var form = writer.Form("F1040").Add(300, 500, "A", "first").Add(400, 500, "A", "second");
			// A content length of -1 on field B makes the reader stop the form there, so B and C
			// never reach the dictionary.
			form.Fields.Add(new PrintFileWriter.SampleField { Row = 500, Column = 500, Id = "B", Content = "lost", Length = -1 });
			form.Add(600, 500, "C", "also lost");
			// SCHB is still found because each record's leading end offset points past F1040's
			// unread bytes.
			writer.Form("SCHB").Add(300, 500, "D", "kept");
			var path = Path.Combine(_dir, "00000001.PI5");
			writer.Write(path);

			var pf = new BelritecPrintFile(path, "2015");

			CollectionAssert.AreEqual(new[] { "A" }, pf.Forms["F1040"].Fields.Keys);
			Assert.AreEqual("second", pf.Forms["F1040"].Fields["A"].FieldData);
			Assert.AreEqual("kept", pf.Forms["SCHB"].Fields["D"].FieldData);
		}

		[Test]
		public void MissingFileOrNonDigitVersionThrows()
		{
			Assert.Throws<FileNotFoundException>(() => new BelritecPrintFile(Path.Combine(_dir, "00000002.PI5"), "2015"));
			// Neither file exists, so the FormatException for the .PIX name shows that the
			// extension's digit is checked before the file is opened.
			Assert.Throws<FormatException>(() => new BelritecPrintFile(Path.Combine(_dir, "00000002.PIX"), "2015"));
		}
	}
}

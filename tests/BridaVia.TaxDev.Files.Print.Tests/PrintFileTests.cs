/*
 * Tests the print-file reader, which collects its failures in an Exceptions list instead of
 * throwing. The helpers build files in the layout the reader expects: a 1300-byte header, either
 * for a return (name, state, two Int32 amounts, package, year and state headers) or for an
 * organizer or pro forma (name, two-letter program, type letter and e-mail XML), followed by the
 * form records. Forms is the four-form sample: a 1040 with two fields, a LETTER, a MESSAGES page
 * and a GANOTES page, whose continuation lines sit at wide columns. The tests cover the parsed
 * header, forms and fields, encrypted input, skipped letters, grouped messages and notes, and
 * rejected names.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using BridaVia.TalriLix.Tools.LanreLin;
using BridaVia.TaxDev.Files.Print;
using BridaVia.TaxDev.Files.Print.Diagnostics;
using BridaVia.TaxDev.IO.Environment;
using Xunit;

namespace BridaVia.TaxDev.Files.Print.Tests
{
    public class PrintFileTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "printtests-" + Guid.NewGuid().ToString("N"));

        public PrintFileTests() { Directory.CreateDirectory(dir); }

        public void Dispose() { Directory.Delete(dir, true); }

        // Writes a print file: the 1300-byte header, then each form (end offset, six shorts, name)
        // with its fields (row, column, length, id length, ef length, four bytes, font flag, id, content),
        // then a zero end offset.
        private static byte[] PrintFileBytes(byte[] header, params (string name, (short col, string id, string text)[] fields)[] forms)
        {
            var ms = new MemoryStream();
            var w = new BinaryWriter(ms, Encoding.ASCII);
            w.Write(header);
            foreach (var form in forms)
            {
                var body = new MemoryStream();
                var b = new BinaryWriter(body, Encoding.ASCII);
                // Every form here gets pricing number 7, and zero flags, category, group and
                // extra.
                b.Write((short)7);
                b.Write((short)form.name.Length);
                b.Write((short)0); b.Write((short)0); b.Write((short)0); b.Write((short)0);
                b.Write(Encoding.ASCII.GetBytes(form.name));
                // Rows count up from 1 within each form, so each field has its own row.
                short row = 1;
                foreach (var f in form.fields)
                {
                    b.Write(row++); b.Write(f.col); b.Write((short)f.text.Length);
                    b.Write((short)f.id.Length); b.Write((short)0);
                    b.Write(new byte[] { 0, 0, 0, 10 }); b.Write((short)0);
                    b.Write(Encoding.ASCII.GetBytes(f.id));
                    b.Write(Encoding.ASCII.GetBytes(f.text));
                }
                // The leading Int32 is the offset one past the form's last byte.
                w.Write((int)(ms.Position + 4 + body.Length + 1));
                // Worked: the first form starts at 1300, so with a 60-byte body its offset is 1300
                // + 4 + 60 + 1 = 1365; the 4 covers the Int32 itself.
                w.Write(body.ToArray());
            }
            // A zero end offset marks that no forms follow.
            w.Write(0);
            return ms.ToArray();
        }

        private static byte[] ReturnHeader(string package)
        {
            var h = new byte[PrintFileUtils.HeaderLength];
            var w = new BinaryWriter(new MemoryStream(h), Encoding.ASCII);
            w.Write(Encoding.ASCII.GetBytes("ANN TAXPAYER".PadRight(22)));
            w.Write(Encoding.ASCII.GetBytes("GA"));
            w.Write(-1500); w.Write(200);
            w.Write(Encoding.ASCII.GetBytes(package));
            w.Write(Encoding.ASCII.GetBytes("19"));
            // The field widths add up to 88, so the state count is written at byte 88 and the
            // bytes before it stay zero.
            w.Seek(22 + 2 + 4 + 4 + 3 + 2 + 14 + 1 + 1 + 4 + 10 + 1 + 1 + 8 + 6 + 1 + 1 + 1 + 1 + 1, SeekOrigin.Begin);
            w.Write((byte)1);                       // number of states
            w.Seek(4 + 4, SeekOrigin.Current);
            w.Write(Encoding.ASCII.GetBytes("GA"));
            w.Write((byte)1);
            // The form name is padded to 8 characters, and the reader trims it back to GA500.
            w.Write(Encoding.ASCII.GetBytes("GA500   "));
            w.Write(200);
            return h;
        }

        private static byte[] OrgProHeader(string program, string letter)
        {
            var h = new byte[PrintFileUtils.HeaderLength];
            // The name is padded to 32, then come the two-letter program at 32, the type letter at
            // 34, and the e-mail XML at 35 padded to 65 characters, the same offsets
            // PrintFileWriter uses.
            Encoding.ASCII.GetBytes("BOB CLIENT".PadRight(32) + program + letter + "<email>bob@example.com</email>".PadRight(65)).CopyTo(h, 0);
            return h;
        }

        private static readonly (string, (short, string, string)[])[] Forms =
        {
            ("1040", new (short, string, string)[] { (10, "F1040L1", "ANN"), (40, "F1040L7", "52000") }),
            ("LETTER", new (short, string, string)[] { (10, "", "Dear Ann") }),
            ("MESSAGES", new (short, string, string)[] { (10, "", " 0012 Missing W-2"), (800, "", "see wages"), (10, "", "0013 Check bank") }),
            ("GANOTES", new (short, string, string)[] { (10, "", "5 Note five"), (900, "", "more"), (10, "", "* Preparer Notes *"), (900, "", "dropped") }),
        };

        private string Write(string name, byte[] bytes)
        {
            var path = Path.Combine(dir, name);
            File.WriteAllBytes(path, bytes);
            return path;
        }

        [Fact]
        public void ReadsHeaderFormsAndFieldsOfAPlainFile()
        {
            var pf = PrintFileReader.Read(Write("00ECB570.PI5", PrintFileBytes(ReturnHeader("PER"), Forms)));

            Assert.Empty(pf.Exceptions);
            Assert.Equal("00ECB570.PI5", pf.FileName);
            Assert.Equal("ANN TAXPAYER", pf.Header.NameOnReturn);
            // The -1500 written at byte 24, right after the name and state, is reported as a
            // federal refund of 1500.
            Assert.Equal(1500, pf.Header.FederalRefund);
            Assert.Equal(BelritecPackage.Individual, pf.Header.Package);
            // The two-digit year "19" reads as 2019, and the package code PER as Individual.
            Assert.Equal(2019, pf.Header.Year);
            Assert.Equal("GA500", pf.Header.StateHeaders.Single().FormName);
            Assert.Equal(new[] { "1040", "LETTER", "MESSAGES", "GANOTES" }, pf.Forms.Select(f => f.FormName));
            Assert.Equal(new[] { "F1040L1", "F1040L7" }, pf.Forms[0].Fields.Select(f => f.EfId));
            Assert.Equal("52000", pf.Forms[0].Fields[1].Content);
            // The first form record begins right after the 1300-byte header.
            Assert.Equal(1300, pf.Forms[0].Location);
        }

        [Fact]
        public void DecryptsVersionSixFilesThroughLanreLin()
        {
            var plain = Write("plain.bin", PrintFileBytes(ReturnHeader("CRP"), Forms));
            var encrypted = new LanreLinWrapper().EncryptToBuffer(plain);
            Assert.NotEqual(File.ReadAllBytes(plain).Take(22), encrypted.Take(22));

            // The lowercase .pc6 extension is accepted, and its 6 has the reader decrypt the file.
            var pf = PrintFileReader.Read(Write("1a2b3c4d.pc6", encrypted));
            Assert.Empty(pf.Exceptions);
            Assert.Equal(BelritecPackage.Corporation, pf.Header.Package);
            Assert.Equal(4, pf.Forms.Count);

            // Below version 6 an encrypted file is still decrypted once its raw header does not match.
            Assert.Equal(4, PrintFileReader.Read(Write("1A2B3C4D.PC5", encrypted)).Forms.Count);
        }

        [Fact]
        public void IgnoreRtfConfigSkipsLetterForms()
        {
            var path = Write("00ECB570.PI5", PrintFileBytes(ReturnHeader("PER"), Forms));
            // Only LETTER is dropped by this config; the message page is still read.
            var pf = PrintFileReader.Read(path, new IgnoreRtfReaderConfig());
            Assert.Equal(new[] { "1040", "MESSAGES", "GANOTES" }, pf.Forms.Select(f => f.FormName));
            Assert.Equal("0012", pf.GetMessageRecords().Single().MessageIds().First());
        }

        [Fact]
        public void MessageAndNoteRecordsCollectTheirPages()
        {
            var pf = PrintFileReader.Read(Write("00ECB570.PI5", PrintFileBytes(ReturnHeader("PER"), Forms)));

            var messages = pf.GetMessageRecords().Single();
            Assert.Equal(BelritecProduct.Federal, messages.Product);
            // The continuation line is joined to message 0012 with a newline, and the leading
            // space before 0012 does not become part of the id.
            Assert.Equal("Missing W-2" + Environment.NewLine + "see wages", messages.Messages["0012"]);
            // MessageIdValues turns the ids "0012" and "0013" into 12 and 13.
            Assert.Equal(new[] { 12, 13 }, messages.MessageIdValues());

            var notes = pf.GetNoteRecords().Single();
            // The notes page takes its product from the GA prefix of GANOTES, while the plain
            // MESSAGES page counts as federal.
            Assert.Equal(BelritecProduct.GA, notes.Product);
            Assert.Equal("Note five" + Environment.NewLine + "more", notes.Notes["5"]);

            // GA-EXMSG counts both as a message page and as an extension page, while a bare MSG or
            // NOTE is not a candidate.
            Assert.True("GA-EXMSG".IsMessagePageCandidate());
            Assert.True(new MessageRecord(new Form { FormName = "GA-EXMSG" }).IsForExtension);
            Assert.False("MSG".IsMessagePageCandidate());
            Assert.False("NOTE".IsNotesPageCandidate());
        }

        [Fact]
        public void OrganizerAndProFormaHeadersGiveProgramAndPackage()
        {
            // An OI5 file with program "or" and letter "c" gives an organizer of the comprehensive
            // type, and its package comes out Individual.
            var org = PrintFileReader.Read(Write("0000000A.OI5", PrintFileBytes(OrgProHeader("or", "c"), Forms[0])));
            Assert.Empty(org.Exceptions);
            var header = Assert.IsType<HeaderOrgPro>(org.Header);
            Assert.Equal(PeriphealProgram.Organizer, header.Program);
            Assert.Equal(ProgramType.Comprehensive, header.ProgramType);
            Assert.Equal(BelritecPackage.Individual, header.Package);
            // Email returns the address without the surrounding email tags.
            Assert.Equal("bob@example.com", header.Email);

            var pro = PrintFileReader.Read(Write("0000000B.OS5", PrintFileBytes(OrgProHeader("pr", "s"), Forms[0])));
            Assert.Empty(pro.Exceptions);
            Assert.Equal(PeriphealProgram.Proforma, ((HeaderOrgPro)pro.Header).Program);
            // The OS5 pro forma file with letter "s" gives the S corporation package.
            Assert.Equal(BelritecPackage.SCorporation, pro.Header.Package);
        }

        [Fact]
        public void AnOrganizerHeaderWhoseTailEndsInZeroBytesIsRead()
        {
            var h = new byte[PrintFileUtils.HeaderLength];
            // Here the e-mail XML is not padded with spaces, so the rest of the header stays zero
            // bytes.
            Encoding.ASCII.GetBytes("BOB CLIENT".PadRight(32) + "orc<email>bob@example.com</email>").CopyTo(h, 0);
            var org = PrintFileReader.Read(Write("0000000A.OI5", PrintFileBytes(h, Forms[0])));
            Assert.Empty(org.Exceptions);
            Assert.Equal("bob@example.com", ((HeaderOrgPro)org.Header).Email);
        }

        [Fact]
        public void BadNamesAndFilesComeBackInExceptions()
        {
            Assert.Contains("Invalid file name format",
                PrintFileReader.Read(Write("return.pdf", new byte[10])).Exceptions.Single().InnerException.Message);
            Assert.Contains("Invalid file name or format",
                PrintFileReader.Read(Write("00000001.PI5", new byte[0])).Exceptions.Single().Message);
            Assert.Single(PrintFileReader.Read(Path.Combine(dir, "00000002.PI5")).Exceptions);
            // A missing file and an empty path each add one exception instead of throwing.
            Assert.Single(PrintFileReader.Read("").Exceptions);
            // A plain file whose package differs from its name is tried as encrypted and rejected.
            Assert.Single(PrintFileReader.Read(Write("00000003.PF5", PrintFileBytes(ReturnHeader("PER"), Forms))).Exceptions);
        }
    }
}

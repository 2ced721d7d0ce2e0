// Test helper: writes print files in the layout the readers expect (019 BelritecPrintFile, 035 PrintFileReader).
// Header of 1300 bytes (name, organizer/pro forma program and type, e-mail XML), then one record per form:
// Int32 end offset (one past the record's last byte, counted from 1), six Int16 values
// (pricing number, name length, flags, category, group, extra), the name, then the fields;
// each field is Int16 row, column (hundredths), content length, id length, EF length, four bytes
// (EF type, flags, font type, font size), Int16 font flag, the id and the content.
// A zero Int32 ends the file. Sample() is the 31-form return shipped as Data/00ECB570.PI5.
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace BelritecPrintFileClass.Tests
{
	public class PrintFileWriter
	{
		public class SampleField
		{
			public short Row, Column;
			public string Id = "", Content = "";
			public byte EfType;
			public short? Length;
		}

		public class SampleForm
		{
			public string Name;
			public short Number, Category = 8, Group;
			public List<SampleField> Fields = new List<SampleField>();

			public SampleForm Add(short row, short column, string id, string content, byte efType = 0)
			{
				Fields.Add(new SampleField { Row = row, Column = column, Id = id, Content = content, EfType = efType });
				return this;
			}
		}

		public string NameOnReturn = "JOHN Q SAMPLE";
		public string ProgramCode = "orc";
		public string EmailXml = "<email>john@example.com</email>";
		public List<SampleForm> Forms = new List<SampleForm>();

		public SampleForm Form(string name, short category = 8, short group = 0)
		{
			var form = new SampleForm { Name = name, Number = (short)(Forms.Count + 1), Category = category, Group = group };
			Forms.Add(form);
			return form;
		}

		public byte[] ToBytes()
		{
			var ascii = Encoding.ASCII;
			var ms = new MemoryStream();
			var w = new BinaryWriter(ms, ascii);
			var header = new byte[1300];
			ascii.GetBytes(NameOnReturn.PadRight(22)).CopyTo(header, 0);
			ascii.GetBytes(ProgramCode).CopyTo(header, 32);
			ascii.GetBytes(EmailXml.PadRight(65)).CopyTo(header, 35);
			w.Write(header);
			foreach (var form in Forms)
			{
				long start = ms.Position;
				w.Write(0);
				w.Write(form.Number);
				w.Write((short)form.Name.Length);
				w.Write((short)0);
				w.Write(form.Category);
				w.Write(form.Group);
				w.Write((short)0);
				w.Write(ascii.GetBytes(form.Name));
				foreach (var f in form.Fields)
				{
					w.Write(f.Row);
					w.Write(f.Column);
					w.Write(f.Length ?? (short)f.Content.Length);
					w.Write((short)f.Id.Length);
					w.Write((short)0);
					w.Write(new byte[] { f.EfType, 0, 0, 10 });
					w.Write((short)0);
					w.Write(ascii.GetBytes(f.Id));
					w.Write(ascii.GetBytes(f.Content));
				}
				long end = ms.Position;
				ms.Position = start;
				w.Write((int)end + 1);
				ms.Position = end;
			}
			w.Write(0);
			return ms.ToArray();
		}

		public void Write(string path) => File.WriteAllBytes(path, ToBytes());

		/// <summary>
		/// The sample return: 31 forms that BelritecPrintFile keeps (three W2 copies among them),
		/// a LETTER and a PRIVACY form that it skips, three message forms, and the F1040, SCHA.PG1,
		/// CKLIST and DEPDETAIL forms that DownToPDF fills into its sample template.
		/// </summary>
		public static PrintFileWriter Sample()
		{
			var pf = new PrintFileWriter();
			pf.Form("LETTER", 0).Add(300, 500, "", "Dear John,");
			pf.Form("F1040")
				.Add(300, 1000, "G-NAME", "JOHN Q SAMPLE")
				.Add(500, 1000, "G-SSN", "123-45-6789")
				.Add(900, 500, "G-ADDR", "12 MAIN ST")
				.Add(979, 500, "", "SPRINGFIELD MI")
				.Add(1200, 500, "G-BOX", "X")
				.Add(1400, 500, "G-HID", "HIDDEN")
				.Add(1600, 6000, "", "(1,234)", 0x4E);
			pf.Form("SCH1").Add(600, 6000, "", "2,500");
			pf.Form("SCH2").Add(600, 6000, "", "0");
			pf.Form("SCH3").Add(600, 6000, "", "150");
			pf.Form("SCHA.PG1").Add(700, 1000, "A-MED", "4,210").Add(900, 1000, "A-TAX", "6,000");
			pf.Form("SCHB").Add(600, 500, "", "FIRST BANK");
			pf.Form("SCHC").Add(600, 500, "", "CONSULTING");
			pf.Form("SCHD").Add(600, 6000, "", "(310)", 0x4E);
			pf.Form("SCHE").Add(600, 500, "", "12 OAK ST");
			pf.Form("SCHSE").Add(600, 6000, "", "1,766");
			pf.Form("W2", 7).Add(400, 500, "W2-EIN", "38-1234567");
			pf.Form("W2", 7).Add(400, 500, "W2-EIN", "38-7654321");
			pf.Form("W2", 7, 2).Add(400, 500, "W2-EIN", "38-1111111");
			pf.Form("PRIVACY", 0).Add(300, 500, "", "Privacy notice");
			pf.Form("1099INT", 7).Add(400, 500, "", "FIRST BANK");
			pf.Form("1099DIV", 7).Add(400, 500, "", "FUND CO");
			pf.Form("1099R", 7).Add(400, 500, "", "PENSION CO");
			pf.Form("F8879").Add(500, 500, "", "JOHN Q SAMPLE");
			pf.Form("F8867", 5).Add(500, 500, "", "PREPARER");
			pf.Form("F8995").Add(600, 6000, "", "412");
			pf.Form("F4562").Add(600, 6000, "", "1,200");
			pf.Form("F8829").Add(600, 6000, "", "350");
			pf.Form("CKLIST", 5)
				.Add(1000, 300, "", " [  ] Did you move this year?")
				.Add(1200, 300, "", " [  ]   [  ] Yes / No: new dependents")
				.Add(1400, 300, "", "Employer name: ______________");
			pf.Form("DEPDETAIL", 5)
				.Add(900, 900, "", "Day care center")
				.Add(1050, 700, "", "Total");
			pf.Form("MESSAGES", 0)
				.Add(200, 500, "", "MESSAGES")
				.Add(1000, 500, "", "3 Form 1040 line 5 is blank")
				.Add(1100, 500, "", "7 Schedule A needs a date");
			pf.Form("ETD_MSG", 0).Add(1000, 500, "", "1 Extension not filed");
			pf.Form("MI-MSG", 0).Add(1100, 500, "", "2 Michigan form incomplete");
			pf.Form("MI1040", 3).Add(400, 500, "", "JOHN Q SAMPLE");
			pf.Form("MISCH1", 3).Add(600, 6000, "", "75");
			pf.Form("FILEINST", 5).Add(400, 500, "", "Mail to the IRS");
			pf.Form("INVOICE", 0).Add(400, 500, "", "Tax preparation 250.00");
			pf.Form("SCHEIC").Add(400, 500, "", "NO CHILDREN");
			return pf;
		}
	}
}

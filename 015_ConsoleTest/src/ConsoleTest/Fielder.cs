/*
 * Reads a .PF print file, loads the .up layout file picked from its header, and adds AcroForm text
 * boxes and check boxes to a template PDF, then flattens them into the output. The constructor
 * runs the whole job: Fieldify must come before FillUpSource because the .up path comes from the
 * parsed header. Print then walks the PDF's outline marks and sends each page to one of three
 * fillers by the mark's data title. The fillers share state. TryGetText records the last group id,
 * which fillDetail reads. _formIndex and formkeyCount track which instance of a repeated form a
 * page uses. _fieldCount keeps field names distinct.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using DownToPDF;
using BridaVia.TaxDev.Files;
using BridaVia.TaxDev.Files.Print;
using BridaVia.TaxDev.Files.UP;
using BridaVia.TaxDev.IO.Environment;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Wpf.MelleTix;

namespace ConsoleTest
{
	/// <summary>
	///     tax forms primary container
	/// </summary>
	public class Fielder
	{
		/// <summary>
		/// Every entry of the .up file in file order; filled once by FillUpSource and then grouped
		/// into _lazyUpDict.
		/// </summary>
		private readonly List<UPEntry> _upEntries = new List<UPEntry>();

		/// <summary>
		/// Maps a page's form key to the .up entries laid out on it; FillFields looks the outline
		/// mark's data title up here.
		/// </summary>
		private readonly Dictionary<string, HashSet<UPEntry>> _lazyUpDict =
			new Dictionary<string, HashSet<UPEntry>>();

		private readonly string _pfPath;

		private readonly string _pdfPath;

		/// <summary>
		/// Parsed .PF file; fillDetail removes each DETAIL form it uses from Forms, so the next
		/// DETAIL mark takes another one.
		/// </summary>
		private PrintFile _belritecForms;
		/// <summary>
		/// Counter prefixed to every field name, so two fields at the same row, column and guid
		/// still get distinct names.
		/// </summary>
		private int _fieldCount;

		// Program and ProgramType stand on the organizer / pro forma header; any other header has neither.
		private HeaderOrgPro OrgProHeader => _belritecForms.Header as HeaderOrgPro ?? new HeaderOrgPro();

		/// <summary>
		/// With no output path the constructor takes the in-place branch below.
		/// </summary>
		public Fielder(string pfPath, string pdfPath)
			: this(pfPath, pdfPath, null)
		{
		}

		/// <summary>
		///     loads up the .up info and assigns .pf info to forms
		/// </summary>
		/// <param name="pfPath"></param>
		/// <param name="pdfPath"></param>
		/// <param name="newPdfPath"></param>
		public Fielder(string pfPath, string pdfPath, string newPdfPath)
		{
			_pfPath = pfPath;
			_pdfPath = pdfPath;
			
			// Order matters: FillUpSource reads _belritecForms.Header, which Fieldify sets.
			Fieldify(_pfPath);
			FillUpSource();

			// Paths are compared after FileInfo resolves them to full paths, so "in.pdf" and
			// ".\in.pdf" count as the same file. In place, "in.pdf" is copied to "in.pdf.pdf",
			// which serves as the template while the output is written to "in.pdf". The output
			// stream uses FileMode.Create, which truncates, so the template must be a different
			// file.
			if (string.IsNullOrEmpty(newPdfPath) || new FileInfo(pdfPath).FullName.Equals(new FileInfo(newPdfPath).FullName))
			{
				var source = _pdfPath + ".pdf";
				newPdfPath = _pdfPath;
				Program.log("_pdfPath: '" + _pdfPath + "' - exist:" + File.Exists(_pdfPath) + Environment.NewLine+
				            "source: '" + source + "' - exist:" + File.Exists(source) + Environment.NewLine +
							"newPdfPath: '" + newPdfPath + "' - exist:" + File.Exists(newPdfPath) + Environment.NewLine + Environment.NewLine);

				// Tells the finally block whether the output was written, so the copy is restored
				// over the original only on failure.
				var printed = false;
				try
				{
					File.Copy(_pdfPath, source, true);
					Program.log("File.Copy(_pdfPath, source, true); - Done" + Environment.NewLine);
					File.Delete(_pdfPath);
					Program.log("File.Delete(_pdfPath); - Done" + Environment.NewLine);
					Print(source, newPdfPath);
					printed = true;
					Program.log("Print(source, newPdfPath); - Done" + Environment.NewLine);
					File.Delete(source);
					Program.log("File.Delete(source); - Done" + Environment.NewLine);
				}
				catch (IOException ioe)
				{
					Program.log("Could not Copy or Delete the file." + Environment.NewLine + ioe.Message + Environment.NewLine + Environment.NewLine);
				}
				finally
				{
					// Removes the temporary copy even when Print threw, so a failed run leaves no
					// ".pdf.pdf" file; when Print did not finish, the copy first goes back over the
					// original path.
					if (File.Exists(source))
					{
						if (!printed) File.Copy(source, _pdfPath, true);
						File.Delete(source);
					}
				}
			}
			else
			{

				Program.log("_pdfPath: '" + _pdfPath + "' - exist:" + File.Exists(_pdfPath) + Environment.NewLine +
					"newPdfPath: '" + newPdfPath + "' - exist:" + File.Exists(newPdfPath) + Environment.NewLine + Environment.NewLine);
				// With a separate output path, the template is read directly and left untouched.
				Print(_pdfPath, newPdfPath);
				Program.log("Print(_pdfPath, newPdfPath); - Done" + Environment.NewLine);
			}

		}

		

		/// <summary>
		///     loads the .up(user position) xml file
		/// </summary>
		private void FillUpSource()
		{
			// The path is relative to the working directory. For a package short name "X" it
			// becomes "..\X\Xc.org" for a comprehensive organizer and "..\X\X.prf" for a pro
			// forma.
			string upPath = "..\\" + BelritecPackages.ToShortName(_belritecForms.Header.Package) + "\\" + BelritecPackages.ToShortName(_belritecForms.Header.Package);
			if (OrgProHeader.Program == PeriphealProgram.Organizer)
			{
				switch (OrgProHeader.ProgramType)
				{
					case ProgramType.Comprehensive:
						upPath += "c";
						break;
					case ProgramType.Summary:
						upPath += "s";
						break;
					case ProgramType.NewClient:
						upPath += "n";
						break;
					default:
						throw new ArgumentException("'" + Enum.GetName(typeof(ProgramType), OrgProHeader.ProgramType) + "' is not a valid program type: " + _pfPath);
				}

				upPath += ".org";
			}
			else if (OrgProHeader.Program == PeriphealProgram.Proforma)
			{
				upPath += ".prf";
			}
			else
			{
				throw new ArgumentException("'" + Enum.GetName(typeof(PeriphealProgram), OrgProHeader.Program) + "' is not a valid program: " + _pfPath);
			}
			Program.log("fileExists:" + File.Exists(upPath) + " : " + new FileInfo(".\\").FullName + upPath + Environment.NewLine);
			UPFile up = new UPFile(upPath);
			// ForEach throws the first collected .up parse exception, which aborts the run. By
			// contrast, Fieldify only logs .PF parse exceptions.
			up.UPExceptions.ForEach(x => { throw x; });
			_upEntries.AddRange(up.UPEntries);
			foreach (var upEntry in _upEntries)
			{
				var ext = Path.GetExtension(upEntry.FormName).ToUpper();
				// The key is the file name without extension, plus ".PG" and the extension from
				// its fourth character on, unless the extension is ".LD". Example: "SCHA.P01"
				// gives ext ".P01", Remove(0,3) leaves "1", and the key is "SCHA.PG1"; "SCHA.LD"
				// gives "SCHA".
				var formName = Path.GetFileNameWithoutExtension(upEntry.FormName).Trim() + (ext==".LD"?"":".PG" + ext.Remove(0, 3));
				// The HashSet holds an entry once per key, even if it were added twice.
				if (!_lazyUpDict.ContainsKey(formName))  _lazyUpDict[formName] = new HashSet<UPEntry>();
				_lazyUpDict[formName].Add(upEntry);

			}
		}

		/// <summary>
		/// Loads a Belritec .PF
		/// </summary>
		/// <param name="pfPath"></param>
		private void Fieldify(String pfPath)
		{
			_belritecForms = PrintFileReader.Read(pfPath);
			Program.log("path:"+pfPath+" read header type:" + _belritecForms.Header.GetType() + Environment.NewLine);
			Program.log("formcount: " + _belritecForms.Forms.Count + Environment.NewLine);
            // .PF parse exceptions are only logged; the run continues with whatever forms were
            // read.
            _belritecForms.Exceptions.ForEach(x => {Program.log(x.Message + Environment.NewLine + x.StackTrace + Environment.NewLine + x.InnerException + Environment.NewLine); });
        }

		/// <summary>
		/// For each checklist key, the index of the last form instance used; it starts at -1 so the
		/// first increment selects instance 0.
		/// </summary>
		private Dictionary<string, int> formkeyCount = new Dictionary<string, int>();
		/**
 * Moves the text into the spaces from the .up file.
 * 
 * @param templatePdf
 * @param outPdf
 * @throws Exception
 */
		private void Print(String templatePdf, String outPdf)
		{

			// Lets PdfReader open templates that carry owner-password restrictions.
			PdfReader.AllowOpenWithFullPermissions = true;
			var reader = new PdfReader(templatePdf);
			// The fields are added in a first pass in memory: iTextSharp.LGPLv2.Core flattens only the
			// fields a PDF already holds, not those added by the same stamper.
			var filled = new MemoryStream();
			var stamp = new PdfStamper(reader, filled);

			// One mark per top-level outline entry, in outline order; each names the form key and
			// the page to fill.
			var marks = BelritecMarkParser.GetMarks(reader);
			var msg = "marks from pdf count: " + marks.Count + Environment.NewLine;
			foreach (var mark in marks)
				msg += mark.DataTitle + Environment.NewLine;
			Program.log(msg + Environment.NewLine);

			foreach (var mark in marks)
			{
				// Marks with no data title are skipped.
				if (string.IsNullOrEmpty(mark.DataTitle)) continue;
				var currentFormKey = mark.DataTitle;
				var currentPage = mark.Page;
				Console.WriteLine(currentFormKey + " " + currentPage);
				// Exact keys "CKLIST" and "QUESTION" go to the checklist filler, keys ending in
				// "DETAIL" go to the detail filler, and all others use the .up layout.
				if (currentFormKey.Equals("CKLIST") || currentFormKey.Equals("QUESTION"))
				{
					fillCheckList(currentFormKey, currentPage, reader.GetPageSize(currentPage), stamp);
				}
				else if (currentFormKey.EndsWith("DETAIL"))
				{
					fillDetail(currentFormKey, currentPage, reader.GetPageSize(currentPage), stamp);
				}
				else
				{
					FillFields(currentFormKey, currentPage, reader.GetPageSize(currentPage), stamp);
				}
			}
			stamp.Close();
			reader.Close();
			// MemoryStream.ToArray still returns the bytes after the stamper has closed the
			// stream.
			var filledReader = new PdfReader(filled.ToArray());
			// The output is opened only now, so a failure while filling leaves no open, empty file.
			var outputSt = new FileStream(outPdf, FileMode.Create, FileAccess.Write);
			var flattener = new PdfStamper(filledReader, outputSt);
			// Flattening turns every field, with its text, into static page content.
			flattener.FormFlattening = true;
			flattener.Close();
			outputSt.Close();
			filledReader.Close();
		}

		private void fillDetail(string formkey, int page, Rectangle pageSize, PdfStamper stamp)
		{
			// Prefers the first DETAIL form whose GroupId matches the group of the form TryGetText
			// read last. The mark's formkey is replaced by that form's own name, which then
			// appears in the field names.
			Form belritecPrintFileForm = null;
			foreach (Form x in _belritecForms.Forms)
			{
				if (x.FormName.Contains("DETAIL") && belritecPrintFileForm == null && x.GroupId == lastGroupID)
				{
					belritecPrintFileForm = x;
					formkey = x.FormName;
				}
			}

			// With no form in that group, falls back to the first DETAIL form of any group.
			if (belritecPrintFileForm == null)
			{
				foreach (Form x in _belritecForms.Forms)
				{
					if (belritecPrintFileForm == null && x.FormName.Contains("DETAIL"))
					{
						belritecPrintFileForm = x;
						formkey = x.FormName;
					}
				}
			}
			// Rows are in hundredths of a grid row and step by 150. Organizer: rows 900, 1050, …
			// 6300, which is 37 rows. Otherwise rows run from 600 to 6150. typeCol is the grid
			// column of the 7-wide type box.
			double start, end, typeCol;
			if (OrgProHeader.Program == PeriphealProgram.Organizer)
			{
				start = 900;
				end = 6450;
				typeCol = 63.9;
			}
			else
			{
				start = 600;
				end = 6300;
				typeCol = 73.9;
			}
			for (double row = start; row < end; row += 150)
			{
				// Text in column 700 or 900 on the exact row fills rowContent. A column-700 field
				// also moves the text box to column 7 and suppresses the type box.
				double DColOffset = 900;
				var rowContent = "";
				foreach (var field in belritecPrintFileForm.Fields)
				{
					if (field.Row == row)
					{
						if (field.Column == 700)
						{
							DColOffset = 700;
							rowContent = field.Content;
						}

						if (field.Column == 900)
						{
							rowContent = field.Content;
						}

					}
				}

				// Only rows with no printed text get a 53-column text box. Example: row 1050
				// becomes Row 10.5 and Column 9.
				if (rowContent.Equals(""))
				{
					var up = new UPLine()
					{
						Row = row / 100,
						Column = DColOffset / 100,
						Length = 53,
						IsReadOnly = !rowContent.Equals("")
					};
					stamp.AddAnnotation(MakeAnnotation(up, formkey, rowContent, pageSize.Height, stamp.Writer), page);
				}

				if (DColOffset == 900)
				{
					var up1 = new UPLine()
					{
						Row = row / 100,
						Column = typeCol,
						Length = 7
					};
					stamp.AddAnnotation(MakeAnnotation(up1, formkey, "", pageSize.Height, stamp.Writer), page);
				}

				// A "Total" row skips one extra step, so the row after it gets no boxes.
				if (rowContent.Equals("Total"))
				{
					row += 150;
				}
			}

			// Removing the used form makes the next DETAIL mark pick a different one.
			_belritecForms.Forms.Remove(belritecPrintFileForm);
		}

		private void fillCheckList(string formkey, int page, Rectangle pageSize, PdfStamper stamp)
		{
			if (formkeyCount.ContainsKey(formkey) == false)
			{
				formkeyCount.Add(formkey, -1);
			}

			var forms = _belritecForms.Forms.Where(x => x.FormName.Equals(formkey)).ToList();
			// Each mark with the same key takes the next form instance of that name. Example: with
			// two CKLIST forms, the third CKLIST mark raises the counter to 2, 1 < 2, and it adds
			// nothing.
			if (forms.Count() - 1 < ++formkeyCount[formkey]) return;

			foreach (var field in forms[formkeyCount[formkey]].Fields)
			{
				// A " [  ]" prefix gets a check box 0.2 rows down and 0.55 columns right. A second
				// bracket pair adds another box 3 columns right.
				if (field.Content.StartsWith(" [  ]"))
				{
					var up1 = new UPLine
					{
						Row = (field.Row / 100) + .2,
						Column = (field.Column / 100) + .55,
						IsCheckBox = true,
						Length = 1
					};
					stamp.AddAnnotation(MakeAnnotation(up1, formkey, "", pageSize.Height, stamp.Writer), page);
					if (field.Content.StartsWith(" [  ]   [  ]"))
					{
						var up2 = new UPLine
						{
							Row = (field.Row / 100) + .2,
							Column = (field.Column / 100) + 3,
							IsCheckBox = true,
							Length = 1
						};
						stamp.AddAnnotation(MakeAnnotation(up2, formkey, "", pageSize.Height, stamp.Writer), page);
					}
				}

				// An underscore gets a 35-wide text box 12 columns right and 0.1 rows up.
				if (field.Content.Contains("_"))
				{
					var up3 = new UPLine
					{
						Row = (field.Row / 100) - .1,
						Column = (field.Column / 100) + 12,
						Length = 35
					};
					stamp.AddAnnotation(MakeAnnotation(up3, formkey, "", pageSize.Height, stamp.Writer), page);
				}
			}
		}

		/// <summary>
		///     primary fill method
		/// </summary>
		private void FillFields(string formkey, int page, Rectangle pageSize, PdfStamper stamp)
		{
			// Keys with no .up entries add nothing to the page.
			if (_lazyUpDict.ContainsKey(formkey))
			{
				Program.log("formkey:" + formkey + "\n");
				int i = 0;
				var allentries = new List<UPLine>();
				foreach (var upEntry in _lazyUpDict[formkey])
				{
					allentries.AddRange(upEntry.UPLines);
				}

				// Sorts by TabOrder, then Row, then Column. Row and Column differences are cast to
				// int, so values less than one apart compare as equal. Example: rows 10.2 and 10.5
				// give 0.
				allentries.Sort(
					(value1, value2) => value1.TabOrder != value2.TabOrder ? value1.TabOrder - value2.TabOrder : value1.Row != value2.Row ? (int)(value1.Row - value2.Row) : value1.Column != value2.Column ? (int)(value1.Column - value2.Column) : 0);

				Program.log("allentries:" + allentries.Count + "\n");
				foreach (var up in allentries)
				{
					Program.log("up:" + up.DataFormat + up.DataStart + up.DataLength + "\n");
					// Skips read-only lines and lines whose format, after leading spaces, starts
					// with 0–3, 5, 7–9, a lowercase letter or '|'. An empty format or one starting
					// with "ML" gets a field.
					if (!Regex.IsMatch(up.DataFormat, @"^\s*[0-357-9a-z\|].*") && !up.IsReadOnly)
					{
                        string contents = GetTextContents(formkey, page, up);
						Program.log("textcontext:" + contents + "\n");
                        PdfFormField field = null;
						try
						{
							field = MakeAnnotation(up, formkey, contents, pageSize.Height, stamp.Writer);
						}
						catch (Exception)
						{
						}

						stamp.AddAnnotation(field, page);
						i++;
					}
				}

				// i counts the fields added for this mark only.
				Console.WriteLine("Added " + i + " fields to " + formkey + " pg. " + page);
			}
		}

        /// <summary>
        /// Searches the 'belritec printed forms' for the field with the id 'up.guid'
        /// </summary>
        /// <returns>field content</returns> 
        /// <param name="formkey">formkey -- used to find all instances of a belritec form</param>
        /// <param name="page">page number -- used to determine the index of the form pages</param>
        /// <param name="up">the 'UPLine' has the id of the belritec print field that we are looking for</param>
        private string GetTextContents(string formkey, int page, UPLine up)
        {
	        IEnumerable<Form> formsWithKey =_belritecForms.Forms.Where(x => x.FormName.Equals(formkey)).ToList();

			// A form that occurs once is used whatever the page.
			if (formsWithKey.Count() == 1)
			{
				return TryGetText(formsWithKey.ToArray()[0], up);
			}

			// _formIndex stores a 1-based instance number per formkey+page. An unseen page
			// searches back for the nearest earlier page of this key and stores one more than its
			// number. If none is found, TryGetValue leaves 0, so 1 is stored. Example: key K on
			// pages 3 and 5 gives page 3 → 1 and page 5 → 2, so page 5 uses instance index 1.
			int formIndex = 1;
			if (!_formIndex.TryGetValue(formkey + page, out formIndex))
			{
				for (int i = page - 1; i > 0 && !_formIndex.TryGetValue(formkey + i, out formIndex); i--) ;
				_formIndex[formkey + page] = ++formIndex;
			}
			--formIndex;
			// A page beyond the last instance gets empty text.
			if ((formsWithKey.Count()-1) >= formIndex)
			{
				return TryGetText(formsWithKey.ToArray()[formIndex], up);
			}
			Program.log("key not found _belritecForms.Forms["+ formkey + ":" + page + "]" + Environment.NewLine);
            return "";
        }

		/// <summary>
		/// Gets the printed text of the field whose id matches the .up line; multi-line fields collect the following rows.
		/// </summary>
		/// <param name="belritecPrintFileForm">Form to get the text from</param>
		/// <param name="up">the id</param>
		/// <returns>string of printed value</returns>
		private string TryGetText(Form belritecPrintFileForm, UPLine up)
        {
            // Recorded even when no field matches; fillDetail uses it to choose the DETAIL form of
            // the same group.
            lastGroupID = belritecPrintFileForm.GroupId;
            var retVal = "";
            // Matches the first field whose EfId equals the line's Guid; a field with a null EfId
            // never matches.
            var cfield = belritecPrintFileForm.Fields.Where(x => x.EfId?.Equals(up.Guid) ?? false)
                    .FirstOrDefault();
            if (cfield != null)
            {
                retVal = cfield.Content;
                if (up.DataFormat != null && up.DataFormat.Trim().StartsWith("ML"))
                {
                    var more = true;
                    double col = cfield.Column;
                    double row = cfield.Row;
                    while (more)
                    {
                        // Continuation lines of a multi-line field are expected exactly 0.79 rows
                        // (79 hundredths, the unit of Field.Row) below in the same column; any other
                        // spacing ends the collection.
                        row += 79;
                        var fields = belritecPrintFileForm.Fields.Where(x => x.Column == col && x.Row == row);
                        fields.ToList().ForEach(x => { retVal += System.Environment.NewLine + x.Content; });
                        // Collection stops at the first row step with no field. Several fields at
                        // the same position are all appended.
                        more = fields.Count() == 0 ? false : true;
                    }
                }
            }
            return retVal;
        }

		public bool IsBetween(double x, double lowerBound, double upperBound, int fontType = 21)
		{
			// Below font type 100 the range is [lower, upper); from 100 up it is (lower, upper].
			// Example: x equal to upperBound is false by default and true for fontType 100.
			return fontType < 100 ? upperBound > x && lowerBound <= x : upperBound >= x && lowerBound < x;
		}

		private Dictionary<string, int> _formIndex = new Dictionary<string, int>();
		/// <summary>
		/// Group id of the form TryGetText last read; 0 until then.
		/// </summary>
		private short lastGroupID;


		/// <summary>
		///     Makes the PdfAcroForm field (check box or text field) for a .up line
		/// </summary>
		/// <param name="up"></param>
		/// <param name="formkey"></param>
		/// <param name="contents"></param>
		/// <param name="pageHeight"></param>
		/// <param name="writer"></param>
		/// <returns></returns>
		private PdfFormField MakeAnnotation(UPLine up, string formkey, string contents, float pageHeight, PdfWriter writer)
		{
			// Grid positions become PDF points at 72 DPI: a column is 7.2 points and a row 12. The
			// y value is measured up from the page bottom. Example: Column 10 and Row 10.5 on a
			// 792-point page give x = 68 and y = 666.
			var x = ConversionConstants.ColumnToPixel(up.Column, ConversionConstants.PdfDPI) - 4;
			var y = pageHeight -
			        ConversionConstants.RowToPixel(up.Row, ConversionConstants.PdfDPI);
			var multiLineCount = 0;
			if (up.DataFormat != null && up.DataFormat.Trim().StartsWith("ML"))
			{
				 // "ML3" extends the box 3 PDF row heights (72/7 points each) below the first
				 // line. An unparseable suffix leaves 0, so the box stays one row high.
				 int.TryParse(up.DataFormat.Trim().Substring(2), out multiLineCount);
			} 
			Rectangle rect = new Rectangle((float)x, (float)(y - ConversionConstants.PdfRowF * multiLineCount), (float)(x + ConversionConstants.PdfColumnF * up.Length), (float)(y + ConversionConstants.PdfRowF));
			string fieldName = $"{_fieldCount++}:{formkey}-{up.Row}-{up.Column}:{up.Guid}";
			if (up.IsCheckBox)
			{
				// Check boxes start one point further left. They are checked only when contents is
				// exactly "X", and their export value is "Yes".
				rect.Left -= 1;
				RadioCheckField radioCheckField = new RadioCheckField(writer, rect, fieldName, "Yes")
				{
					Checked = "X".Equals(contents)
				};

				if (up.IsReadOnly)
				{
					radioCheckField.Options = PdfFormField.FF_READ_ONLY;
				}

				radioCheckField.BackgroundColor = BaseColor.White;
				radioCheckField.BorderWidth = 1;
				radioCheckField.BorderColor = BaseColor.Black;
				return radioCheckField.CheckField;
			}

			var textField = new TextField(writer, rect, fieldName)
			{
				FontSize = 8,
				BorderWidth = 0,
				BackgroundColor = BaseColor.White,
				Font = FontFactory.GetFont("Helvetica").BaseFont,
				Text = contents
			};
			if (up.IsReadOnly)
			{
				textField.Options = PdfFormField.FF_READ_ONLY;
			}

			if (up.DataFormat != null && up.DataFormat.Trim().StartsWith("ML"))
			{
				// This assignment replaces any read-only flag set above, so a multi-line field
				// carries only FF_MULTILINE.
				textField.Options = PdfFormField.FF_MULTILINE;
			}


			return textField.GetTextField();
		}
	}
}

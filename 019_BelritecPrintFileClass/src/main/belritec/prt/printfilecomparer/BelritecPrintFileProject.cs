/*
 * Parses a print file into named forms, each holding a dictionary of positioned text fields, and
 * can write those forms back. The constructor loads the bytes, decrypting them through TwoFish
 * when the path's last character is a digit of 6 or more. It keeps the 1300-byte header and then
 * follows a chain of records, each starting with a 1-based offset to the next; a zero offset ends
 * the chain. Records with a name from a fixed list, or with no name, are skipped, message forms
 * also fill MessagePages, and repeated form names get numbered keys in Forms. save walks Forms and
 * rebuilds the offsets, while BelritecPrintFileLegacy reads an older, unencrypted layout into the
 * same form and field types.
 */
using System;
using System.Text;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using twofishnetwrapper;

namespace main.belritec.prt.printfilecomparer
{

	public class BelritecPrintFile
	{
		/// <summary>
		/// Records start right after this many bytes, and the kept header copy is always exactly
		/// this size, so save writes a full header even for a short file.
		/// </summary>
		const int printFileHeaderSize = 1300;
		/// <summary>
		/// Header layout: 22 name bytes at offset 0, then 10 skipped bytes, then 3 type bytes at
		/// offset 32, then 65 e-mail bytes at offset 35, ending at offset 100.
		/// </summary>
		const int headerNameLength = 22;
		const int headerTypeLength = 3;
		const int headerEmailLength = 65;

		// these are pulled from the header and saved here for later use
		public String orgHeaderType { get; private set; }
		public String orgHeaderEmail { get; private set; }
		// The header as the constructor read it (holding the fields above); save writes it back.
		private byte[] headerBytes;


		/// <summary>
		/// Keyed by form name, or by name plus a four-digit instance suffix such as NAME(0002) when
		/// the name occurs more than once.
		/// </summary>
		public Dictionary<string, BelritecPrintFileForm> Forms { get; private set; }
		/// <summary>
		/// Entries such as FED-12, ETD-3 or AB-4, one per message line met while parsing fields.
		/// </summary>
		public List<String> MessagePages { get; private set; }
		public String FileName { get; private set; }
		public String NameOnReturn { get; private set; }
		public String TaxYear { get; private set; }

		/// <summary>
		/// Characters below 32 become replaceWith and all others pass through, so "A\tB" with a
		/// space as replaceWith becomes "A B".
		/// </summary>
		private string ReplaceNonPrintableCharacters(IEnumerable<char> s, char replaceWith)
		{
			var sb = new StringBuilder();
			foreach (char i in s)
			{
				// Could replace 32 with ' ' so you see the difference
				// between a space and an unprintable.
				byte b = (byte)i;
				//replace characters less than space with the replaceWith character
				sb.Append(b < 32 ? replaceWith : i);
			}
			return sb.ToString();
		}

		//print files with an extension ending in 6 or higher are encrypted
		private static bool IsEncrypted(string printFileLocation)
		{
			// Only the last character of the path counts: ".PI5" gives 5 and is read as plain
			// bytes, while ".PI6" gives 6 and is decrypted; a last character that is not a digit
			// makes Convert.ToInt32 throw FormatException.
			return Convert.ToInt32(printFileLocation.Substring(printFileLocation.Length - 1, 1)) >= 6;
		}

		public BelritecPrintFile(string printFileLocation, String taxYear)
		{
			byte[] fileByteArray;

			if (IsEncrypted(printFileLocation))
			{
				// Library setup and teardown bracket a single call that decrypts the whole file
				// into memory before parsing starts.
				TwoFish.InitializeTwoFishLibrary();
				fileByteArray = new TwoFish().DecryptToBuffer(printFileLocation);
				TwoFish.DestroyTwoFishLibrary();
			}
			else
			{
				fileByteArray = File.ReadAllBytes(printFileLocation);
			}

			// The loop bounds below use this on-disk length, not the length of fileByteArray.
			FileInfo fi= new FileInfo(printFileLocation);

			var dForms = new List<BelritecPrintFileForm>();

			FileName = fi.FullName;

			TaxYear = taxYear;

			MessagePages = new List<string>();
			using (BinaryReader binaryReader = new BinaryReader(new MemoryStream(fileByteArray)))
			{
				var ascii = new ASCIIEncoding();

				// The header copy is prefilled with spaces so a file shorter than 1300 bytes still
				// yields a full-size header; positions past the end of the file stay spaces.
				headerBytes = Enumerable.Repeat((byte)' ', printFileHeaderSize).ToArray();
				Array.Copy(fileByteArray, headerBytes, Math.Min(fileByteArray.Length, printFileHeaderSize));

				NameOnReturn = ascii.GetString(binaryReader.ReadBytes(headerNameLength)).Trim();

				// These ten bytes between the name and the type are kept only inside headerBytes.
				binaryReader.ReadBytes(10);

				orgHeaderType = ascii.GetString(binaryReader.ReadBytes(headerTypeLength)).Trim();
				orgHeaderEmail = ascii.GetString(binaryReader.ReadBytes(headerEmailLength)).Trim();

				// currentLocation tracks the stream position by hand: every read below adds its
				// byte count so the position can be compared with record offsets.
				Int64 currentLocation = 0;
				binaryReader.BaseStream.Seek(printFileHeaderSize, SeekOrigin.Begin);
				currentLocation = printFileHeaderSize;

				while (currentLocation < fi.Length)
				{
					// Offsets are 1-based, so the next record begins at nextLocation - 1, matching
					// the end + 1 that save writes; an offset at or past the file length ends
					// parsing.
					int nextLocation = binaryReader.ReadInt32();
					currentLocation += 4;

					if (nextLocation == 0)
					{
						break;
					}
					if (nextLocation >= fi.Length)
					{
						currentLocation = fi.Length;
						continue;
					}
					else
					{
						// Six Int16 values follow the offset, 12 bytes in all, and then the name;
						// number, flags, category, groupID and extra are kept on the form so save
						// can write them back.
						Int16 number = binaryReader.ReadInt16();
						currentLocation += 2;
						Int16 size = binaryReader.ReadInt16();
						currentLocation += 2;
						int flags = binaryReader.ReadInt16();
						currentLocation += 2;
						int category = binaryReader.ReadInt16();
						currentLocation += 2;
						int groupID = binaryReader.ReadInt16();
						currentLocation += 2;
						int extra = binaryReader.ReadInt16();
						currentLocation += 2;

						string formName = ascii.GetString(binaryReader.ReadBytes(size)).Trim();
						currentLocation += size;

						//if the current data block's formName is on the list, it causes us to skip it

						switch (formName.ToUpper())
						{
							// Records named here, and unnamed ones, are skipped by seeking to the
							// next record; if the next offset points behind the current position,
							// the chain cannot go on and parsing ends.
							case "PRIVACY":
							case "LETTER":
							case "LETTER2":
							case "GRANTOR":
							case "K1_LTR":
							case "GRS_LTR":
							case "ENGAGE":
							case "":
								{
									if (nextLocation - 1 >= currentLocation)
									{
										currentLocation = nextLocation - 1;
										binaryReader.BaseStream.Seek(currentLocation, SeekOrigin.Begin);

										continue;
									}
									else
									{
										currentLocation = fi.Length;
										continue;
									}

								}
							default:
								{
									break;
								}

						}

						var dfpFields = new Dictionary<string, BelritecPrintFileField>();
						// Fields run up to the byte before the next record, each a 16-byte fixed
						// header followed by the id and then the data.
						while (currentLocation < nextLocation-1)
						{
							double row = 0;
							double col = 0;
							Int16[] box = new Int16[2];

							box[0] = binaryReader.ReadInt16();
							currentLocation += 2;
							// Row and column are stored in hundredths, so 1250 gives 12.5.
							row = box[0] / 100d;

							box[1] = binaryReader.ReadInt16();
							currentLocation += 2;
							col = box[1] / 100d;

							short len = binaryReader.ReadInt16();
							currentLocation += 2;
							short len2 = binaryReader.ReadInt16();
							currentLocation += 2;
							short fontoffset = binaryReader.ReadInt16();
							currentLocation += 2;

							byte efType = binaryReader.ReadByte();
							currentLocation++;
							byte color = binaryReader.ReadByte();
							currentLocation++;
							byte fonttype = binaryReader.ReadByte();
							currentLocation++;
							byte print = binaryReader.ReadByte();
							currentLocation++;
							short alignment = binaryReader.ReadInt16();
							currentLocation += 2;

							// len2 is the id length and len the data length; the id is read first
							// even though its length is stored second.
							String fieldId = ascii.GetString(binaryReader.ReadBytes(len2));
							currentLocation += len2;

							// A negative data length abandons the rest of the record by jumping to
							// the next record, which also ends this inner loop, or to the end of
							// the file.
							if (len < 0)
							{
								if (nextLocation > 0)
								{
									currentLocation = nextLocation - 1;
									binaryReader.BaseStream.Seek(currentLocation, SeekOrigin.Begin);

								}
								else
								{
									currentLocation = fi.Length;
								}
								continue;
							}

							string fieldData = ascii.GetString(binaryReader.ReadBytes(len));
							currentLocation += len;

							// Replace all the carriage returns and line feeds
							fieldData = fieldData.Replace("\r", "").Replace("\n", "");

							// Unnamed fields get a position key. Fields with efType 0x4E, and data
							// made only of digits, commas, parentheses and hyphens, use the right
							// edge: row 12.5, col 30, len 8 gives "12.5_38". Any other data uses
							// the left edge, "12.5_30". Empty data has no disallowed character, so
							// it takes the right-edge key.
							if (fieldId == "")
							{
								if (efType == 0x4E)
								{
									fieldId = row.ToString() + "_" + (col + len).ToString();
								}
								else
								{
									var regexItem = new System.Text.RegularExpressions.Regex("[^0-9,()-]+" );
									
									if ( regexItem.IsMatch (fieldData) )
									{
										fieldId = row.ToString() + "_" + col.ToString();
									}
									else
									{
										fieldId = row.ToString() + "_" + (col + len).ToString();
									}
								}
							}

							// A repeated id replaces the earlier field, so the last occurrence
							// within the record wins.
							if (dfpFields.ContainsKey(fieldId))
							{
								dfpFields.Remove(fieldId);
							}

							// On message forms, a line at row 10 or greater and column 7 or less
							// whose text has a space after at least one character gives its first
							// word as a page number, so "12 Some text" adds FED-12.
							if (formName == "MESSAGES" && row >= 10 && col <= 7 && fieldData.IndexOf(" ") > 0)
							{
								string pageNumber = fieldData.Substring(0, fieldData.IndexOf(" "));
								string msg = String.Format("{0}-{1}", "FED", pageNumber);
								MessagePages.Add(msg);

							}
							if (formName == "ETD_MSG" && row >= 10 && col <= 7 && fieldData.IndexOf(" ") > 0)
							{
								string pageNumber = fieldData.Substring(0, fieldData.IndexOf(" "));
								string msg = String.Format("{0}-{1}", "ETD", pageNumber);
								MessagePages.Add(msg);

							}
							//Hack for The one and only 1041 Message.
							if (formName.Length == 6 && formName.Substring(2, 4) == "-MSG" && row >= 11 && col <= 7 && fieldData.IndexOf(" ") > 0)
							{
								string pageNumber = fieldData.Substring(0, fieldData.IndexOf(" "));
								string msg = String.Format("{0}-{1}", formName.Substring(0, 2), pageNumber);
								MessagePages.Add(msg);

							}
							// Stored data has its control characters turned into spaces, and the
							// field constructor reshapes 0x4E values further.
							dfpFields.Add(fieldId, new BelritecPrintFileField(fieldId, ReplaceNonPrintableCharacters(fieldData, ' '), row, col, fonttype, efType));
						}

						// Only add the dForm if it is not blank
						if (formName != "" )
						{
							// Every form starts as instance 1, and the grouping below renumbers
							// repeated names.
							dForms.Add(new BelritecPrintFileForm(formName, dfpFields, number, 1) { flags = flags, category = category, groupID = groupID, extra = extra});
						}
						currentLocation = nextLocation == 0 ? fi.Length : currentLocation;
					}
				}
				binaryReader.Close();
			}
			//Put all forms into a dictionary and make them unique by suffixing them with an order number
			//only for forms with the same FormName
			Forms = new Dictionary<string, BelritecPrintFileForm>();
			// Forms that share a name get keys NAME(0001), NAME(0002) and so on in file order,
			// with matching instanceNumber values, so three ABC forms yield ABC(0001) to
			// ABC(0003); a name seen once keeps the bare name.
			foreach (IGrouping<string, BelritecPrintFileForm> form in dForms.GroupBy(form => form.FormName))
			{
				IGrouping<string, BelritecPrintFileForm> formRef = form;
				IEnumerable<BelritecPrintFileForm> formCopies = dForms.Where(f => f.FormName == formRef.Key);
				if (form.Count() > 1)
				{
					int count = 1;
					foreach (BelritecPrintFileForm dForm in formCopies)
					{
						dForm.instanceNumber = count;
						Forms.Add(String.Format("{0}({1:D4})", form.Key, count++), dForm);
					}
				}
				else
				{
					Forms.Add(form.Key, formCopies.SingleOrDefault());
				}
			}

		}

		/// <summary>
		/// Rebuilds the file from Forms as the header, one record per form in dictionary
		/// enumeration order, and a closing zero, encrypting when the target path ends in 6 or
		/// more. Records the constructor skipped are not written.
		/// </summary>
		public void save(string printFileLocation)
		{
			var ascii = new ASCIIEncoding();
			var ms = new MemoryStream();
			using (BinaryWriter binaryWriter = new BinaryWriter(ms, ascii))
			{
				// The header as read: the 1300 bytes other readers take resident state, refunds and
				// state entries from. The name, the type and the e-mail are read from it and can't be
				// changed, so it holds them as they are.
				binaryWriter.Write(headerBytes);

				foreach (BelritecPrintFileForm form in Forms.Values)
				{
					// Each record starts with the offset of the next one, counted from 1, filled in
					// once the record is written.
					long start = ms.Position;
					byte[] formName = ascii.GetBytes(form.FormName);
					binaryWriter.Write(0);
					// Header values go out as Int16 in the order the constructor reads them.
					binaryWriter.Write((Int16)form.eNumber);
					binaryWriter.Write((Int16)formName.Length);
					binaryWriter.Write((Int16)form.flags);
					binaryWriter.Write((Int16)form.category);
					binaryWriter.Write((Int16)form.groupID);
					binaryWriter.Write((Int16)form.extra);
					binaryWriter.Write(formName);

					foreach (BelritecPrintFileField field in form.Fields.Values)
					{
						byte[] fieldId = ascii.GetBytes(field.FieldId);
						byte[] fieldData = ascii.GetBytes(field.FieldData);
						// Row and column go back to rounded hundredths, so 12.5 becomes 1250; font
						// offset, color, print and alignment are written as zero.
						binaryWriter.Write((Int16)Math.Round(field.Row * 100));
						binaryWriter.Write((Int16)Math.Round(field.Column * 100));
						binaryWriter.Write((Int16)fieldData.Length);
						binaryWriter.Write((Int16)fieldId.Length);
						binaryWriter.Write((Int16)0);
						binaryWriter.Write(new byte[] { (byte)field.EFType, 0, (byte)field.FontType, 0 });
						binaryWriter.Write((Int16)0);
						binaryWriter.Write(fieldId);
						binaryWriter.Write(fieldData);
					}

					long end = ms.Position;
					ms.Position = start;
					// The stored offset is the next record's position plus one: a record ending at
					// 1400 stores 1401, which the reader turns back into 1400.
					binaryWriter.Write((int)end + 1);
					ms.Position = end;
				}
				// A zero offset ends the file.
				binaryWriter.Write(0);
			}
			byte[] fileByteArray = ms.ToArray();

			if (IsEncrypted(printFileLocation))
			{
				TwoFish.InitializeTwoFishLibrary();
				// Encryption uses the same path-digit rule as reading, so a path ending in 6 or
				// more gets an encrypted file.
				fileByteArray = new TwoFish().EncryptBufferToBuffer(fileByteArray);
				TwoFish.DestroyTwoFishLibrary();
			}
			File.WriteAllBytes(printFileLocation, fileByteArray);
		}
	}


	public class BelritecPrintFileField
	{
		public String FieldId { get; private set; }
		public String FieldData { get; private set; }
		public double Row { get; private set; }
		public double Column { get; private set; }
		public int FontType { get; private set; }
		public int EFType { get; private set; }
		/// <summary>
		/// Neither parser sets Color; it is left for callers.
		/// </summary>
		public Color Color { get; set; }

		public BelritecPrintFileField(string fieldId, string fieldData, double row, double column, int fontType, int efType)
		{
			FieldId = fieldId;
			FieldData = fieldData;
			Row = row;
			Column = column;
			FontType = fontType;
			EFType = efType;
			// For efType 0x4E, commas are dropped and a value in parentheses becomes negative, so
			// "(1,234)" becomes "-1234" and "1,234" becomes "1234".
			if (efType == 0x4E)
			{
				FieldData = FieldData.Replace(",", "");
				if (FieldData.IndexOf("(") >= 0)
				{
					FieldData = FieldData.Replace("(", "-");
					FieldData = FieldData.Replace(")", "");
				}
			}
		}
	}

	public class BelritecPrintFileForm
	{

		public String FormName { get; set; }
		/// <summary>
		/// Holds the record number in the current layout, or the category in the legacy layout.
		/// </summary>
		public int eNumber { get; set; }
		/// <summary>
		/// Stays 1 unless the form name repeats in the file.
		/// </summary>
		public int instanceNumber { get; set; }
		public int flags { get; set; }
		public int category { get; set; }
		public int groupID { get; set; }
		public int extra { get; set; }
		public Dictionary<string, BelritecPrintFileField> Fields { get; set; }

		public BelritecPrintFileForm()
		{ }

		public BelritecPrintFileForm(string formName, Dictionary<string, BelritecPrintFileField> fields, int enumber, int instnumber)
		{
			FormName = formName;
			Fields = fields;
			eNumber = enumber;
			instanceNumber = instnumber;
		}
	}

	/// <summary>
	/// Reads the older layout straight from disk without decryption: records carry only category
	/// and name size before the name, fields use 8-byte headers with whole-number row and column,
	/// and the header yields only the name.
	/// </summary>
	public class BelritecPrintFileLegacy
	{
		const int printFileHeaderSize = 1300;

		public Dictionary<string, BelritecPrintFileForm> Forms { get; private set; }
		public List<String> MessagePages { get; private set; }
		public String FileName { get; private set; }
		public String NameOnReturn { get; private set; }
		public String TaxYear { get; private set; }


		private string ReplaceNonPrintableCharacters(IEnumerable<char> s, char replaceWith)
		{
			var sb = new StringBuilder();
			foreach (char i in s)
			{
				// Could replace 32 with ' ' so you see the difference
				// between a space and an unprintable.
				byte b = (byte)i;
				//replace characters less than space with the replaceWith character
				sb.Append(b < 32 ? replaceWith : i);
			}
			return sb.ToString();
		}

		public BelritecPrintFileLegacy(string printFileLocation, String taxYear)
		{
			FileInfo fi = new FileInfo(printFileLocation);

			var dForms = new List<BelritecPrintFileForm>();

			FileName = fi.FullName;

			TaxYear = taxYear;

			MessagePages = new List<string>();
			using (BinaryReader binaryReader = new BinaryReader(File.OpenRead(printFileLocation)))
			{
				var ascii = new ASCIIEncoding();

				NameOnReturn = ascii.GetString(binaryReader.ReadBytes(22)).Trim();

				Int64 currentLocation = 0;
				binaryReader.BaseStream.Seek(printFileHeaderSize, SeekOrigin.Begin);
				currentLocation = printFileHeaderSize;

				while (currentLocation < fi.Length)
				{
					int nextLocation = binaryReader.ReadInt32();
					currentLocation += 4;

					// A zero offset does not end the loop here; it falls through to the record
					// parsing below.
					if (nextLocation >= fi.Length)
					{
						currentLocation = fi.Length;
						continue;
					}
					else
					{
						Int16 category = binaryReader.ReadInt16();
						currentLocation += 2;
						Int16 size = binaryReader.ReadInt16();
						currentLocation += 2;

						string formName = ascii.GetString(binaryReader.ReadBytes(size)).Trim();
						currentLocation += size;

						//if the current data block's formName is on the list, it causes us to skip it

						switch (formName.ToUpper())
						{
							case "PRIVACY":
							case "LETTER":
							case "LETTER2":
							case "GRANTOR":
							case "K1_LTR":
							case "GRS_LTR":
							case "ENGAGE":
							case "":
								{
									if (nextLocation - 1 >= currentLocation)
									{
										currentLocation = nextLocation - 1;
										binaryReader.BaseStream.Seek(currentLocation, SeekOrigin.Begin);

										continue;
									}
									else
									{
										currentLocation = fi.Length;
										continue;
									}

								}
							default:
								{
									break;
								}

						}

						var dfpFields = new Dictionary<string, BelritecPrintFileField>();
						while (currentLocation < nextLocation - 1)
						{
							// Field header bytes are row, one skipped byte, column, data length,
							// font type, efType, another skipped byte and id length; here len2 is
							// the data length and len22 the id length.
							int row = binaryReader.ReadByte();
							currentLocation++;
							binaryReader.ReadByte();
							currentLocation++;

							int col = binaryReader.ReadByte();
							currentLocation++;
							byte len2 = binaryReader.ReadByte();
							currentLocation++;

							byte fonttype = binaryReader.ReadByte();
							currentLocation++;
							byte efType = binaryReader.ReadByte();
							currentLocation++;

							currentLocation++;
							binaryReader.ReadByte();

							byte len22 = binaryReader.ReadByte();
							currentLocation++;

							String fieldId = ascii.GetString(binaryReader.ReadBytes(len22));
							currentLocation += len22;

							// Unnamed fields are keyed by row, column and data length, for example
							// "12_30_8".
							if (fieldId == "")
							{
								fieldId = row.ToString() + "_" + col.ToString() + "_" + len2.ToString();
							}

							string fieldData = ascii.GetString(binaryReader.ReadBytes(len2));
							currentLocation += len2;

							// Replace all the carriage returns and line feeds
							fieldData = fieldData.Replace("\r", "").Replace("\n", "");

							if (dfpFields.ContainsKey(fieldId))
							{
								dfpFields.Remove(fieldId);
							}

							if (formName == "MESSAGES" && row >= 10 && col <= 7 && fieldData.IndexOf(" ") > 0)
							{
								string pageNumber = fieldData.Substring(0, fieldData.IndexOf(" "));
								string msg = String.Format("{0}-{1}", "FED", pageNumber);
								MessagePages.Add(msg);

							}
							if (formName == "ETD_MSG" && row >= 10 && col <= 7 && fieldData.IndexOf(" ") > 0)
							{
								string pageNumber = fieldData.Substring(0, fieldData.IndexOf(" "));
								string msg = String.Format("{0}-{1}", "ETD", pageNumber);
								MessagePages.Add(msg);

							}
							//Hack for The one and only 1041 Message.
							if (formName.Length == 6 && formName.Substring(2, 4) == "-MSG" && row >= 11 && col <= 7 && fieldData.IndexOf(" ") > 0)
							{
								string pageNumber = fieldData.Substring(0, fieldData.IndexOf(" "));
								string msg = String.Format("{0}-{1}", formName.Substring(0, 2), pageNumber);
								MessagePages.Add(msg);

							}
							dfpFields.Add(fieldId, new BelritecPrintFileField(fieldId, ReplaceNonPrintableCharacters(fieldData, ' '), row, col, fonttype, efType));
						}

						// Only add the dForm if it is not blank
						if (formName != "")
						{
							// The category fills the form's eNumber slot.
							dForms.Add(new BelritecPrintFileForm(formName, dfpFields, category, 1));
						}
						// For a zero offset, the field loop ran zero times because currentLocation
						// exceeds -1, so the form is kept with no fields, and this line then ends
						// parsing.
						currentLocation = nextLocation == 0 ? fi.Length : currentLocation;
					}
				}
				binaryReader.Close();
			}
			//Put all forms into a dictionary and make them unique by suffixing them with an order number
			//only for forms with the same FormName
			Forms = new Dictionary<string, BelritecPrintFileForm>();
			foreach (IGrouping<string, BelritecPrintFileForm> form in dForms.GroupBy(form => form.FormName))
			{
				IGrouping<string, BelritecPrintFileForm> formRef = form;
				IEnumerable<BelritecPrintFileForm> formCopies = dForms.Where(f => f.FormName == formRef.Key);
				if (form.Count() > 1)
				{
					int count = 1;
					foreach (BelritecPrintFileForm dForm in formCopies)
					{
						dForm.instanceNumber = count;
						Forms.Add(String.Format("{0}({1:D4})", form.Key, count++), dForm);
					}
				}
				else
				{
					Forms.Add(form.Key, formCopies.SingleOrDefault());
				}
			}
		}



	}
}

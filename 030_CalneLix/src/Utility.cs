/*
 * Static helpers for a WinForms client. They cover lookup tables that map drop-down captions to
 * stored integer codes, reflection-based conversion of object lists into DataTables, and creation
 * of client folders driven by a folder-template file. They also cover DataGridView copying, Excel
 * output through Office interop, and small string builders for client names, search text and
 * storage keys. The only shared state is the public static dictionaries, which are writable, so a
 * change made to one at run time is seen by every caller. AddClient runs the longest ordered
 * sequence: letter folder, then client folder, then the template subfolders.
 */
using ApiServices;
using ApiServices.Models;
using Microsoft.Office.Interop.Excel;
using Microsoft.VisualBasic;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Net.NetworkInformation;
using System.Net.Security;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using DataTable = System.Data.DataTable;
using Excel = Microsoft.Office.Interop.Excel;


namespace CalneLix
{
    public static class Utility
    {
        /// <summary>
        /// Maps each bill status caption to its stored number, which runs from 0 for "Not Sent" to
        /// 3 for "Cancelled".
        /// </summary>
        public static Dictionary<string, int> BillStatusDict = new Dictionary<string, int>()
        {
            {"Not Sent", 0},
            {"Sent", 1 },
            {"Paid", 2 },
            {"Cancelled", 3 }
        };


        /// <summary>
        /// The values here are 1 and 2, while the LogoPosition enum below numbers the same two
        /// positions 0 and 1.
        /// </summary>
        public static Dictionary<string, int> LogoPositionCMB = new Dictionary<string, int>()
        {
            {"Right of name", 1},
            {"Left of name", 2 },

        };

        /// <summary>
        /// RIGHT is fixed at 0, so LEFT takes the next value, 1.
        /// </summary>
        public enum LogoPosition
        {
            RIGHT = 0,
            LEFT,
        };

        /// <summary>
        /// Maps every access level caption to its number; EmployeeAccessLevelDict below reuses the
        /// same numbers for a subset of these captions.
        /// </summary>
        public static Dictionary<string, int> EmployeeAccessLevelFullDict = new Dictionary<string, int>()
        {
            {"Primary Admin", 1},
            {"Preparer", 2 },
            {"Client", 3 },
            {"Admin", 4 }

        };

        /// <summary>
        /// Lists only the Preparer and Admin captions, keeping the numbers 2 and 4 used in the full
        /// dictionary.
        /// </summary>
        public static Dictionary<string, int> EmployeeAccessLevelDict = new Dictionary<string, int>()
        {
            {"Preparer", 2 },
            {"Admin", 4 }

        };

        public static Dictionary<string, int> ClientViewDict = new Dictionary<string, int>()
        {
            {"All Clients", 0},
            {"Last 10 Clients w/Activity", 1 },
            {"Last 20 Clients w/Activity", 2 },
        };

        /// <summary>
        /// The values are hour counts, so "5 Days" is 5 × 24 = 120 and "2 Weeks" is 14 × 24 = 336.
        /// </summary>
        public static Dictionary<string, int> LinkExpirationDict = new Dictionary<string, int>()
        {
            {"48 Hours", 48 },
            {"72 Hours", 72 },
            {"5 Days", 120 },
            {"7 Days", 168 },            
            {"2 Weeks", 336 },
        };

        public static Dictionary<string, int> DisplayNameAndLogo = new Dictionary<string, int>()
        {
            {"Show firm name only", 1},
            {"Show logo only", 2 },
            {"Show both name and logo", 3 },
        };

        /// <summary>
        /// These values are codes, not day counts, and they do not follow the listed order: "7
        /// days" maps to 5, while "30 days" maps to 1.
        /// </summary>
        public static Dictionary<string, int> FileExpirationDict = new Dictionary<string, int>()
        {
            {"Never", 0},
            {"7 days", 5},
            {"30 days", 1 },
            {"60 days", 2 },
            {"90 days", 3 },
            {"6 months", 4 }
        };

        /// <summary>
        /// The <see cref="IDictionary{TKey, TValue}" /> for the low storage warning drop down
        /// </summary>
        public static IDictionary<string, int> LowStorageWarningDict = new Dictionary<string, int>() {
            { "Never", 0 },
            { "5Mb", 5 },
            { "10Mb", 10 },
            { "15Mb", 15 },
            { "20Mb", 20 },
            { "25Mb", 25 }
        };


        /// <summary>
        /// Builds one column per public instance property of T, in the order reflection returns
        /// them, then fills one row per item from the same property array, so each value lines up
        /// with its column.
        /// </summary>
        public static DataTable ToDataTable<T>(List<T> items)
        {
            DataTable dataTable = new DataTable(typeof(T).Name);
            PropertyInfo[] Props = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance);
            foreach (PropertyInfo prop in Props)
            {
                // The column type is chosen from substrings of the lower-cased property name, and
                // the first rule that matches wins. "UploadDate" becomes DateTime, "FileSize"
                // becomes int, "AmountValue" becomes Double, and any other name falls back to
                // string.
                if(prop.Name.ToLower().Contains("transdate") || prop.Name.ToLower().Contains("uploaddate") || prop.Name.ToLower().Contains("downloaddate") || prop.Name.ToLower().Contains("expirationdate") || prop.Name.ToLower().Contains("datesent") || prop.Name.ToLower().Contains("datepaid"))
                {
                    dataTable.Columns.Add(prop.Name, typeof(DateTime));
                }
                else if(prop.Name.ToLower().Contains("size"))
                {
                    dataTable.Columns.Add(prop.Name, typeof(int));
                }
                else if(prop.Name.ToLower().Contains("amountvalue"))
                    dataTable.Columns.Add(prop.Name, typeof(Double));
                else
                    dataTable.Columns.Add(prop.Name, typeof(string));

                }
            foreach (T item in items)
            {
                var values = new object[Props.Length];
                for (int i = 0; i < Props.Length; i++)
                {
                    // The raw property value is stored; DataTable converts it to the column type
                    // when the row is added and throws if it cannot be converted.
                    values[i] = Props[i].GetValue(item, null);
                }

                dataTable.Rows.Add(values);
            }
            return dataTable;
        }

        /// <summary>
        /// The column set is taken from the first element only, so every later element must expose
        /// properties with the same names. An empty sequence returns a table with no columns, and a
        /// null element fails at GetType.
        /// </summary>
        public static DataTable DataTableFromIEnumerable(IEnumerable ien)
        {
            DataTable ret = new DataTable();

            foreach (object o in ien)
            {
                Type t = o.GetType();
                PropertyInfo[] pia = t.GetProperties();

                // This check is true only on the first pass, so columns are added once, with each
                // property's own type.
                if (ret.Columns.Count == 0)
                {
                    foreach (PropertyInfo p in pia)
                    {
                        ret.Columns.Add(p.Name, p.PropertyType);
                    }
                }

                DataRow dr = ret.NewRow();
                foreach (PropertyInfo p in pia)
                {
                    object nmn = p.GetValue(o, null);
                    dr[p.Name] = nmn;
                }
                ret.Rows.Add(dr);
            }
            return ret;
        }

        /// <summary>
        /// The table is as wide as the longest array, and columns get the default names Column1,
        /// Column2 and so on. A shorter array leaves its trailing cells null, so {"a"} and
        /// {"b","c"} give two columns, and the first row's second cell is empty.
        /// </summary>
        private static DataTable ConvertListToDataTable(List<string[]> list)
        {
            DataTable table = new DataTable();

            int columns = 0;
            foreach (var array in list)
            {
                if (array.Length > columns)
                {
                    columns = array.Length;

                }

            }

            for (int i = 0; i < columns; i++)
            {
                table.Columns.Add();
            }

            foreach (var array in list)
            {
                // A string[] is accepted as the params object[] argument, so each string lands in
                // its own cell, not the whole array in one cell.
                table.Rows.Add(array);
            }

            return table;
        }

        /// <summary>
        /// Returns 0 only when no invalid character is found. Otherwise it returns the sum of the
        /// 1-based positions of the first hit in each character set; for "a?b", the path set finds
        /// nothing (0) and the file-name set finds '?' at position 2, giving 2.
        /// </summary>
        public static int FilePathHasInvalidChars(string path)
        {

            if (!string.IsNullOrEmpty(path))
            {
                int InvalidPathCharIndex = path.IndexOfAny(System.IO.Path.GetInvalidPathChars()) + 1;

                // The file-name set includes the directory separators '\\' and '/', so any path
                // containing a separator also gives a nonzero result.
                int InvalidFilePartCharIndex = (path.IndexOfAny(System.IO.Path.GetInvalidFileNameChars())) + 1;

                return InvalidPathCharIndex + InvalidFilePartCharIndex;
            }

            // Null or empty input returns 1 and is treated like a path with an invalid character.
            return 1;

        }

        /// <summary>
        /// Adds 235 to the number, writes it as uppercase hex padded to 8 digits, then reverses the
        /// characters. For "123456789", 123457024 is 75BCE00, which is padded to 075BCE00 and
        /// returns "00ECB570". Input that is not numeric makes Convert.ToInt64 throw.
        /// </summary>
        public static string encryptSSN(string ssn)
        {
            string retVal = "";

            if (string.IsNullOrEmpty(ssn))
                return retVal;

            long iFolderSSN = 0;
            iFolderSSN = Convert.ToInt64(ssn) + 235;
            string hexValue = iFolderSSN.ToString("X");
            hexValue = hexValue.PadLeft(8, '0');
            char[] charArray = hexValue.ToCharArray();
            Array.Reverse(charArray);
            retVal = new string(charArray); //Reverses the order of the resulting string

            return retVal;


        }

        public static bool IsValidEmail(string inputEmail)
        {
            if (!string.IsNullOrEmpty(inputEmail))
            {
                try
                {
                    var addr = new System.Net.Mail.MailAddress(inputEmail);
                }
                catch (FormatException)
                {
                    return false;
                }
                return true;
            }

            return true;
        }


        /// <summary>
        /// Builds dataPath\Clients\letterFolder\clientFolderName and then creates the subfolders
        /// listed in the folder-template file under it. Nothing happens unless the Clients folder
        /// already exists.
        /// </summary>
        public static void AddClient(string clientFolderName, string letterFolder, string dataPath, string DDMFLDRS, string SelectedDDM, string TAXYEAR)
        {
            // Trailing backslashes are trimmed first so that joining never produces a doubled
            // separator.
            string DataPath = dataPath.TrimEnd(new char[] { '\\' });
            DataPath = DataPath + "\\Clients";
            if (Directory.Exists(DataPath))
            {
                DataPath += $"\\{letterFolder}";

                if (!Directory.Exists(DataPath))
                {
                    try
                    {
                        // A failure here is shown to the user, but the method goes on to try the
                        // client folder.
                        FileSystem.MkDir(DataPath);
                    }

                    catch (Exception ex)
                    {
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder");
                    }

                }

                DataPath += $"\\{clientFolderName}";

                if (!Directory.Exists(DataPath))
                {
                    {
                        try
                        {
                            // If the client folder cannot be created, the method stops after the
                            // message, so no subfolders are attempted.
                            FileSystem.MkDir(DataPath);
                        }
                        catch (Exception ex)
                        {
                            Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder");
                            return;
                        }
                    }
                }

                // DataPath now ends in a backslash, which replaces the root token together with
                // its own backslash in the template lines.
                DataPath += "\\";
                {
                    string DDMLocationFile = "";

                    // With "wc" the template file is the DDMFLDRS path passed in; any other value
                    // uses DDMFLDRS.CFG inside dataPath.
                    if (SelectedDDM == "wc")
                        DDMLocationFile = DDMFLDRS;
                    else
                        DDMLocationFile = dataPath.TrimEnd(new char[] { '\\' }) + "\\DDMFLDRS.CFG";

                    // If there is no DDMFLDRS file we need to create one because we'll start
                    // using the DDM with the client folder.
                    if (!File.Exists(DDMLocationFile))
                    {
                        //DDM doesn't exist so make one
                        using (var fs = new FileStream(DDMLocationFile, FileMode.OpenOrCreate))
                        {
                            using (var sw = new StreamWriter(fs))
                            {
                                // Each line written here is one folder; the root line stands for
                                // the client folder itself, and <CURYEAR> is filled in with
                                // TAXYEAR below.
                                sw.WriteLine("DDMROOTCLIENTNAMEDDM");
                                sw.WriteLine(@"DDMROOTCLIENTNAMEDDM\Tax");
                                sw.WriteLine(@"DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>");
                            }
                        }
                    }

                    var ddmRoot = @"DDMROOTCLIENTNAMEDDM\";

                    string sDDM;
                    sDDM = File.ReadAllText(DDMLocationFile);
                    string[] aDDM;
                    // Split on CRLF, which matches the line breaks StreamWriter.WriteLine produces
                    // on Windows. The final line break leaves an empty last entry.
                    aDDM = sDDM.Split(new string[] { "\r\n" }, StringSplitOptions.None);
                    string createDDM;
                    int ctr;
                    var loopTo = Information.UBound(aDDM, 1);
                    // The loop starts at 1, which skips the root line, because the client folder
                    // already exists. UBound gives the last index, which is Length - 1.
                    for (ctr = 1; ctr <= loopTo; ctr++)
                    {
                        createDDM = aDDM[ctr];
                        createDDM = createDDM.Replace("<CURYEAR>", TAXYEAR);
                        try
                        {
                            // For example, "DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>" becomes DataPath +
                            // "Tax\" + TAXYEAR. Any MkDir failure, such as on the empty last
                            // entry, is ignored.
                            FileSystem.MkDir(createDDM.Replace(ddmRoot, DataPath));
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true when the grid has no rows, after telling the user to select a row, so a
        /// true result means the caller should stop.
        /// </summary>
        public static bool CheckTableCount(DataGridView dataGridView, string TableName)
        {
            if (dataGridView.Rows.Count <= 0)
            {
                string textMessage = "Please select a row in the " + TableName + " table.";
                MessageBox.Show(textMessage, "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return true;
            }

            return false;

        }

        //Export DataGridView View to Excel worksheet, Also supports DataGridView binded to DataTable.
        public static void LoadExcel(DataGridView dataGridView) => GuestExchange.Utility.LoadExcel(dataGridView);

        /// <summary>
        /// The clone is a new grid, so its column count is always 0 and every column is copied.
        /// </summary>
        public static DataGridView CloneDataGrid(DataGridView mainDataGridView)
        {
            var exportDataGridView = new DataGridView();


            if (exportDataGridView.Columns.Count == 0)
            {
                foreach (DataGridViewColumn dc in mainDataGridView.Columns)
                    exportDataGridView.Columns.Add((DataGridViewColumn)dc.Clone());
            }

            var newrows = new DataGridViewRow();

            for (int i = 0, loopTo = mainDataGridView.Rows.Count - 1; i <= loopTo; i++)
            {
                // Cloning a row copies its layout but not its cell values, so the values are
                // copied by position in the loop below.
                newrows = (DataGridViewRow)mainDataGridView.Rows[i].Clone();
                int cellCount = 0;

                foreach (DataGridViewCell dc in mainDataGridView.Rows[i].Cells)
                {
                    newrows.Cells[cellCount].Value = dc.Value;
                    cellCount += 1;
                }

                exportDataGridView.Rows.Add(newrows);
            }

            // This is set after the rows are copied, so the clone gets no extra blank input row.
            exportDataGridView.AllowUserToAddRows = false;
            exportDataGridView.Refresh();
            return exportDataGridView;
        }

        /// <summary>
        /// Opens a visible Excel instance with a new workbook and writes into its first sheet.
        /// Headers go on row 1, and data starts on row 2; Excel cells are 1-based, so grid cell
        /// [0,0] goes to A2.
        /// </summary>
        private static void ExcelSimple(DataGridView dgvSource)
        {
            try
            {
                var excellApp = new Excel.Application();
                object misValue = System.Reflection.Missing.Value;
                excellApp.Visible = true;
                var excelWorkBook = excellApp.Workbooks.Add(misValue);
                var newsheet = (Excel.Worksheet)excelWorkBook.Sheets[1];
                int keyRow = 1;
                int keyColumn = 1;

                // FOR COLUMN HEADERS
                for (int i = 0, loopTo = dgvSource.Columns.Count - 1; i <= loopTo; i++)
                {
                    var cell = (Excel.Range)newsheet.Cells[keyRow, keyColumn + i];
                    cell.Value2 = dgvSource.Columns[i].HeaderText;
                }

                {
                    keyRow += 1;
                    int iRow = 0;
                    while (iRow <= dgvSource.Rows.Count - 1)
                    {
                        int iCol = 0;
                        while (iCol <= dgvSource.Columns.Count - 1)
                        {
                            try
                            {
                                var cell = (Excel.Range)newsheet.Cells[keyRow + iRow, keyColumn + iCol];
                                // Null cells are written as empty strings, and any error on a
                                // single cell is skipped so the rest of the export continues.
                                cell.Value2 = dgvSource[iCol, iRow].Value == null ? "" : dgvSource[iCol, iRow].Value;
                            }
                            catch
                            {
                            }
                            iCol += 1;
                        }

                        iRow += 1;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }

        /// <summary>
        /// Sets only the four outer edges to continuous black lines; the inside borders are left as
        /// they are.
        /// </summary>
        private static void AllBorders(Excel.Borders _borders)
        {
            _borders[XlBordersIndex.xlEdgeLeft].LineStyle = XlLineStyle.xlContinuous;
            _borders[XlBordersIndex.xlEdgeRight].LineStyle = XlLineStyle.xlContinuous;
            _borders[XlBordersIndex.xlEdgeTop].LineStyle = XlLineStyle.xlContinuous;
            _borders[XlBordersIndex.xlEdgeBottom].LineStyle = XlLineStyle.xlContinuous;
            _borders.Color = Color.Black;
        }

        private static void copyAlltoClipboard(DataGridView dataGridView)
        {
            // SelectAll changes the grid's current selection as a side effect. GetClipboardContent
            // returns null when nothing can be copied, and the clipboard is then left unchanged.
            dataGridView.SelectAll();
            var dataObj = dataGridView.GetClipboardContent();
            if (dataObj != null)
                Clipboard.SetDataObject(dataObj);
        }

        /// <summary>
        /// Changes the datatype of a datacolumn to a different datatype while retaining the data.
        /// </summary>
        /// <param name="table">The data table to change.</param>
        /// <param name="columnname">The column name within that datatable to change.</param>
        /// <param name="newtype">The <see cref="Type"/> to convert the data column to. </param>
        /// <returns>The method returns false if it is unable to complete the process.</returns>
        public static bool ChangeColumnDataType(DataTable table, string columnname, Type newtype)
        {
            if (!table.Columns.Contains(columnname))
                return false;

            var typeColumn = table.Columns[columnname];

            if (typeColumn.DataType == newtype)
                return true;

            try
            {
                // Create new temporary column with the corresponding datatype
                var newcolumn = new System.Data.DataColumn("temporary", newtype);
                // Add the new column to the table
                table.Columns.Add(newcolumn);

                foreach (DataRow row in table.Rows)
                {
                    // Null cells are skipped, so they stay null in the new column.
                    if (row.IsNull(columnname))
                        continue;
                    try
                    {
                        // For each row convert the original contents and put it into the temporary column
                        row["temporary"] = Convert.ChangeType(row[columnname], newtype);
                    }
                    catch
                    {
                        // If the conversion fails, the table is left as it was
                        table.Columns.Remove(newcolumn);
                        return false;
                    }

                }
                // Change the ordinal of the new column to the one of the old column
                newcolumn.SetOrdinal(typeColumn.Ordinal);
                // Remove the old column
                table.Columns.Remove(columnname);
                // Give new column the correct name
                newcolumn.ColumnName = columnname;
            }
            catch (Exception)
            {
                return false;
            }


            return true;
        }

        /// <summary>
        /// Cleans bad characters from search text.
        /// </summary>
        /// <param name="sSearchText">The text to clean.</param>
        /// <returns>The cleaned up search text.</returns>
        public static string CleanSearchString(string sSearchText)
        {
            // Quotes are removed and % is wrapped as [%], so it matches a literal percent sign in
            // a SQL LIKE pattern. For example, 50% O'Brien becomes 50[%] OBrien. A null argument
            // throws.
            string sCleaned = "";
            sCleaned = sSearchText.Replace("'", "");
            sCleaned = sCleaned.Replace("\"", "");
            sCleaned = sCleaned.Replace("%", "[%]");
            return sCleaned;
        }
        /// <summary>
        /// Returns the fifth '/'-separated segment, or "" when there are fewer than five.
        /// "a/b/c/d/Name/f.pdf" gives "Name"; a leading '/' adds an empty first segment and shifts
        /// the result by one.
        /// </summary>
        public static string GetClientNameFromS3Key(string S3key)
        {
            var clientName = "";
            string[] s3array = S3key.Split('/');
            if (s3array.Count() >= 5)
            {
                clientName = s3array[4];
            }
            return clientName;
        }

        public static AccountSettings LoadAccountSettings(string DomainName, object frmLanraFen)
        {
            // Members are bound at run time, so the object passed in must expose Handle,
            // BaseApiUrl, oConnect.AccountNumber, oConnect.loggedInPreparer and
            // oApiGlobals.oUserToken.UserName. A missing member throws when this runs.
            dynamic connectForm = frmLanraFen;
            ApiOperations.SetBaseApiCall(connectForm.Handle, connectForm.BaseApiUrl, connectForm.oConnect.AccountNumber, connectForm.oApiGlobals.oUserToken.UserName, connectForm.oConnect.loggedInPreparer);
            // Requests the settings for DomainName after the base call has been set up from the
            // form's values.
            AccountSettings AccountSettings = ApiOperations.GetAccountSettings(DomainName);

            return AccountSettings;
        }

        /// <summary>
        /// The entity name is used only when the first name is empty; otherwise both the first and
        /// last names are required. Spaces are removed, so "A B", "C D" gives "ABCD", and a first
        /// name with no last name gives "".
        /// </summary>
        public static string BuildClientUserName(string first, string last, string entity)
        {
            string retVal = "";

            if (!string.IsNullOrEmpty(entity) & string.IsNullOrEmpty(first))
            {
                retVal = entity.Trim().Replace(" ", string.Empty);
            }
            else if (!string.IsNullOrEmpty(first) & !string.IsNullOrEmpty(last))
            {
                retVal = first.Trim().Replace(" ", string.Empty) + last.Trim().Replace(" ", string.Empty);
            }

            return retVal;
        }

        public static string BuildClientPortalName(string first, string last, string entity, string ssn)
        {
            string retVal = "";
            string lastSSNFour = ssn;
            // Only a 9-character value is cut to its last four characters; any other length is
            // used whole, and a null ssn throws here.
            if (ssn.Length == 9)
            {
                lastSSNFour = ssn.Substring(5, 4);
            }

            // The non-short-circuit & evaluates every test, which has no side effects here. For
            // "123456789", an entity "E" with no first name gives "E (6789)", and first "A" with
            // last "B" gives "B, A (6789)".
            if (!string.IsNullOrEmpty(entity) & !string.IsNullOrEmpty(ssn) & string.IsNullOrEmpty(first))
            {
                retVal += entity.Trim() + " (" + lastSSNFour + ")";
            }
            else if (!string.IsNullOrEmpty(first) & !string.IsNullOrEmpty(last) & !string.IsNullOrEmpty(lastSSNFour))
            {
               retVal += last.Trim() + ", "  + first.Trim() + " (" + lastSSNFour + ")";
            }

            return retVal;
        }


    }
}

/*
 * Static helpers for a WinForms client, grouped in one class. They turn objects and lists into
 * DataTables by reflection, change a column's type, and check paths, emails and search text. They
 * also create client folders from a folder-list file, export a DataGridView to Excel through the
 * clipboard, and run an S3 download batch that then posts download metadata. The class also holds
 * the lookup dictionaries that map option labels to codes. None of the methods depend on each
 * other's state; only LoadExcel calls copyAlltoClipboard first, and that order matters.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration.Assemblies;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Reflection;
using System.Windows.Forms;
using Excel = Microsoft.Office.Interop.Excel;
using Microsoft.Office.Interop.Excel;

using ApiServices;
using System.Security.Cryptography;
using Microsoft.VisualBasic.FileIO;
using ApiServices.Models;
using Microsoft.VisualBasic;
using System.Security.Cryptography.X509Certificates;

using GuestExchange;
using static System.Net.WebRequestMethods;
using Excel1 = Microsoft.Office.Interop;
using WeifenLuo.WinFormsUI.Docking;

namespace GuestExchange
{
    public static class Utility
    {
        public enum GEExpirationPeriodDefaults
        {
            Never = 0,
            Haveexpired = 1
        }
        public static DataTable ToDataTable<T>(List<T> items)
        {
            DataTable dataTable = new DataTable(typeof(T).Name);

            // Only public instance properties become columns, and each row's values are read in
            // this same array order, so column order and value order always match.
            PropertyInfo[] Props = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance);
            foreach (var prop in Props)
            {
                // Column type comes from the property name alone, lowercased. The date test runs
                // first, so "UploadDate" becomes DateTime, "FileSize" becomes int, and any other
                // name becomes string. A name matching both tests is typed by the first.
                if (
                    (Convert.ToString(prop.Name).ToLower().Contains("transdate"))
                    || (Convert.ToString(prop.Name).ToLower().Contains("uploaddate"))
                    || (Convert.ToString(prop.Name).ToLower().Contains("downloaddate"))
                    || (Convert.ToString(prop.Name).ToLower().Contains("expirationdate"))
                
                )
                {
                    dataTable.Columns.Add(prop.Name, typeof(DateTime));
                }
               else if ((Convert.ToString(prop.Name).ToLower().Contains("size")) || (Convert.ToString(prop.Name).ToLower().Contains("totalfiles") ) )
                {
                    dataTable.Columns.Add(prop.Name, typeof(int));
                    
                }
                else
                {
                    dataTable.Columns.Add(prop.Name, typeof(string));
                }
               
            }
            foreach (T item in items)
            {
                var values = new object[Props.Length];
                for (var i = 0; i < Props.Length; i++)
                {
                    values[i] = Props[i].GetValue(item, null);
                }
                // Rows.Add converts each value to its column's type, so a property that holds a
                // non-numeric value but whose name contains "size" fails here.
                dataTable.Rows.Add(values);
            }

            return dataTable;
        }

       



        public static DataTable DataTableFromIEnumerable(IEnumerable ien)
        {
            DataTable dataTable = new DataTable();
            // Columns come from the first element's runtime type only. Later elements are written
            // by property name, so a different type works only if its property names exist as
            // columns. An empty sequence gives a table with no columns.
            foreach (object o in ien)
            {
                Type type = o.GetType();
                PropertyInfo[] pis = type.GetProperties();
                if (dataTable.Columns.Count == 0)
                {
                    foreach (var pi in pis)
                    {
                        // Unlike ToDataTable, each column keeps the property's own declared type.
                        dataTable.Columns.Add(pi.Name, pi.PropertyType);
                    }
                }
                var row = dataTable.NewRow();
                foreach (var pi in pis)
                {
                    var val = pi.GetValue(o, null);
                    row[pi.Name] = val;
                }
                dataTable.Rows.Add(row);
            }
            return dataTable;
        }

        private static DataTable ConvertListToDataTable(List<string[]> list)
        {
            // New table.
            DataTable table = new DataTable();

            // Get max columns.
            int columns = 0;
            // The widest array sets the column count, so ragged rows still fit. A shorter array
            // fills only the leading columns and leaves the rest null.
            foreach (var array in list)
            {
                if (array.Length > columns)
                {
                    columns = array.Length;
                }
            }

            // Add columns.
            for (int i = 0; i < columns; i++)
            {
                table.Columns.Add();
            }

            // Add rows.
            foreach (var array in list)
            {
                table.Rows.Add(array);
            }

            return table;
        }
        public static int FilePathHasInvalidChars(string path)
        {
            if (!String.IsNullOrEmpty(path))
            {
                // The result is the sum of the first-match indexes of the two character sets, with
                // "not found" (-1) counted as 0. A null or empty path returns 1.
                int BadPathCounter = path.IndexOfAny(System.IO.Path.GetInvalidPathChars());
                int BadFileNameCounter = path.IndexOfAny(System.IO.Path.GetInvalidFileNameChars());
                if (BadPathCounter == -1) BadPathCounter = 0;
                if (BadFileNameCounter == -1) BadFileNameCounter = 0;
                return (BadPathCounter + BadFileNameCounter);
            }
            else
            {
                return 1;
            }
        }

        public static string encryptSSN(string ssn)
        {
            long intval = 0;
            // Worked example: "100" becomes 335, hex "14F", padded to "0000014F", and reversed to
            // "F4100000". Convert.ToInt64 throws on input that is not numeric.
            intval = Convert.ToInt64(ssn) + 235;
            string hexval = intval.ToString("X");
            hexval = hexval.PadLeft(8, '0');
            char[] charArray = hexval.ToCharArray();
            Array.Reverse(charArray);
            string encoded = new string(charArray);
            return encoded;
        }

        public static bool IsValidEmail(string inputEmail)
        {
            // A null or empty address returns true. Otherwise it returns true when MailAddress
            // parses the text without a FormatException.
            if (!String.IsNullOrEmpty(inputEmail))
            {
                try
                {
                    MailAddress test = new MailAddress(inputEmail);
                }
                catch (FormatException)
                {
                    return (false);
                }
                return (true);
            }
            else
                return (true);
        }
  
        
        public static void AddClient(string clientFolderName, string letterFolder, string dataPath,string DDMFLDRS,string SelectedDDM, string TAXYEAR)
        {
            // Nothing is created unless dataPath\Clients already exists. The path is then extended
            // step by step to Clients\letterFolder\clientFolderName.
            var totalPath = dataPath.TrimEnd(@"\"[0]) + "\\" + "Clients";
            if (System.IO.Directory.Exists(totalPath))
            {
                totalPath = totalPath + @"\" + letterFolder;
                if (!System.IO.Directory.Exists(totalPath))
                {
                    try
                    {
                        Microsoft.VisualBasic.FileSystem.MkDir(totalPath);
                    }
                    catch (Exception ex)
                    {
                        // A failure on the letter folder is only reported and the method goes on.
                        // A failure on the client folder itself is reported and ends the method.
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder");
                    }
                }
                totalPath = totalPath + @"\" + clientFolderName;
                if (!System.IO.Directory.Exists(totalPath))
                {
                    try
                    {
                        Microsoft.VisualBasic.FileSystem.MkDir(totalPath);
                    }
                    catch (Exception ex)
                    {
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Make Folder");
                        return;
                    }
                }

                string rootClientPath = totalPath;
                totalPath = totalPath + "\\";
                string path ="";
                // The selector "wc" uses the caller's DDMFLDRS path. Any other value uses
                // DDMFLDRS.CFG under dataPath.
                if(SelectedDDM == "wc") path = DDMFLDRS;
                else  path = dataPath.TrimEnd(@"\"[0]) + "\\" + "DDMFLDRS.CFG";
                // When the folder-list file is missing, a default one is written: the root token
                // alone, then Tax, then Tax\<CURYEAR>.
                if (!System.IO.File.Exists (path))
                {
                    using (FileStream fs = new FileStream(path, FileMode.OpenOrCreate))
                    {
                        using (StreamWriter sw = new StreamWriter(fs))
                        {
                            sw.WriteLine("DDMROOTCLIENTNAMEDDM");
                            sw.WriteLine("DDMROOTCLIENTNAMEDDM\\Tax");
                            sw.WriteLine("DDMROOTCLIENTNAMEDDM\\Tax\\<CURYEAR>");
                        }
                    }
                }


                string oldPath = "DDMROOTCLIENTNAMEDDM\\";
                string file3 = System.IO.File.ReadAllText(path);
                // The file is split only on CRLF, so a file that uses bare LF line breaks stays
                // one element.
                string[] arrFolders = file3.Split(new string[] { "\r\n" }, StringSplitOptions.None);

                // The loop starts at index 1 and skips the first line, the bare root token,
                // because the client folder already exists.
                for (int i = 1; i <= arrFolders.GetUpperBound(0); i++)
                {
                    string checkPath = arrFolders[i];
                    checkPath = checkPath.Replace("<CURYEAR>", TAXYEAR);

                    try
                    {
                        // Example: with a client path X\Y, "DDMROOTCLIENTNAMEDDM\Tax\<CURYEAR>"
                        // becomes X\Y\\Tax\ followed by the TAXYEAR value. Errors for each line
                        // are swallowed so one bad line does not stop the rest. Parents must come
                        // before children in the file, because MkDir makes one level per call.
                        Microsoft.VisualBasic.FileSystem.MkDir(checkPath.Replace(oldPath, totalPath));
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }

        //Export DataGridView View to Excel worksheet, Also supports DataGridView binded to DataTable.
        public static void LoadExcel(DataGridView dataGridView)
        {
            try
            {
                foreach (DataGridViewRow row in dataGridView.Rows)
                {
                    foreach (DataGridViewCell cell in row.Cells)
                    {
                        // Visible string cells that hold only digits are rewritten as the formula
                        // ="value", so Excel keeps them as text and leading zeros survive. The
                        // grid's own cell values are changed by this.
                        if (cell.ValueType == typeof(string) && cell.Visible)
                        {
                            string value = Convert.ToString(cell.Value);

                            if (value.All(char.IsDigit) && !string.IsNullOrEmpty(value))
                            {
                                cell.Value = $@"=""{value}""";
                            }

                        }
                    }



                }

                // The header row must be in the clipboard copy, because the auto filter and the
                // frozen pane below both work on sheet row 1.
                dataGridView.ClipboardCopyMode =
                    DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText;

                dataGridView.MultiSelect = true;
                // The grid is copied to the clipboard before Excel starts; PasteSpecial below
                // reads that clipboard content.
                copyAlltoClipboard(dataGridView);
                object misValue = System.Reflection.Missing.Value;
                var xlexcel = new Excel.Application();
                xlexcel.Visible = true;

                var xlWorkbook = xlexcel.Workbooks.Add(misValue);
                var objsheet = (Excel.Worksheet)xlWorkbook.Worksheets[1];
                var rng = (Excel.Range)objsheet.Cells[1, 1];
                rng.Select();
                objsheet.PasteSpecial(rng, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, true);
                objsheet.Columns.AutoFit();
                // The expression is true on even sheet rows, so every second row, starting with
                // row 2, gets a light yellow fill.
                var condition = (Excel.FormatCondition)objsheet.Rows.FormatConditions.Add(XlFormatConditionType.xlExpression, XlFormatConditionOperator.xlEqual, "=MOD(ROW(),2) = 0", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
                condition.Interior.Color = XlRgbColor.rgbLightYellow;

                objsheet.Activate();
                // Splitting at row 1 and then freezing keeps the header row fixed while scrolling.
                objsheet.Application.ActiveWindow.SplitRow = 1;
                objsheet.Application.ActiveWindow.FreezePanes = true;

                // Auto Filter on the header row
                var range = (Excel.Range)objsheet.Rows[1, Type.Missing];
                range.AutoFilter(1, Type.Missing, XlAutoFilterOperator.xlAnd, Type.Missing, true);

                // Add border around everything starting at row1, by
                // setting border line style for vertical lines:
                Excel.Range myRange = objsheet.Range["a1", "z312"];
                // Borders cover the fixed block A1:Z312, whatever size the pasted data is.
                myRange.Borders[XlBordersIndex.xlEdgeLeft].LineStyle = XlLineStyle.xlContinuous;

                myRange.Borders[XlBordersIndex.xlEdgeRight].LineStyle = XlLineStyle.xlContinuous;

                // Borders
                myRange.Borders[XlBordersIndex.xlInsideHorizontal].LineStyle = XlLineStyle.xlContinuous;

                // Borders
                myRange.Borders[XlBordersIndex.xlInsideVertical].LineStyle = XlLineStyle.xlContinuous;

                // MultiSelect is set back to false only on success; after an exception it stays
                // true.
                dataGridView.MultiSelect = false;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }

        /// <summary>
        /// Sets all four outer edges of the given Borders to a continuous line and colors them
        /// black.
        /// </summary>
        private static void AllBorders(Excel.Borders _borders)
        {
            _borders[Excel.XlBordersIndex.xlEdgeLeft].LineStyle = Excel.XlLineStyle.xlContinuous;
            _borders[Excel.XlBordersIndex.xlEdgeRight].LineStyle = Excel.XlLineStyle.xlContinuous;
            _borders[Excel.XlBordersIndex.xlEdgeTop].LineStyle = Excel.XlLineStyle.xlContinuous;
            _borders[Excel.XlBordersIndex.xlEdgeBottom].LineStyle = Excel.XlLineStyle.xlContinuous;
            _borders.Color = System.Drawing.Color.Black;

           
        }

       

        private static void copyAlltoClipboard(DataGridView dataGridView)
        {
            // SelectAll is needed because GetClipboardContent copies only the selected cells. A
            // null result leaves the clipboard as it was.
            dataGridView.SelectAll();
            DataObject dataObj = dataGridView.GetClipboardContent();
            if (dataObj != null)
                Clipboard.SetDataObject(dataObj);
        }

        public static bool ChangeColumnDataType(DataTable table, string columnname, Type newtype)
        {
            // Returns false when the column is missing and true at once when it already has the
            // requested type.
            if (!table.Columns.Contains(columnname))
                return false;

            DataColumn column = table.Columns[columnname];
            if (column.DataType == newtype)
                return true;

            try
            {
                // Values are converted into a temporary column first. If any value fails to
                // convert, that column is removed and the table is left as it was.
                DataColumn newcolumn = new DataColumn("temporary", newtype);

                table.Columns.Add(newcolumn);

                foreach (DataRow row in table.Rows)
                {
                    // Null cells are skipped and stay DBNull in the new column.
                    if (row.IsNull(columnname))
                        continue;
                    try
                    {
                        row["temporary"] = Convert.ChangeType(row[columnname], newtype);
                    }
                    catch
                    {
                        table.Columns.Remove(newcolumn);
                        return false;
                    }
                }

                // The new column takes the old column's position, the old one is dropped, and the
                // new one takes its name. Callers therefore see the same column in the same place
                // with the new type.
                newcolumn.SetOrdinal(column.Ordinal);

                table.Columns.Remove(columnname);

                newcolumn.ColumnName = columnname;
            }
            catch (Exception)
            {
                return false;
            }

            return true;
        }

        public static string CleanSearchString(string sSearchText)
        {
            string s = "";
            // Single and double quotes are removed. % and * are wrapped in brackets so LIKE-style
            // filter patterns treat them as literal characters. A null input throws.
            s = sSearchText.Replace("'", "");
            s = s.Replace("\"", "");
            s = s.Replace("%", "[%]");
            s = s.Replace("*", "[*]");
            return (s);
        }

        /// <summary>
        /// Maps every role label to its numeric level. EmployeeAccessLevelDict below holds only the
        /// Preparer and Admin entries, with the same numbers.
        /// </summary>
        public static Dictionary<string, int> EmployeeAccessLevelFullDict = new Dictionary<string, int>
        {
             { "Primary Admin" , 1},
             { "Preparer" , 2},
             { "Client" , 3},
             { "Admin" , 4},
        };

        public static Dictionary<string, int> EmployeeAccessLevelDict = new Dictionary<string, int>
        {
             { "Preparer" , 2},
             { "Admin" , 4},
        };

        /// <summary>
        /// Maps client-list view labels to option codes 0 to 2.
        /// </summary>
        public static Dictionary<string, int> ClientViewDict = new Dictionary<string, int>
        {
             { "All Clients" , 0},
             { "Last 10 Clients w/Activity" , 1},
             { "Last 20 Clients w/Activity" , 2},
        };

        /// <summary>
        /// Values are hours, for example "5 Days" is 5 × 24 = 120.
        /// </summary>
        public static Dictionary<string, int> LinkExpirationDict = new Dictionary<string, int>
        {
             { "48 Hours" , 48},
             { "72 Hours" , 72},
             { "5 Days" , 120},
             { "7 Days" , 168},
             { "2 Weeks" , 336},
        };

        /// <summary>
        /// Values are option codes, not day counts, and they do not follow the order of the labels.
        /// FileExpDict below builds the reverse lookup from these pairs.
        /// </summary>
        public static Dictionary<string, int> FileExpirationDict = new Dictionary<string, int>
        {
             { "Never" , 0},
             { "7 days" , 5},
             { "30 days" , 1},
             { "60 days" , 2},
             { "90 days" , 3},
             { "6 months" , 4},
        };

        /// <summary>
        /// Keys are day counts. The deletion dictionary below holds the same entries plus 0 for
        /// "Never".
        /// </summary>
        public static IDictionary<int, string> GEOutgoingFileExpDict = new Dictionary<int, string>()
        {

             { 2 , "2 days"},
             { 7 , "7 days"},
             { 14 , "14 days"},
             { 30 , "30 days"},
             { 60 , "60 days"}
        };

        public static IDictionary<int, string> GEOutgoingFileDeletionDict = new Dictionary<int, string>()
        {
             { 0 , "Never"},
             { 2 , "2 days"},
             { 7 , "7 days"},
             { 14 , "14 days"},
             { 30 , "30 days"},
             { 60 , "60 days"}
        };

        /// <summary>
        /// Maps warning labels to their number, with 0 for "Never".
        /// </summary>
        public static IDictionary<string, int> LowStorageWarningDict = new Dictionary<string, int>
        {
             { "Never" , 0},
             { "5Mb" , 5},
             { "10Mb" , 10},
             { "15Mb" , 15},
             { "20Mb" , 20},
             { "25Mb" , 25},
        };

        public enum LogoPosition
        {
            RIGHT,
            LEFT
        }

       
        /// <summary>
        /// Describes one file to download: the local folder to store it in, the S3 key, and the
        /// file name.
        /// </summary>
        public class DownLoadModel
        {
            public string StoreLocation { get; set; }
            public string S3DownloadKey { get; set; }
            public string S3FileName { get; set; }

            public DownLoadModel()
            {
            }
        }

       
        /// <summary>
        /// Builds one progress entry for each requested file with size 0. It then runs the whole
        /// batch through DownLoadFilePB, which sets each entry's Result. A null s3 argument gets a
        /// new S3Utilities instance.
        /// </summary>
        public static string DownloadFileS3(List<DownLoadModel> FileListSend, ObroLin.S3Utilities s3 = null, bool bShowFile = false)
        {
            string s_bucket = "";
            if (s3 == null)
                s3 = new ObroLin.S3Utilities();
            List<ObroLin.GridProgressData> FilesToDownload = new List<ObroLin.GridProgressData>();

            int index=0;
            foreach (var item in FileListSend)
            {
                int ibyte = 0;
                int FileSize = 0;

                ObroLin.GridProgressData newFile = new ObroLin.GridProgressData();

                newFile.S3Key = item.S3DownloadKey;
                newFile.FileName = item.S3FileName;
                newFile.FilePath = item.StoreLocation;
                newFile.SizeInBytes = FileSize;

                FilesToDownload.Add(newFile);
                index++;

            }
            if(FilesToDownload.Count>0)
            {
                s3.DownLoadFilePB(FilesToDownload, false);

                foreach (ObroLin.GridProgressData ItemFile in FilesToDownload)
                {
                    switch (ItemFile.Result)
                    {
                        case ObroLin.TransmissionResultState.Pending:
                            break;
                        case ObroLin.TransmissionResultState.Success:
                            string S3key = ItemFile.S3Key;
                            // Example: key "firms/a/b/f.pdf" becomes "\a\b\f.pdf", then directory
                            // "\a\b" plus a trailing backslash. Every "firms/" in the key is
                            // replaced, not only a leading one.
                            string NewS3key = S3key.Replace("firms/", @"\").Replace("/", @"\");
                            NewS3key = System.IO.Path.GetDirectoryName(NewS3key) + @"\";
                            S3DownloadMetaModel S3downloadModal = new S3DownloadMetaModel(NewS3key, ItemFile.FileName, ItemFile.SizeInBytes.ToString(), "", -1);
                            // Metadata is posted only for files marked Success; Pending and Fail
                            // entries are passed over.
                            var resulDownloadMeta = ApiOperations.S3DownloadMetaData(S3downloadModal);
                            break;
                        case ObroLin.TransmissionResultState.Fail:
                            break;
                    }
                }
            }
            return s_bucket;
        }

        public static string getNextFileName(string fileName)
        {
            string extension = System.IO.Path.GetExtension(fileName);
            int i = 0;
            // Example: if "r.txt" exists, "r(1).txt" is tried. If that also exists, the "(1).txt"
            // suffix is cut off by its length and "r(2).txt" is tried, and so on until a free name
            // is found. A name without an extension works the same way.
            while (System.IO.File.Exists(fileName))
            {
                if (i == 0)
                    fileName = fileName.Substring(0, fileName.Length - extension.Length) + "(" + ++i + ")" + extension;
                else
                    fileName = fileName.Substring(0, fileName.Length - ("(" + (i) + ")" + extension).Length) + "(" + ++i + ")" + extension;
            }
            return fileName;
        }


        /// <summary>
        /// A new code-to-label dictionary is built from FileExpirationDict on each get.
        /// </summary>
        public static IDictionary<int, string> FileExpDict
        {
            get
            {
                IEnumerable<int> day = Utility.FileExpirationDict.Values;
                string[] keys = Utility.FileExpirationDict.Keys.ToArray();
                int x, j = 0;
                IDictionary<int, string> dict=new Dictionary<int, string>(day.Count());
                // Values are read in reverse while x walks the keys from last to first, so each
                // code is paired with its own label. For example, the first pass gives x = 6 - 1 =
                // 5, which pairs 4 with "6 months". This depends on Keys and Values listing
                // entries in the same order. A repeated code would throw in Add.
                foreach (int v in day.Reverse())
                {
                    x = keys.Length - ++j;
                    dict.Add(v, keys[x]);
                }
                return dict;
            }
        }
    }
}

// Stand-in for Excel's COM automation (see the .csproj): Excel.Application (found by its ProgId) with the
// workbook, sheet, range and format members 021 and 030 call to export a grid, and 017 calls to make a new
// workbook and read a trades sheet. The workbook is kept in
// ClosedXML and written to <temp>/ExcelStandIn/BookN.xlsx after each change (Excel would show it open).
using System;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// Covers only the members the calling code uses, each more narrowly than Excel: a range's
    /// value is its first cell's, several arguments are ignored, and only Worksheet.Activate sets
    /// the active sheet.
    /// </summary>
    [ProgId("Excel.Application")]
    public class Application
    {
        private static int count;

        public Application()
        {
            Workbooks = new Workbooks(this);
            ActiveWindow = new Window(this);
        }

        public bool Visible { get; set; }
        public Workbooks Workbooks { get; }
        /// <summary>Excel would close; the workbooks are already on disk.</summary>
        public void Quit() { }
        public Window ActiveWindow { get; }
        internal Worksheet ActiveSheet { get; set; }

        /// <summary>The folder the workbooks are written to.</summary>
        public static string Folder => Path.Combine(Path.GetTempPath(), "ExcelStandIn");

        internal static string NextFileName()
        {
            Directory.CreateDirectory(Folder);
            string name;
            do name = Path.Combine(Folder, "Book" + (++count) + ".xlsx"); while (File.Exists(name));
            return name;
        }
    }

    public class Workbooks
    {
        private readonly Application app;
        internal Workbooks(Application app) { this.app = app; }

        /// <summary>
        /// The template argument is ignored here; Excel would base the new workbook on it.
        /// </summary>
        public Workbook Add(object template = null) => new Workbook(app);

        /// <summary>Opens an .xlsx file (017 reads a trades sheet).</summary>
        public Workbook Open(object fileName) => new Workbook(app, Convert.ToString(fileName));
    }

    public class Workbook
    {
        internal readonly XLWorkbook Book = new XLWorkbook();

        internal Workbook(Application app)
        {
            Application = app;
            FullName = Application.NextFileName();
            Worksheets = new Sheets(this, Book.Worksheets.Add("Sheet1"));
            Save();
        }

        internal Workbook(Application app, string fileName)
        {
            Application = app;
            FullName = fileName.Replace('\\', Path.DirectorySeparatorChar);
            Book = new XLWorkbook(FullName);
            Worksheets = new Sheets(this, Book.Worksheets.Worksheet(1));
        }

        public Application Application { get; }
        public string FullName { get; private set; }

        /// <summary>Saves the workbook under fileName (017's New Excel File).</summary>
        public void SaveAs(object fileName)
        {
            FullName = Convert.ToString(fileName).Replace('\\', Path.DirectorySeparatorChar);
            Save();
        }

        /// <summary>
        /// Does nothing in this stub, whatever saveChanges is; Excel closes the workbook.
        /// </summary>
        public void Close(object saveChanges = null) { }
        public Sheets Worksheets { get; }
        public Sheets Sheets => Worksheets;

        public void Save() => Book.SaveAs(FullName);
    }

    public class Sheets
    {
        private readonly Worksheet first;
        private readonly Workbook book;
        internal Sheets(Workbook book, IXLWorksheet sheet) { this.book = book; first = new Worksheet(book, sheet); }

        /// <summary>A sheet by number (1) or, in an opened workbook, by name.</summary>
        public object this[object index] =>
            index is string name
                ? (book.Book.Worksheets.TryGetWorksheet(name, out IXLWorksheet sheet) ? new Worksheet(book, sheet) : throw new COMException("Invalid index."))
                : Convert.ToInt32(index) == 1 ? first : throw new COMException("Invalid index.");
    }

    public class Worksheet
    {
        internal readonly Workbook Book;
        internal readonly IXLWorksheet Sheet;

        internal Worksheet(Workbook book, IXLWorksheet sheet)
        {
            Book = book;
            Sheet = sheet;
            Cells = new Range(this, sheet.Range(1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber));
            Columns = Cells;
            Rows = new RowsRange(this);
            Range = new RangeIndexer(this);
        }

        public Application Application => Book.Application;
        public Range Cells { get; }
        public Range Columns { get; }
        public RowsRange Rows { get; }
        public RangeIndexer Range { get; }

        public void Activate() => Application.ActiveSheet = this;

        /// <summary>Pastes the clipboard's text (tab-separated cells, one line a row) at the destination; a value starting with "=" is a formula.</summary>
        public void PasteSpecial(object destination, object format, object link, object displayAsIcon, object iconFileName, object iconIndex, object iconLabel, object noHtmlFormatting = null)
        {
            var at = ((Range)destination).XL.FirstCell();
            string text = Clipboard.GetText() ?? "";
            string[] lines = text.Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
            for (int r = 0; r < lines.Length; r++)
            {
                string[] values = lines[r].Split('\t');
                for (int c = 0; c < values.Length; c++)
                {
                    IXLCell cell = at.CellBelow(r).CellRight(c);
                    if (values[c].StartsWith("=") && values[c].Length > 1) cell.FormulaA1 = values[c].Substring(1);
                    else cell.Value = values[c];
                }
            }
            Book.Save();
        }
    }

    /// <summary>Worksheet.Rows: the whole sheet, or one row by its number.</summary>
    public class RowsRange : Range
    {
        internal RowsRange(Worksheet sheet) : base(sheet, sheet.Cells.XL) { }

        public object this[object row, object column] =>
            new Range(Sheet, Sheet.Sheet.Range(Convert.ToInt32(row), 1, Convert.ToInt32(row), XLHelper.MaxColumnNumber));
    }

    public class RangeIndexer
    {
        private readonly Worksheet sheet;
        internal RangeIndexer(Worksheet sheet) { this.sheet = sheet; }

        public Range this[object cell1, object cell2] => new Range(sheet, sheet.Sheet.Range(cell1 + ":" + cell2));
    }

    public class Range
    {
        internal readonly Worksheet Sheet;
        internal readonly IXLRange XL;

        internal Range(Worksheet sheet, IXLRange range)
        {
            Sheet = sheet;
            XL = range;
            FormatConditions = new FormatConditions(this);
            Borders = new Borders(this);
        }

        public FormatConditions FormatConditions { get; }
        public Borders Borders { get; }

        /// <summary>Cells[row, column]: one cell of the range.</summary>
        public object this[object row, object column] =>
            new Range(Sheet, XL.Cell(Convert.ToInt32(row), Convert.ToInt32(column)).AsRange());

        public void Select() { }

        /// <summary>The value of the range's first cell.</summary>
        public object Value2
        {
            // Always the first cell's value as a string here; Excel's Value2 gives a double for a
            // number and an array for several cells.
            get => XL.FirstCell().Value.ToString();
            set
            {
                XL.FirstCell().Value = XLCellValue.FromObject(value);
                Sheet.Book.Save();
            }
        }

        /// <summary>The value of the range's first cell (as Value2).</summary>
        public object Value { get => Value2; set => Value2 = value; }

        public void AutoFit()
        {
            // Fits every column of the sheet, where Excel fits only the range's columns.
            Sheet.Sheet.Columns().AdjustToContents();
            Sheet.Book.Save();
        }

        /// <summary>Turns on the filter buttons over the used cells, with the range's row as the header.</summary>
        public object AutoFilter(object field, object criteria1, XlAutoFilterOperator op, object criteria2, object visibleDropDown)
        {
            // The field and criteria arguments are ignored, so no condition filters rows as it
            // would in Excel.
            IXLRange used = Sheet.Sheet.RangeUsed();
            if (used != null) used.SetAutoFilter();
            Sheet.Book.Save();
            return true;
        }
    }

    public class FormatConditions
    {
        private readonly Range range;
        internal FormatConditions(Range range) { this.range = range; }

        public object Add(XlFormatConditionType type, object op, object formula1, object formula2 = null, object string1 = null,
            object textOperator = null, object dateOperator = null, object scopeType = null)
        {
            // The type and operator are ignored: formula1 always acts as a true-or-false formula
            // over the used cells, where Excel's xlCellValue compares cell values and covers this
            // range only.
            IXLRange used = range.Sheet.Sheet.RangeUsed() ?? range.XL;
            return new FormatCondition(range.Sheet, used.AddConditionalFormat().WhenIsTrue(Convert.ToString(formula1)));
        }
    }

    public class FormatCondition
    {
        internal FormatCondition(Worksheet sheet, IXLStyle style) { Interior = new Interior(sheet, style); }
        public Interior Interior { get; }
    }

    public class Interior
    {
        private readonly Worksheet sheet;
        private readonly IXLStyle style;
        internal Interior(Worksheet sheet, IXLStyle style) { this.sheet = sheet; this.style = style; }

        /// <summary>An Excel colour number (red in the low byte) or a System.Drawing.Color.</summary>
        public object Color
        {
            set
            {
                style.Fill.BackgroundColor = XLColor.FromColor(ToColor(value));
                sheet.Book.Save();
            }
        }

        internal static Color ToColor(object value)
        {
            if (value is Color c) return c;
            int bgr = Convert.ToInt32(value);
            return System.Drawing.Color.FromArgb(bgr & 0xFF, (bgr >> 8) & 0xFF, (bgr >> 16) & 0xFF);
        }
    }

    public class Borders
    {
        private readonly Range range;
        internal Borders(Range range) { this.range = range; }

        public Border this[XlBordersIndex index] => new Border(range, index);

        public object Color
        {
            set
            {
                // Colours only the outside edges; Excel's Borders.Color colours every border of
                // the range.
                range.XL.Style.Border.SetOutsideBorderColor(XLColor.FromColor(Interior.ToColor(value)));
                range.Sheet.Book.Save();
            }
        }
    }

    public class Border
    {
        private readonly Range range;
        private readonly XlBordersIndex index;
        internal Border(Range range, XlBordersIndex index) { this.range = range; this.index = index; }

        public object LineStyle
        {
            set
            {
                // Every style but xlContinuous removes the edge here, unlike Excel's dashed,
                // double and other styles.
                XLBorderStyleValues style = (XlLineStyle)Convert.ToInt32(value) == XlLineStyle.xlContinuous ? XLBorderStyleValues.Thin : XLBorderStyleValues.None;
                IXLBorder border = range.XL.Style.Border;
                switch (index)
                {
                    case XlBordersIndex.xlEdgeLeft: border.LeftBorder = style; break;
                    case XlBordersIndex.xlEdgeRight: border.RightBorder = style; break;
                    case XlBordersIndex.xlEdgeTop: border.TopBorder = style; break;
                    case XlBordersIndex.xlEdgeBottom: border.BottomBorder = style; break;
                    case XlBordersIndex.xlInsideHorizontal: border.InsideBorder = style; break;
                    case XlBordersIndex.xlInsideVertical: border.InsideBorder = style; break;
                }
                range.Sheet.Book.Save();
            }
        }
    }

    public class Window
    {
        private readonly Application app;
        private int splitRow;

        internal Window(Application app) { this.app = app; }

        public int SplitRow { get => splitRow; set => splitRow = value; }

        /// <summary>Freezes the rows above SplitRow on the active sheet.</summary>
        public bool FreezePanes
        {
            set
            {
                // Setting false leaves the rows frozen, unlike Excel, and nothing happens until
                // Worksheet.Activate has set the active sheet.
                if (!value || Sheet == null) return;
                Sheet.Sheet.SheetView.FreezeRows(splitRow);
                Sheet.Book.Save();
            }
        }

        private Worksheet Sheet => app.ActiveSheet;
    }

    public enum XlFormatConditionType { xlCellValue = 1, xlExpression = 2 }
    public enum XlFormatConditionOperator { xlBetween = 1, xlNotBetween = 2, xlEqual = 3 }
    public enum XlAutoFilterOperator { xlAnd = 1, xlOr = 2 }
    public enum XlRgbColor { rgbLightYellow = 14745599 }
    public enum XlLineStyle { xlLineStyleNone = -4142, xlContinuous = 1 }
    public enum XlBordersIndex
    {
        xlInsideHorizontal = 12, xlInsideVertical = 11, xlEdgeBottom = 9, xlEdgeLeft = 7, xlEdgeRight = 10, xlEdgeTop = 8
    }
}

/*
 * Every cell of this column is a progress cell that holds an int and paints it itself. The base
 * text box cell draws the background and border with its text left out. The bar and its percentage
 * are then drawn over that, inside a margin of about 2 pixels.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroLin
{
    /// <summary>
    /// A grid column whose cells show an integer 0-100 as a progress bar with its percentage.
    /// </summary>
    public class DataGridViewProgressColumn : DataGridViewColumn
    {
        public DataGridViewProgressColumn() : base(new DataGridViewProgressCell())
        {
        }
    }

    public class DataGridViewProgressCell : DataGridViewTextBoxCell
    {
        public override Type ValueType => typeof(int);

        public override object DefaultNewRowValue => 0;

        protected override void Paint(Graphics g, Rectangle clipBounds, Rectangle cellBounds, int rowIndex,
            DataGridViewElementStates cellState, object value, object formattedValue, string errorText,
            DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            int percent = 0;
            // A null or DBNull value shows 0%. Any other value is clamped to 0-100, so 150 shows a
            // full bar labelled 100%.
            if (value != null && value != DBNull.Value)
                percent = Math.Max(0, Math.Min(100, Convert.ToInt32(value)));

            // ContentForeground is masked out so the base cell does not also draw the raw value as
            // text under the bar.
            base.Paint(g, clipBounds, cellBounds, rowIndex, cellState, value, string.Empty, errorText, cellStyle,
                advancedBorderStyle, paintParts & ~DataGridViewPaintParts.ContentForeground);

            // Example: a cell 110 pixels wide gives a bar 105 wide, and 37% fills 105*37/100 = 38
            // pixels, since the integer division rounds down.
            var bar = new Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 5, cellBounds.Height - 5);
            // A cell too small for a bar keeps only the base painting, with no percentage text.
            if (bar.Width <= 0 || bar.Height <= 0) return;
            int filled = bar.Width * percent / 100;
            if (filled > 0)
                g.FillRectangle(Brushes.LimeGreen, bar.X, bar.Y, filled, bar.Height);
            g.DrawRectangle(Pens.Gray, bar);
            TextRenderer.DrawText(g, percent + "%", cellStyle.Font, bar, Color.Black,
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}

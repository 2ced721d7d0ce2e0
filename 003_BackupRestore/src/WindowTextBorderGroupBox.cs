using System.Drawing;
using System.Windows.Forms;

namespace BackupRestore
{
    /// <summary>
    /// A group box whose border is drawn in the window text colour, so it stays visible on the
    /// white selection pages.
    /// </summary>
    public class WindowTextBorderGroupBox : GroupBox
    {
        protected override void OnPaint(PaintEventArgs e)
        {
            Size textSize = TextRenderer.MeasureText(Text, Font);
            int top = textSize.Height / 2;
            using (var pen = new Pen(SystemColors.WindowText))
                e.Graphics.DrawRectangle(pen, 0, top, Width - 1, Height - top - 1);
            if (!string.IsNullOrEmpty(Text))
            {
                var textBounds = new Rectangle(6, 0, textSize.Width, textSize.Height);
                using (var brush = new SolidBrush(BackColor))
                    e.Graphics.FillRectangle(brush, textBounds);
                TextRenderer.DrawText(e.Graphics, Text, Font, textBounds, ForeColor);
            }
        }
    }
}

/*
 * Draws one month as a title strip with arrows, a strip of weekday names and a 6 by 7 grid of
 * days, and turns mouse input into a selection. OnMouseDown either steps the shown month or
 * selects through SelectDay by SelectionMode; in Day mode OnMouseMove then widens the range
 * between the pressed day and the pointer until OnMouseUp. The month field, FirstShownDay and
 * CellSize give drawing and hit testing the same grid, so GetDayBounds and DayAt map a day to its
 * cell and a point back to its day. Every selection change ends in OnSelectionChanged, which
 * repaints and raises SelectionChanged.
 */
using System.ComponentModel;
using System.Drawing;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// A one-month picker. A click selects a day, a week or a month by SelectionMode; in Day mode
    /// a drag selects a range of up to MaxSelectionCount days. The arrows change the month shown.
    /// Any change of SelectionStart or SelectionEnd raises SelectionChanged.
    /// </summary>
    public class MonthView : Control
    {
        /// <summary>
        /// One is handled like Day when a day is clicked, but only Day starts a drag that can widen
        /// the range.
        /// </summary>
        public enum MonthViewSelection
        {
            Day,
            One,
            Week,
            Month
        }

        /// <summary>
        /// Height of the month title strip and of the weekday-name strip below it; the day grid
        /// starts at 2 * TitleHeight, 40 pixels down.
        /// </summary>
        private const int TitleHeight = 20;

        private DateTime selectionStart;
        private DateTime selectionEnd;
        /// <summary>
        /// First day of the shown month; starts at the current month and moves with the arrows or
        /// with a new SelectionStart.
        /// </summary>
        private DateTime month = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
        /// <summary>
        /// Day pressed when a drag began; the range always runs between it and the day under the
        /// pointer.
        /// </summary>
        private DateTime dragAnchor;
        private bool dragging;

        public event EventHandler SelectionChanged;

        public MonthView()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            FirstDayOfWeek = DayOfWeek.Sunday;
            // 42 equals the cells of the 6 by 7 grid, so a drag can cover every day shown.
            MaxSelectionCount = 42;
            SelectionMode = MonthViewSelection.Day;
            ItemPadding = new Padding(2, 0, 0, 2);
            ArrowsColor = SystemColors.Window;
            ArrowsSelectedColor = Color.Gold;
            DayBackgroundColor = Color.Empty;
            DayGrayedText = SystemColors.GrayText;
            DaySelectedBackgroundColor = SystemColors.Highlight;
            DaySelectedColor = SystemColors.WindowText;
            DaySelectedTextColor = SystemColors.HighlightText;
            MonthTitleColor = SystemColors.ActiveCaption;
            MonthTitleColorInactive = SystemColors.InactiveCaption;
            MonthTitleTextColor = SystemColors.ActiveCaptionText;
            MonthTitleTextColorInactive = SystemColors.InactiveCaptionText;
            TodayBorderColor = Color.Maroon;
        }

        /// <summary>The first selected day; the default date means nothing is selected.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DateTime SelectionStart
        {
            get { return selectionStart; }
            set
            {
                // An equal value returns without raising the event; DateTime.MinValue clears the
                // start without moving the shown month, while any other value shows its month.
                if (value == selectionStart) return;
                selectionStart = value;
                if (value != DateTime.MinValue)
                    month = new DateTime(value.Year, value.Month, 1);
                OnSelectionChanged(EventArgs.Empty);
            }
        }

        /// <summary>The last selected day, held as the last moment of that day.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DateTime SelectionEnd
        {
            get { return selectionEnd; }
            set
            {
                // The end is kept as the last millisecond of its day, so any time on a day becomes
                // 23:59:59.999 of it and OnPaint's day <= selectionEnd test includes the whole end
                // day; MinValue stays as is.
                DateTime end = value == DateTime.MinValue ? value : value.Date.AddDays(1).AddMilliseconds(-1);
                if (end == selectionEnd) return;
                selectionEnd = end;
                OnSelectionChanged(EventArgs.Empty);
            }
        }

        /// <summary>The date the owner last showed; kept for it between views.</summary>
        public DateTime LastViewDate { get; set; }

        public MonthViewSelection SelectionMode { get; set; }
        public DayOfWeek FirstDayOfWeek { get; set; }
        public int MaxSelectionCount { get; set; }
        public Padding ItemPadding { get; set; }
        public Color ArrowsColor { get; set; }
        public Color ArrowsSelectedColor { get; set; }
        public Color DayBackgroundColor { get; set; }
        public Color DayGrayedText { get; set; }
        public Color DaySelectedBackgroundColor { get; set; }
        public Color DaySelectedColor { get; set; }
        public Color DaySelectedTextColor { get; set; }
        public Color MonthTitleColor { get; set; }
        public Color MonthTitleColorInactive { get; set; }
        public Color MonthTitleTextColor { get; set; }
        public Color MonthTitleTextColorInactive { get; set; }
        public Color TodayBorderColor { get; set; }

        private DateTime FirstShownDay
        {
            // Steps back from the first of the month to the nearest FirstDayOfWeek. If the first
            // is a Friday (5) and weeks start on Sunday (0), (5 - 0 + 7) % 7 = 5 days back; with
            // Monday first it is 4. Adding 7 keeps the value before % from going negative.
            get { return month.AddDays(-(((int)month.DayOfWeek - (int)FirstDayOfWeek + 7) % 7)); }
        }

        private Size CellSize
        {
            // Seven columns across and six rows under the two strips; Math.Max keeps each at least
            // 1 so DayAt cannot divide by zero on a tiny control. A 210 by 220 control gives 30 by
            // 30 cells.
            get { return new Size(Math.Max(1, Width / 7), Math.Max(1, (Height - 2 * TitleHeight) / 6)); }
        }

        /// <summary>Where the day is drawn; empty when the shown month does not hold it.</summary>
        protected Rectangle GetDayBounds(DateTime day)
        {
            // Index in the 42-cell grid counted from FirstShownDay; 9 means row 1, column 2, so
            // with 30 by 30 cells the box starts at x 60, y 70.
            int index = (day.Date - FirstShownDay).Days;
            if (index < 0 || index >= 42) return Rectangle.Empty;
            Size cell = CellSize;
            return new Rectangle((index % 7) * cell.Width, 2 * TitleHeight + (index / 7) * cell.Height, cell.Width, cell.Height);
        }

        private DateTime? DayAt(Point p)
        {
            if (p.Y < 2 * TitleHeight) return null;
            Size cell = CellSize;
            int col = p.X / cell.Width, row = (p.Y - 2 * TitleHeight) / cell.Height;
            // Pixels left over right of the seventh column or below the sixth row by the integer
            // cell size fall outside the grid.
            if (col < 0 || col > 6 || row < 0 || row > 5) return null;
            return FirstShownDay.AddDays(row * 7 + col);
        }

        private void Select(DateTime start, DateTime end)
        {
            // Sets the fields directly, not through the setters, so the shown month does not jump
            // during a drag and SelectionChanged is raised once for both ends.
            selectionStart = start.Date;
            selectionEnd = end.Date.AddDays(1).AddMilliseconds(-1);
            Invalidate();
            OnSelectionChanged(EventArgs.Empty);
        }

        /// <summary>Selects what a click on the day selects in the present SelectionMode.</summary>
        private void SelectDay(DateTime day)
        {
            // Week takes the seven days from the FirstDayOfWeek on or before the clicked day,
            // Month the whole month of the clicked day, even a grayed day of a neighbouring month;
            // Day and One take the clicked day alone.
            switch (SelectionMode)
            {
                case MonthViewSelection.Week:
                    DateTime first = day.AddDays(-(((int)day.DayOfWeek - (int)FirstDayOfWeek + 7) % 7));
                    Select(first, first.AddDays(6));
                    break;
                case MonthViewSelection.Month:
                    DateTime firstOfMonth = new DateTime(day.Year, day.Month, 1);
                    Select(firstOfMonth, firstOfMonth.AddDays(DateTime.DaysInMonth(day.Year, day.Month) - 1));
                    break;
                default:
                    Select(day, day);
                    break;
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Y < TitleHeight)
            {
                // The outer 20 pixels at each end of the title strip act as the arrows; a click
                // between them only repaints.
                if (e.X < 20) month = month.AddMonths(-1);
                else if (e.X > Width - 20) month = month.AddMonths(1);
                Invalidate();
            }
            else if (e.Button == MouseButtons.Left)
            {
                DateTime? day = DayAt(e.Location);
                if (day.HasValue)
                {
                    dragAnchor = day.Value;
                    // Armed before SelectDay so later moves widen the range from this day.
                    dragging = SelectionMode == MonthViewSelection.Day;
                    SelectDay(day.Value);
                }
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (dragging && e.Button == MouseButtons.Left)
            {
                DateTime? day = DayAt(e.Location);
                // Keeps the span within MaxSelectionCount days counted inclusively: with 42, days
                // 41 apart pass and 42 apart do not. The second test skips a reselect only when
                // the selection is already that single day; the ends are then ordered so the
                // earlier day comes first whichever way the pointer moved.
                if (day.HasValue && Math.Abs((day.Value - dragAnchor).Days) < MaxSelectionCount &&
                    (day.Value != selectionStart.Date || day.Value != selectionEnd.Date))
                    Select(day.Value < dragAnchor ? day.Value : dragAnchor, day.Value < dragAnchor ? dragAnchor : day.Value);
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Ends any drag wherever the button is released.
            dragging = false;
            base.OnMouseUp(e);
        }

        protected virtual void OnSelectionChanged(EventArgs e)
        {
            Invalidate();
            if (SelectionChanged != null)
                SelectionChanged(this, e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            var title = new Rectangle(0, 0, Width, TitleHeight);
            using (var titleBrush = new SolidBrush(MonthTitleColor))
                g.FillRectangle(titleBrush, title);
            TextRenderer.DrawText(g, month.ToString("MMMM yyyy"), Font, title, MonthTitleTextColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            TextRenderer.DrawText(g, "<", Font, new Rectangle(0, 0, 20, TitleHeight), ArrowsColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            TextRenderer.DrawText(g, ">", Font, new Rectangle(Width - 20, 0, 20, TitleHeight), ArrowsColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            Size cell = CellSize;
            for (int i = 0; i < 7; i++)
            {
                // Each weekday header is the first two letters of the DayOfWeek name, e.g. Su,
                // starting from FirstDayOfWeek.
                string name = ((DayOfWeek)(((int)FirstDayOfWeek + i) % 7)).ToString().Substring(0, 2);
                TextRenderer.DrawText(g, name, Font, new Rectangle(i * cell.Width, TitleHeight, cell.Width, TitleHeight), DayGrayedText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
            for (int i = 0; i < 42; i++)
            {
                DateTime day = FirstShownDay.AddDays(i);
                Rectangle r = GetDayBounds(day);
                // Cells are at midnight, so comparing with selectionStart.Date and the end-of-day
                // selectionEnd includes both end days; MinValue means nothing is selected.
                bool selected = selectionStart != DateTime.MinValue && day >= selectionStart.Date && day <= selectionEnd;
                // Selected days use the selection text color, days of other months the grayed
                // color, the rest DaySelectedColor.
                Color text = selected ? DaySelectedTextColor : day.Month != month.Month ? DayGrayedText : DaySelectedColor;
                if (selected)
                    using (var b = new SolidBrush(DaySelectedBackgroundColor)) g.FillRectangle(b, r);
                else if (DayBackgroundColor != Color.Empty)
                    using (var b = new SolidBrush(DayBackgroundColor)) g.FillRectangle(b, r);
                TextRenderer.DrawText(g, day.Day.ToString(), Font, r, text, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                // The border is one pixel smaller so its right and bottom edges stay inside the
                // cell.
                if (day == DateTime.Today)
                    using (var p = new Pen(TodayBorderColor)) g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1);
            }
        }
    }
}

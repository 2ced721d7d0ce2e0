/*
 * A custom-drawn appointment control that keeps its own model of days, weeks and time slots. Each
 * property that changes the view (mode, range, preparers, time scale, highlight ranges) rebuilds
 * that model through BuildDays, which ends in LayoutItems. LayoutItems stores pixel bounds on
 * days, slots and items, and OnPaint draws only those stored bounds. The mouse handlers hit-test
 * the same bounds to select slots, move or resize items (raising ItemDatesChanged on release) and
 * create items on double click. In preparer columns an item shows only when its trimmed preparer
 * name matches a column header, ignoring case.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// Appointment calendar. calendarView 1 (daily), 2 (weekly) and 3 (preparer) show day columns
    /// cut into TimeScale slots; in the preparer modes each column is a preparer on ViewStart.
    /// calendarView 4 (monthly) shows a grid of weeks. Items are placed by date, time and
    /// preparer; a double click on an empty slot creates one, dragging moves it, dragging its top
    /// or bottom edge resizes it and the Delete key removes the selected one.
    /// </summary>
    public class Calendar : Control
    {
        /// <summary>
        /// Only Multi, Normal and Preparer change this control's layout, by turning on preparer
        /// columns; the other values behave alike here.
        /// </summary>
        public enum CalendarPreparerMode
        {
            Single,
            Weekly,
            Multi,
            ScrollColumns,
            Normal,
            Preparer
        }

        /// <summary>
        /// Chosen at mouse down from where the item was grabbed, and used by DragTo on every move.
        /// </summary>
        private enum DragKind
        {
            Move,
            ResizeStart,
            ResizeEnd
        }

        /// <summary>
        /// Pixel height of the header row, in both the column and the month layouts.
        /// </summary>
        private const int HeaderHeight = 22;
        /// <summary>
        /// Left gutter, in pixels, for the hour labels in the column views.
        /// </summary>
        private const int TimeScaleWidth = 60;
        /// <summary>
        /// Caps the column views at 42 day columns and the month view at 6 weeks.
        /// </summary>
        private const int MaxDays = 42;
        /// <summary>
        /// Each item in a month cell gets one line of this height; the first line is left for the
        /// day number.
        /// </summary>
        private const int MonthLineHeight = 16;
        /// <summary>
        /// Pixels from an item's top or bottom edge that count as a resize handle, for both the
        /// cursor and the drag kind.
        /// </summary>
        private const int ResizeGrip = 4;

        /// <summary>
        /// Fills slots outside every highlight range, and month cells outside ViewStart to ViewEnd.
        /// </summary>
        private static readonly Color OffHoursColor = Color.FromArgb(230, 237, 247);
        private static readonly Color SelectedUnitColor = Color.FromArgb(180, 205, 240);
        private static readonly Color DefaultItemColor = Color.FromArgb(200, 220, 250);
        private static readonly Color GridColor = Color.FromArgb(200, 210, 225);

        private DateTime viewStart = DateTime.Today;
        private DateTime viewEnd = DateTime.Today;
        private CalendarTimeScale timeScale = CalendarTimeScale.ThirtyMinutes;
        /// <summary>
        /// Always between -(UnitsPerDay - 1) and 0, as the TimeUnitsOffset setter clamps it.
        /// </summary>
        private int timeUnitsOffset;
        private int view = 1;
        private CalendarPreparerMode preparerMode = CalendarPreparerMode.Single;
        /// <summary>
        /// May be null; BuildDays and ColumnOf both allow for that.
        /// </summary>
        private string[] visiblePreparers;
        private CalendarHighlightRange[] highlightRanges = new CalendarHighlightRange[0];
        private readonly List<CalendarDay> days = new List<CalendarDay>();
        private readonly List<CalendarWeek> weeks = new List<CalendarWeek>();

        /// <summary>
        /// Non-null only while a left-button drag of an item is in progress.
        /// </summary>
        private CalendarItem dragItem;
        private DragKind dragKind;
        private ICalendarSelectableElement dragOrigin;
        /// <summary>
        /// Snapshot of the item's start, end and preparer at mouse down. Moves are computed from
        /// the snapshot, and OnMouseUp compares against it.
        /// </summary>
        private DateTime dragStart;
        private DateTime dragEnd;
        private string dragPreparer;
        /// <summary>
        /// True while the left button is held after pressing on an empty slot.
        /// </summary>
        private bool selecting;
        /// <summary>
        /// The last item ItemMouseHover was raised for, so the event fires once each time the
        /// pointer enters an item.
        /// </summary>
        private CalendarItem hoverItem;

        public event CalendarItemCancelEventHandler ItemCreating;
        public event CalendarItemEventHandler ItemDatesChanged;
        public event CalendarItemEventHandler ItemDeleted;
        public event CalendarItemEventHandler ItemDoubleClick;
        public event CalendarItemEventHandler ItemMouseHover;

        /// <summary>
        /// BuildDays runs here so Days and the slots exist before any property is set.
        /// </summary>
        public Calendar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw |
                     ControlStyles.UserPaint | ControlStyles.Selectable, true);
            BackColor = Color.White;
            Items = new CalendarItemCollection(this);
            AllowDragDrop = true;
            AllowNew = true;
            prepsInView = 1;
            BuildDays();
        }

        public bool AllowDragDrop { get; set; }
        public bool AllowNew { get; set; }

        /// <summary>1 daily, 2 weekly, 3 preparer, 4 monthly.</summary>
        public int calendarView
        {
            get { return view; }
            set { view = value; BuildDays(); }
        }

        public CalendarPreparerMode PreparerMode
        {
            get { return preparerMode; }
            set { preparerMode = value; BuildDays(); }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ReadOnlyCollection<CalendarDay> Days
        {
            get { return days.AsReadOnly(); }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ReadOnlyCollection<CalendarWeek> Weeks
        {
            get { return weeks.AsReadOnly(); }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CalendarItemCollection Items { get; private set; }

        public CalendarHighlightRange[] HighlightRanges
        {
            get { return highlightRanges; }
            // Null becomes an empty array, so BuildDays can call Any on it safely.
            set { highlightRanges = value ?? new CalendarHighlightRange[0]; BuildDays(); }
        }

        public DateTime HScrollStart { get; set; }
        public DateTime HScrollEnd { get; set; }

        public DateTime ViewStart
        {
            get { return viewStart; }
            set
            {
                // Only the date part is kept. If the start moves past the end, the end follows:
                // setting the start to the 10th with the end on the 5th puts both on the 10th.
                viewStart = value.Date;
                if (viewEnd < viewStart)
                    viewEnd = viewStart;
                BuildDays();
            }
        }

        public DateTime ViewEnd
        {
            get { return viewEnd; }
            set
            {
                // The mirror of ViewStart: an end earlier than the start pulls the start back to
                // it.
                viewEnd = value.Date;
                if (viewEnd < viewStart)
                    viewStart = viewEnd;
                BuildDays();
            }
        }

        /// <summary>Where the mouse last moved over the calendar.</summary>
        public Point lastLoc { get; set; }

        /// <summary>The preparers in view: the columns in the preparer modes, else the one preparer shown.</summary>
        public string[] prepList
        {
            get { return visiblePreparers; }
            set { visiblePreparers = value; BuildDays(); }
        }

        /// <summary>Every column that can be scrolled to.</summary>
        public string[] prepListFull { get; set; }
        public int prepsInView { get; set; }
        /// <summary>
        /// Inclusive indexes into prepListFull that SetPrepListView reads; they are clamped there,
        /// not when set.
        /// </summary>
        public int scrollStart { get; set; }
        public int scrollEnd { get; set; }

        public string SelectedElementHeader { get; set; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ICalendarSelectableElement SelectedElementStart { get; set; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ICalendarSelectableElement SelectedElementEnd { get; set; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CalendarItem SelectedItem { get; private set; }

        /// <summary>Set by the owner while a create is handled, so the double click that follows opens nothing.</summary>
        public bool stopDetail { get; set; }

        public CalendarTimeScale TimeScale
        {
            get { return timeScale; }
            set { timeScale = value; BuildDays(); }
        }

        /// <summary>Minus the number of slots scrolled past the top of the day.</summary>
        public int TimeUnitsOffset
        {
            get { return timeUnitsOffset; }
            set
            {
                // Keeps the first slot at or above the top and at least one slot in view. At 30
                // minutes per slot the day has 48 slots, so the range is -47 to 0.
                timeUnitsOffset = Math.Max(-(UnitsPerDay - 1), Math.Min(0, value));
                LayoutItems();
            }
        }

        private int UnitsPerDay
        {
            // The time scale's numeric value is used as minutes per slot; 30 gives 48 slots a day.
            get { return 24 * 60 / (int)timeScale; }
        }

        private int UnitHeight
        {
            // Slot height follows the font but is never under 16 pixels.
            get { return Math.Max(Font.Height + 4, 16); }
        }

        private bool IsMonthView
        {
            get { return view == 4; }
        }

        private bool IsPreparerColumns
        {
            get
            {
                // True for view 3 in any mode, or for the three preparer modes in any view;
                // callers rule out the month view themselves.
                return view == 3 || preparerMode == CalendarPreparerMode.Multi ||
                       preparerMode == CalendarPreparerMode.Normal || preparerMode == CalendarPreparerMode.Preparer;
            }
        }

        /// <summary>
        /// Sets both ends with a single rebuild, without the knock-on clamping that setting
        /// ViewStart and ViewEnd one after the other can cause.
        /// </summary>
        public void SetViewRange(DateTime dateStart, DateTime dateEnd)
        {
            viewStart = dateStart.Date;
            viewEnd = dateEnd.Date < viewStart ? viewStart : dateEnd.Date;
            BuildDays();
        }

        /// <summary>
        /// Sets the preparers in view: prepListFull from scrollStart to scrollEnd in the preparer
        /// modes, otherwise only the given preparer.
        /// </summary>
        public void SetPrepListView(string preparer)
        {
            if (IsPreparerColumns && prepListFull != null && prepListFull.Length > 0)
            {
                // Both indexes are clamped into the array and `to` is never below `from`. With 5
                // preparers, 3 to 9 gives entries 3 and 4; 4 to 2 gives entry 4 alone.
                int from = Math.Max(0, Math.Min(scrollStart, prepListFull.Length - 1));
                int to = Math.Max(from, Math.Min(scrollEnd, prepListFull.Length - 1));
                prepList = prepListFull.Skip(from).Take(to - from + 1).ToArray();
            }
            else
            {
                // Outside the preparer modes only the given preparer is in view, and ColumnOf then
                // hides items of other preparers.
                prepList = new[] { preparer };
            }
        }

        #region Days and layout

        /// <summary>
        /// Replaces every CalendarDay, CalendarWeek and slot object, so references held from
        /// before, such as SelectedElementStart, no longer point into the rebuilt lists.
        /// </summary>
        private void BuildDays()
        {
            days.Clear();
            weeks.Clear();
            if (IsMonthView)
            {
                // Goes back to the Sunday of ViewStart's week. Weeks are added until one starts
                // after ViewEnd, up to 6.
                DateTime first = viewStart.AddDays(-(int)viewStart.DayOfWeek);
                for (DateTime w = first; w <= viewEnd && weeks.Count < MaxDays / 7; w = w.AddDays(7))
                    weeks.Add(new CalendarWeek(w));
                // Days fill whole weeks, including days outside the range, which PaintMonth
                // shades.
                for (int i = 0; i < weeks.Count * 7; i++)
                {
                    DateTime d = first.AddDays(i);
                    days.Add(new CalendarDay(this, d, i, d.ToShortDateString()));
                }
            }
            else
            {
                if (IsPreparerColumns)
                {
                    // With no preparers set there is still one column, with an empty header.
                    string[] preps = visiblePreparers != null && visiblePreparers.Length > 0 ? visiblePreparers : new[] { "" };
                    for (int i = 0; i < preps.Length; i++)
                        days.Add(new CalendarDay(this, viewStart, i, preps[i] ?? ""));
                }
                else
                {
                    // One column per day, both ends included, up to 42. Monday through Friday
                    // gives 5.
                    int count = Math.Min(MaxDays, (viewEnd - viewStart).Days + 1);
                    for (int i = 0; i < count; i++)
                    {
                        DateTime d = viewStart.AddDays(i);
                        days.Add(new CalendarDay(this, d, i, d.ToString("ddd") + " " + d.ToString("M/d")));
                    }
                }
                // With no usable range every slot counts as highlighted. Ranges whose end is not
                // after their start are ignored.
                bool anyRange = highlightRanges.Any(r => r != null && r.EndTime > r.StartTime);
                foreach (CalendarDay day in days)
                {
                    var units = new CalendarTimeScaleUnit[UnitsPerDay];
                    for (int j = 0; j < units.Length; j++)
                    {
                        DateTime t = day.Date.AddMinutes(j * (int)timeScale);
                        units[j] = new CalendarTimeScaleUnit(day, j, t);
                        // A slot is highlighted when its start time is on the range's weekday and
                        // at or after its start but before its end. For a Monday 9:00–17:00 range
                        // at 30 minutes, the 16:30 slot is in and the 17:00 slot is out.
                        units[j].Highlighted = !anyRange || highlightRanges.Any(r => r != null && r.DayOfWeek == t.DayOfWeek &&
                                                                                    t.TimeOfDay >= r.StartTime && t.TimeOfDay < r.EndTime);
                    }
                    day.TimeUnits = units;
                }
            }
            LayoutItems();
        }

        /// <summary>
        /// The client rectangle minus visible child controls docked right or bottom, so drawing and
        /// hit testing stay clear of them.
        /// </summary>
        private Rectangle Area
        {
            get
            {
                Rectangle r = ClientRectangle;
                foreach (Control c in Controls)
                {
                    if (!c.Visible) continue;
                    if (c.Dock == DockStyle.Right) r.Width -= c.Width;
                    if (c.Dock == DockStyle.Bottom) r.Height -= c.Height;
                }
                return r;
            }
        }

        /// <summary>Works out the bounds of the days, slots and items for the present size and scroll.</summary>
        internal void LayoutItems()
        {
            // Every item's bounds are reset first, so items that fall in no column stay Empty and
            // are skipped by painting and hit tests.
            Rectangle area = Area;
            foreach (CalendarItem item in Items)
                item.Bounds = Rectangle.Empty;
            if (days.Count == 0)
            {
                Invalidate();
                return;
            }
            if (IsMonthView)
                LayoutMonth(area);
            else
                LayoutColumns(area);
            Invalidate();
        }

        private void LayoutColumns(Rectangle area)
        {
            // The gutter is taken off before dividing, so 760 pixels for 7 days gives columns 100
            // pixels wide.
            int colWidth = Math.Max(1, (area.Width - TimeScaleWidth) / days.Count);
            int unitHeight = UnitHeight;
            foreach (CalendarDay day in days)
            {
                day.Bounds = new Rectangle(area.X + TimeScaleWidth + day.Index * colWidth, area.Y, colWidth, area.Height);
                foreach (CalendarTimeScaleUnit unit in day.TimeUnits)
                    unit.Bounds = new Rectangle(day.Bounds.X, area.Y + HeaderHeight + (unit.Index + timeUnitsOffset) * unitHeight, colWidth, unitHeight);
            }
            foreach (CalendarDay day in days)
            {
                List<CalendarItem> inDay = Items.Where(i => !i.deleted && ColumnOf(i) == day).OrderBy(i => i.StartDate).ToList();
                var laneEnds = new List<DateTime>();
                var lanes = new Dictionary<CalendarItem, int>();
                foreach (CalendarItem item in inDay)
                {
                    // Each item takes the first lane whose last item ended at or before its start.
                    // For A 9–10, B 9:30–10:30 and C 10–11, A and C share lane 0 and B takes lane
                    // 1.
                    int lane = laneEnds.FindIndex(end => end <= item.StartDate);
                    if (lane < 0)
                    {
                        lane = laneEnds.Count;
                        laneEnds.Add(item.EndDate);
                    }
                    else
                    {
                        laneEnds[lane] = item.EndDate;
                    }
                    lanes[item] = lane;
                }
                // All items in a column share one lane width, set by that column's lane count,
                // inside a 3-pixel margin on each side.
                int laneWidth = Math.Max(1, (colWidth - 6) / Math.Max(1, laneEnds.Count));
                foreach (CalendarItem item in inDay)
                {
                    int top = YOf(day, item.StartDate);
                    // An item running past midnight is cut off at the end of its day column.
                    int bottom = item.EndDate.Date > day.Date ? YOf(day, day.Date.AddDays(1)) : YOf(day, item.EndDate);
                    // Keeps items at least half a slot tall, so short or zero-length items stay
                    // visible and clickable.
                    bottom = Math.Max(bottom, top + unitHeight / 2);
                    item.Bounds = new Rectangle(day.Bounds.X + 3 + lanes[item] * laneWidth, top, laneWidth - 1, bottom - top);
                }
            }
        }

        private void LayoutMonth(Rectangle area)
        {
            int cellWidth = Math.Max(1, area.Width / 7);
            int cellHeight = Math.Max(1, (area.Height - HeaderHeight) / Math.Max(1, weeks.Count));
            for (int w = 0; w < weeks.Count; w++)
                weeks[w].Bounds = new Rectangle(area.X, area.Y + HeaderHeight + w * cellHeight, cellWidth * 7, cellHeight);
            foreach (CalendarDay day in days)
            {
                // Index / 7 gives the week row and Index % 7 the weekday column.
                day.Bounds = new Rectangle(area.X + (day.Index % 7) * cellWidth, area.Y + HeaderHeight + (day.Index / 7) * cellHeight, cellWidth, cellHeight);
                int line = 1;
                foreach (CalendarItem item in Items.Where(i => !i.deleted && ColumnOf(i) == day).OrderBy(i => i.StartDate))
                {
                    item.Bounds = new Rectangle(day.Bounds.X + 2, day.Bounds.Y + line * MonthLineHeight, cellWidth - 4, MonthLineHeight - 1);
                    line++;
                }
            }
        }

        private int YOf(CalendarDay day, DateTime time)
        {
            // At 30-minute slots, 10:15 is 20.5 slots into the day. With offset -16 and 20-pixel
            // slots that is 4.5 × 20 = 90 pixels below the header.
            double units = (time - day.Date).TotalMinutes / (int)timeScale;
            return Area.Y + HeaderHeight + (int)Math.Round((units + timeUnitsOffset) * UnitHeight);
        }

        /// <summary>The day or column an item belongs in, or null when it is outside the view.</summary>
        private CalendarDay ColumnOf(CalendarItem item)
        {
            // In preparer columns an item needs both the column's date and a trimmed preparer
            // equal to the header, ignoring case.
            if (IsPreparerColumns && !IsMonthView)
                return days.FirstOrDefault(d => d.Date == item.StartDate.Date &&
                                                string.Equals(d.HeaderName, (item.preparer ?? "").Trim(), StringComparison.OrdinalIgnoreCase));
            // With one named preparer in view, items belonging to other preparers are hidden.
            if (visiblePreparers != null && visiblePreparers.Length == 1 && !string.IsNullOrEmpty(visiblePreparers[0]) &&
                !string.Equals(visiblePreparers[0].Trim(), (item.preparer ?? "").Trim(), StringComparison.OrdinalIgnoreCase))
                return null;
            return days.FirstOrDefault(d => d.Date == item.StartDate.Date);
        }

        #endregion

        #region Hit testing

        /// <summary>The item under the point, the last drawn first.</summary>
        public CalendarItem ItemAt(Point p)
        {
            // Searches backwards, so the item added last, which PaintItems draws on top, wins
            // where items overlap.
            return Items.Reverse().FirstOrDefault(i => !i.deleted && !i.Bounds.IsEmpty && i.Bounds.Contains(p));
        }

        /// <summary>The time slot (or, in the month view, the day) under the point.</summary>
        public ICalendarSelectableElement ElementAt(Point p)
        {
            // The header row hits nothing.
            if (p.Y < Area.Y + HeaderHeight)
                return null;
            if (IsMonthView)
                return days.FirstOrDefault(d => d.Bounds.Contains(p));
            // Finds the column by x alone and then the slot under the point; a point below the
            // last slot gives null.
            CalendarDay day = days.FirstOrDefault(d => p.X >= d.Bounds.Left && p.X < d.Bounds.Right);
            return day == null ? null : day.TimeUnits.FirstOrDefault(u => u.Bounds.Contains(p));
        }

        #endregion

        #region Mouse and keyboard

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Taking focus lets the Delete key reach OnKeyDown.
            Focus();
            CalendarItem item = ItemAt(e.Location);
            if (item != null)
            {
                SelectedItem = item;
                if (e.Button == MouseButtons.Left && AllowDragDrop)
                {
                    dragItem = item;
                    dragOrigin = ElementAt(e.Location);
                    dragStart = item.StartDate;
                    dragEnd = item.EndDate;
                    dragPreparer = item.preparer;
                    // Resizing applies only in the column views. With an item top at 100, a press
                    // at y 103 is a ResizeStart.
                    dragKind = IsMonthView ? DragKind.Move
                        : e.Y <= item.Bounds.Top + ResizeGrip ? DragKind.ResizeStart
                        : e.Y >= item.Bounds.Bottom - ResizeGrip ? DragKind.ResizeEnd
                        : DragKind.Move;
                }
            }
            else
            {
                SelectedItem = null;
                ICalendarSelectableElement element = ElementAt(e.Location);
                if (element != null)
                {
                    SelectedElementStart = element;
                    SelectedElementEnd = element;
                    SelectedElementHeader = element.columnHeader;
                    // Any button selects the slot, but only the left button starts extending the
                    // selection by dragging.
                    selecting = e.Button == MouseButtons.Left;
                    MarkSelection();
                }
            }
            Invalidate();
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            lastLoc = e.Location;
            if (dragItem != null && e.Button == MouseButtons.Left)
            {
                DragTo(ElementAt(e.Location));
            }
            else if (selecting && e.Button == MouseButtons.Left)
            {
                ICalendarSelectableElement element = ElementAt(e.Location);
                // The selection grows only within the column where it started.
                if (element != null && element.columnHeader == SelectedElementStart.columnHeader)
                {
                    SelectedElementEnd = element;
                    MarkSelection();
                }
            }
            else
            {
                CalendarItem item = ItemAt(e.Location);
                // Shows the resize cursor over the same edge zones that OnMouseDown treats as
                // resize handles.
                Cursor = item != null && !IsMonthView && AllowDragDrop &&
                         (e.Y <= item.Bounds.Top + ResizeGrip || e.Y >= item.Bounds.Bottom - ResizeGrip) ? Cursors.SizeNS : Cursors.Default;
                if (item != hoverItem)
                {
                    hoverItem = item;
                    if (item != null && ItemMouseHover != null)
                        ItemMouseHover(this, new CalendarItemEventArgs(item));
                }
            }
            base.OnMouseMove(e);
        }

        private void DragTo(ICalendarSelectableElement element)
        {
            if (element == null || dragOrigin == null)
                return;
            // The change runs from the slot first grabbed to the slot now under the pointer and is
            // applied to the snapshot, so moves do not add up. Grabbing at 9:00 and reaching 10:30
            // moves the item by 1:30.
            TimeSpan delta = element.Date - dragOrigin.Date;
            TimeSpan unit = IsMonthView ? TimeSpan.FromDays(1) : TimeSpan.FromMinutes((int)timeScale);
            switch (dragKind)
            {
                case DragKind.Move:
                    dragItem.StartDate = dragStart + delta;
                    dragItem.EndDate = dragEnd + delta;
                    // Dragging into another preparer's column gives the item to that preparer.
                    if (IsPreparerColumns && !IsMonthView && !string.IsNullOrEmpty(element.columnHeader))
                        dragItem.preparer = element.columnHeader;
                    break;
                case DragKind.ResizeStart:
                    // The new start must stay before the end captured at mouse down.
                    if (element.Date < dragEnd)
                        dragItem.StartDate = element.Date;
                    break;
                case DragKind.ResizeEnd:
                    // The end snaps to the bottom of the slot under the pointer: at 30 minutes,
                    // the 11:00 slot gives 11:30. It is ignored unless it falls after the start.
                    if (element.Date + unit > dragStart)
                        dragItem.EndDate = element.Date + unit;
                    break;
            }
            // Lays out again on every move, so the item follows the pointer.
            LayoutItems();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            CalendarItem moved = dragItem;
            dragItem = null;
            selecting = false;
            // Raised only when the start, end or preparer differs from the snapshot; a click
            // without movement raises nothing.
            if (moved != null && (moved.StartDate != dragStart || moved.EndDate != dragEnd || moved.preparer != dragPreparer))
                OnItemDatesChanged(new CalendarItemEventArgs(moved));
            base.OnMouseUp(e);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            CalendarItem item = ItemAt(e.Location);
            if (item == null)
            {
                ICalendarSelectableElement element = ElementAt(e.Location);
                if (element != null)
                {
                    // The new item is built even when AllowNew is false. In that case, or when a
                    // handler cancels, it is not added but is still passed to ItemDoubleClick.
                    item = NewItemForSelection(element);
                    if (AllowNew)
                    {
                        var args = new CalendarItemCancelEventArgs(item);
                        if (ItemCreating != null)
                            ItemCreating(this, args);
                        if (!args.Cancel)
                        {
                            Items.Add(item);
                            SelectedItem = item;
                        }
                    }
                }
            }
            if (item != null && ItemDoubleClick != null)
                ItemDoubleClick(this, new CalendarItemEventArgs(item));
            base.OnMouseDoubleClick(e);
        }

        /// <summary>A blank item over the selected slots (the element alone when it is not selected).</summary>
        private CalendarItem NewItemForSelection(ICalendarSelectableElement element)
        {
            DateTime start = element.Date;
            DateTime end = element.Date;
            // The selection is used only when the clicked slot is part of it. With 9:00–10:00
            // selected, a double click on 9:30 gives 9:00 to 10:30.
            if (SelectedElementStart != null && SelectedElementEnd != null && element.Selected)
            {
                start = SelectedElementStart.Date < SelectedElementEnd.Date ? SelectedElementStart.Date : SelectedElementEnd.Date;
                end = SelectedElementStart.Date < SelectedElementEnd.Date ? SelectedElementEnd.Date : SelectedElementStart.Date;
            }
            // The end is pushed out by one slot, or by one day in the month view, so a single 9:00
            // slot becomes 9:00–9:30.
            TimeSpan unit = IsMonthView ? TimeSpan.FromDays(1) : TimeSpan.FromMinutes((int)timeScale);
            return new CalendarItem(this)
            {
                StartDate = start,
                EndDate = end + unit,
                preparer = IsPreparerColumns && !IsMonthView ? element.columnHeader : ""
            };
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete && SelectedItem != null)
            {
                CalendarItem item = SelectedItem;
                // Cleared before removal, so ItemDeleted handlers find no selection.
                SelectedItem = null;
                Items.Remove(item);
                if (ItemDeleted != null)
                    ItemDeleted(this, new CalendarItemEventArgs(item));
            }
            base.OnKeyDown(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            if (!IsMonthView)
                TimeUnitsOffset += e.Delta > 0 ? 3 : -3;
            base.OnMouseWheel(e);
        }

        protected virtual void OnItemDatesChanged(CalendarItemEventArgs e)
        {
            if (ItemDatesChanged != null)
                ItemDatesChanged(this, e);
        }

        private void MarkSelection()
        {
            foreach (CalendarDay day in days)
            {
                // Days are marked as selected only in the month view.
                day.Selected = IsMonthView && SelectedElementStart == day;
                foreach (CalendarTimeScaleUnit unit in day.TimeUnits)
                {
                    DateTime a = SelectedElementStart.Date, b = SelectedElementEnd.Date;
                    // A slot is selected when it is in the starting column and between the two
                    // ends inclusive, whichever way the drag went.
                    unit.Selected = unit.columnHeader == SelectedElementStart.columnHeader &&
                                    unit.Date >= (a < b ? a : b) && unit.Date <= (a < b ? b : a);
                }
            }
            Invalidate();
        }

        #endregion

        #region Drawing

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // Every stored bound depends on the control's size.
            LayoutItems();
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            // Slot height comes from the font, so the whole layout changes with it.
            LayoutItems();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            Rectangle area = Area;
            // Clipping to Area keeps painting off the docked child controls.
            g.SetClip(area);
            if (IsMonthView)
                PaintMonth(g, area);
            else
                PaintColumns(g, area);
            // Items are painted last, over the grid, in collection order; this is the order ItemAt
            // reverses.
            PaintItems(g, area);
        }

        private void PaintColumns(Graphics g, Rectangle area)
        {
            using (var gridPen = new Pen(GridColor))
            using (var textBrush = new SolidBrush(ForeColor))
            using (var offBrush = new SolidBrush(OffHoursColor))
            using (var selBrush = new SolidBrush(SelectedUnitColor))
            {
                // At 15-minute slots there are 4 slots an hour, so a time label is drawn every
                // fourth slot, in the gutter beside the first column.
                int unitsPerHour = 60 / (int)timeScale;
                foreach (CalendarDay day in days)
                {
                    foreach (CalendarTimeScaleUnit unit in day.TimeUnits)
                    {
                        // Skips slots scrolled above the header or below the visible area.
                        if (unit.Bounds.Bottom < area.Y + HeaderHeight || unit.Bounds.Top > area.Bottom) continue;
                        // The selection colour wins over the off-hours shading.
                        if (unit.Selected) g.FillRectangle(selBrush, unit.Bounds);
                        else if (!unit.Highlighted) g.FillRectangle(offBrush, unit.Bounds);
                        g.DrawLine(gridPen, unit.Bounds.Left, unit.Bounds.Top, unit.Bounds.Right, unit.Bounds.Top);
                        if (day.Index == 0 && unit.Index % unitsPerHour == 0)
                            g.DrawString(unit.Date.ToShortTimeString(), Font, textBrush, area.X + 2, unit.Bounds.Top + 1);
                    }
                    g.DrawLine(gridPen, day.Bounds.Left, area.Y, day.Bounds.Left, area.Bottom);
                }
                // The header is painted after the slots, so slots scrolled up behind it are
                // covered.
                var header = new Rectangle(area.X, area.Y, area.Width, HeaderHeight);
                g.FillRectangle(SystemBrushes.Control, header);
                foreach (CalendarDay day in days)
                {
                    var r = new Rectangle(day.Bounds.X, area.Y, day.Bounds.Width, HeaderHeight);
                    g.DrawRectangle(gridPen, r);
                    TextRenderer.DrawText(g, day.HeaderName, Font, r, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                }
            }
        }

        private void PaintMonth(Graphics g, Rectangle area)
        {
            using (var gridPen = new Pen(GridColor))
            using (var offBrush = new SolidBrush(OffHoursColor))
            using (var selBrush = new SolidBrush(SelectedUnitColor))
            {
                int cellWidth = Math.Max(1, area.Width / 7);
                for (int i = 0; i < 7; i++)
                {
                    var r = new Rectangle(area.X + i * cellWidth, area.Y, cellWidth, HeaderHeight);
                    g.FillRectangle(SystemBrushes.Control, r);
                    // Casting 0 to 6 to DayOfWeek starts the row on Sunday, matching the week
                    // start used by BuildDays.
                    TextRenderer.DrawText(g, ((DayOfWeek)i).ToString(), Font, r, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
                }
                foreach (CalendarDay day in days)
                {
                    if (day.Selected) g.FillRectangle(selBrush, day.Bounds);
                    else if (day.Date < viewStart || day.Date > viewEnd) g.FillRectangle(offBrush, day.Bounds);
                    g.DrawRectangle(gridPen, day.Bounds);
                    TextRenderer.DrawText(g, day.Date.Day.ToString(), Font, new Point(day.Bounds.X + 2, day.Bounds.Y + 1),
                                          day.Date == DateTime.Today ? Color.Maroon : ForeColor);
                }
            }
        }

        private void PaintItems(Graphics g, Rectangle area)
        {
            foreach (CalendarItem item in Items)
            {
                if (item.deleted || item.Bounds.IsEmpty) continue;
                // A colour whose ARGB is 0, as the default Color value is, falls back to the
                // default fill.
                Color fill = item.appointmentColor.ToArgb() == 0 ? DefaultItemColor : item.appointmentColor;
                using (var brush = new SolidBrush(fill))
                    g.FillRectangle(brush, item.Bounds);
                g.DrawRectangle(item == SelectedItem ? Pens.Black : Pens.SteelBlue, item.Bounds);
                // White text on fills darker than 0.45 brightness, black text on the rest.
                Color text = fill.GetBrightness() < 0.45f ? Color.White : Color.Black;
                TextRenderer.DrawText(g, item.Text ?? "", Font, item.Bounds, text, TextFormatFlags.WordBreak | TextFormatFlags.EndEllipsis);
            }
        }

        #endregion
    }
}

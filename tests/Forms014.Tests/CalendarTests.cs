/*
 * Exercises the Calendar control and MonthView in memory, with no window shown. Items built from
 * CYAppointment records are added, and their computed Bounds are checked against the day columns
 * and time units of the week, preparer and month layouts. TestCalendar and TestMonthView expose
 * the protected mouse and key handlers, so tests can click, drag, double-click and press Delete at
 * points read from the layout. Size, calendarView and the view range are therefore set before
 * items are added or points are taken. Most dates are offsets from one fixed Monday.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.Calendar;
using Xunit;

public class CalendarTests
{
    /// <summary>
    /// A fixed Monday: the week view's Days[0] is this date, so AddDays(n) lands in column n.
    /// </summary>
    private static readonly DateTime Monday = new DateTime(2019, 3, 4);

    private class TestCalendar : Calendar
    {
        /// <summary>
        /// Synthetic left-button events at a point; Drag sends a move with a click count of 0 while
        /// the button is held.
        /// </summary>
        public void Down(Point p) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
        public void Drag(Point p) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, p.X, p.Y, 0)); }
        public void Up(Point p) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
        public void Key(Keys key) { OnKeyDown(new KeyEventArgs(key)); }

        /// <summary>
        /// A press and release are handled at the point before OnMouseDoubleClick, so the control
        /// has already reacted to the click when the double-click arrives.
        /// </summary>
        public void DoubleClickAt(Point p)
        {
            Down(p);
            Up(p);
            OnMouseDoubleClick(new MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0));
        }
    }

    private class TestMonthView : MonthView
    {
        public void ClickDay(DateTime day)
        {
            // Clicks the centre of the day's cell as MonthView lays it out, so the resulting
            // selection follows the current SelectionMode.
            Point p = Center(GetDayBounds(day));
            OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
            OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
        }
    }

    private static Point Center(Rectangle r)
    {
        return new Point(r.X + r.Width / 2, r.Y + r.Height / 2);
    }

    /// <summary>
    /// A one-hour appointment by default; across tests only the preparer and start vary.
    /// </summary>
    private static CalendarItem Item(Calendar c, string preparer, DateTime start, int minutes = 60)
    {
        return new CalendarItem(c, new CYAppointment { preparer = preparer, firstName = "Ann", lastName = "Lee", start = start, end = start.AddMinutes(minutes) });
    }

    private static TestCalendar WeekCalendar()
    {
        // calendarView 2 in Weekly preparer mode, with a seven-day range and preparer P1, is the
        // layout the week tests read Days and TimeUnits from.
        var c = new TestCalendar { Size = new Size(760, 1200), calendarView = 2, PreparerMode = Calendar.CalendarPreparerMode.Weekly };
        c.SetViewRange(Monday, Monday.AddDays(6));
        c.SetPrepListView("P1");
        return c;
    }

    private static TestCalendar PreparerCalendar()
    {
        // calendarView 3 in Multi mode gives each preparer a column. With three preparers and
        // scrollStart 0 to scrollEnd 1, the test below expects only P1 and P2 in prepList.
        var c = new TestCalendar
        {
            Size = new Size(760, 1200), calendarView = 3, PreparerMode = Calendar.CalendarPreparerMode.Multi,
            prepListFull = new[] { "P1", "P2", "P3" }, scrollStart = 0, scrollEnd = 1
        };
        c.ViewStart = Monday;
        c.SetPrepListView("P1");
        return c;
    }

    [Fact]
    public void WeekView_PlacesItemsByDayAndTime_ForThePreparerShown()
    {
        TestCalendar c = WeekCalendar();
        CalendarItem wednesday = Item(c, "P1", Monday.AddDays(2).AddHours(10));
        CalendarItem otherPreparer = Item(c, "P2", Monday.AddDays(2).AddHours(10));
        CalendarItem nextWeek = Item(c, "P1", Monday.AddDays(8).AddHours(10));
        c.Items.Add(wednesday);
        c.Items.Add(otherPreparer);
        c.Items.Add(nextWeek);

        Assert.Equal(7, c.Days.Count);
        CalendarDay day = c.Days[2];
        Assert.Equal(Monday.AddDays(2), day.Date);
        Assert.True(day.Bounds.Left <= wednesday.Bounds.Left && wednesday.Bounds.Right <= day.Bounds.Right);
        // Time units are 30 minutes counted from midnight: 10:00 is unit 10 × 2 = 20, and the
        // 11:00 end is the top of unit 22.
        Assert.Equal(day.TimeUnits[20].Bounds.Top, wednesday.Bounds.Top);
        Assert.Equal(day.TimeUnits[22].Bounds.Top, wednesday.Bounds.Bottom);
        // An item for a preparer other than the one shown, or dated outside the view range, is not
        // laid out and keeps empty Bounds.
        Assert.True(otherPreparer.Bounds.IsEmpty);
        Assert.True(nextWeek.Bounds.IsEmpty);

        // With a negative TimeUnitsOffset the item stays aligned with unit 20, and unit 4 sits
        // four unit heights below the first day's unit 0.
        c.TimeUnitsOffset = -4;
        Assert.Equal(day.TimeUnits[20].Bounds.Top, wednesday.Bounds.Top);
        Assert.Equal(day.TimeUnits[4].Bounds.Top, c.Days[0].TimeUnits[0].Bounds.Top + 4 * day.TimeUnits[0].Bounds.Height);
    }

    [Fact]
    public void PreparerView_PlacesItemsInTheirPreparersColumn()
    {
        TestCalendar c = PreparerCalendar();
        // The preparer is written as lower-case p2 but is expected in the P2 column. P3 lies
        // beyond the two visible columns, and the Tuesday item is not on the day shown.
        CalendarItem p2 = Item(c, "p2", Monday.AddHours(9));
        CalendarItem p3 = Item(c, "P3", Monday.AddHours(9));
        CalendarItem p1Tuesday = Item(c, "P1", Monday.AddDays(1).AddHours(9));
        c.Items.Add(p2);
        c.Items.Add(p3);
        c.Items.Add(p1Tuesday);

        Assert.Equal(new[] { "P1", "P2" }, c.prepList);
        Assert.Equal("P2", c.Days[1].HeaderName);
        Assert.True(c.Days[1].Bounds.Left <= p2.Bounds.Left && p2.Bounds.Right <= c.Days[1].Bounds.Right);
        // 9:00 is unit 9 × 2 = 18.
        Assert.Equal(c.Days[1].TimeUnits[18].Bounds.Top, p2.Bounds.Top);
        Assert.True(p3.Bounds.IsEmpty);
        Assert.True(p1Tuesday.Bounds.IsEmpty);
    }

    [Fact]
    public void MonthView_ListsItemsInTheirDayCellInTimeOrder()
    {
        // calendarView 4 is the month layout. The March range fills six week rows that start on
        // Sunday 24 February, the Sunday on or before Friday 1 March.
        var c = new TestCalendar { Size = new Size(700, 600), calendarView = 4 };
        c.SetViewRange(new DateTime(2019, 3, 1), new DateTime(2019, 3, 31));
        c.SetPrepListView("P1");
        CalendarItem ten = Item(c, "P1", new DateTime(2019, 3, 13, 10, 0, 0));
        CalendarItem nine = Item(c, "P1", new DateTime(2019, 3, 13, 9, 0, 0));
        CalendarItem april = Item(c, "P1", new DateTime(2019, 4, 20, 9, 0, 0));
        c.Items.Add(ten);
        c.Items.Add(nine);
        c.Items.Add(april);

        Assert.Equal(6, c.Weeks.Count);
        Assert.Equal(new DateTime(2019, 2, 24), c.Weeks[0].StartDate);
        CalendarDay cell = c.Days.Single(d => d.Date == new DateTime(2019, 3, 13));
        Assert.True(cell.Bounds.Contains(ten.Bounds) && cell.Bounds.Contains(nine.Bounds));
        // Items in one cell are ordered by start time, not by insertion order: nine was added
        // after ten but is drawn above it.
        Assert.True(nine.Bounds.Top < ten.Bounds.Top);
        Assert.True(april.Bounds.IsEmpty);
    }

    [Fact]
    public void DoubleClickOnEmptySlot_RaisesItemCreatingThenItemDoubleClick()
    {
        TestCalendar c = PreparerCalendar();
        CalendarItem creating = null, doubleClicked = null;
        // Setting Cancel in ItemCreating keeps the new item out of Items, yet ItemDoubleClick
        // still receives that same item.
        c.ItemCreating += (s, e) => { creating = e.Item; e.Cancel = true; };
        c.ItemDoubleClick += (s, e) => doubleClicked = e.Item;

        // Unit 28 of column 1 is 14:00 for preparer P2, so the created item spans one 30-minute
        // unit, 14:00 to 14:30.
        c.DoubleClickAt(Center(c.Days[1].TimeUnits[28].Bounds));

        Assert.Equal(Monday.AddHours(14), creating.StartDate);
        Assert.Equal(Monday.AddHours(14.5), creating.EndDate);
        Assert.Equal("P2", creating.preparer);
        Assert.Same(creating, doubleClicked);
        Assert.Empty(c.Items);

        // Not cancelled: the new item is added. AllowNew off: no ItemCreating, only the double click.
        c.ItemCreating += (s, e) => e.Cancel = false;
        // Handlers run in the order they were added, so the second handler resets Cancel to false
        // and the item created at unit 30 (15:00) is kept.
        c.DoubleClickAt(Center(c.Days[0].TimeUnits[30].Bounds));
        Assert.Single(c.Items);
        creating = null;
        // With AllowNew off no item is created; the double-click hands over a blank item dated at
        // unit 40, which is 20:00, with empty Text.
        c.AllowNew = false;
        c.DoubleClickAt(Center(c.Days[0].TimeUnits[40].Bounds));
        Assert.Null(creating);
        Assert.Equal(Monday.AddHours(20), doubleClicked.Date);
        Assert.Equal("", doubleClicked.Text);
    }

    [Fact]
    public void DoubleClickOnItem_RaisesItemDoubleClickWithIt()
    {
        TestCalendar c = WeekCalendar();
        CalendarItem item = Item(c, "P1", Monday.AddHours(9));
        c.Items.Add(item);
        CalendarItem creating = null, doubleClicked = null;
        c.ItemCreating += (s, e) => creating = e.Item;
        c.ItemDoubleClick += (s, e) => doubleClicked = e.Item;

        // Double-clicking an existing item raises ItemDoubleClick with that item and no
        // ItemCreating.
        c.DoubleClickAt(Center(item.Bounds));

        Assert.Same(item, doubleClicked);
        Assert.Null(creating);
    }

    [Fact]
    public void DraggingAnItem_MovesItAndRaisesItemDatesChanged()
    {
        TestCalendar c = WeekCalendar();
        CalendarItem item = Item(c, "P1", Monday.AddDays(2).AddHours(10));
        c.Items.Add(item);
        CalendarItem changed = null;
        c.ItemDatesChanged += (s, e) => changed = e.Item;

        // With AllowDragDrop off, the same gesture leaves the dates unchanged and raises no
        // ItemDatesChanged.
        c.AllowDragDrop = false;
        c.Down(Center(item.Bounds));
        c.Drag(Center(c.Days[3].TimeUnits[23].Bounds));
        c.Up(Center(c.Days[3].TimeUnits[23].Bounds));
        Assert.Null(changed);
        Assert.Equal(Monday.AddDays(2).AddHours(10), item.StartDate);

        c.AllowDragDrop = true;
        // The item is grabbed at its centre and dropped on unit 23 of the next column; as
        // asserted, it moves one day and one hour and keeps its one-hour length.
        Point target = Center(c.Days[3].TimeUnits[23].Bounds);
        c.Down(Center(item.Bounds));
        c.Drag(target);
        c.Up(target);

        Assert.Same(item, changed);
        Assert.Equal(Monday.AddDays(3).AddHours(11), item.StartDate);
        Assert.Equal(Monday.AddDays(3).AddHours(12), item.EndDate);
        Assert.True(c.Days[3].Bounds.Left <= item.Bounds.Left && item.Bounds.Right <= c.Days[3].Bounds.Right);
    }

    [Fact]
    public void DraggingTheBottomEdge_ResizesTheItem()
    {
        TestCalendar c = WeekCalendar();
        CalendarItem item = Item(c, "P1", Monday.AddHours(10));
        c.Items.Add(item);
        CalendarItem changed = null;
        c.ItemDatesChanged += (s, e) => changed = e.Item;

        // A point 2 pixels above the bottom edge starts a resize instead of a move. Dropping on
        // unit 25 (12:30 to 13:00) keeps the 10:00 start and sets the end to 13:00, the end of
        // that unit.
        var edge = new Point(item.Bounds.X + 5, item.Bounds.Bottom - 2);
        Point target = Center(c.Days[0].TimeUnits[25].Bounds);
        c.Down(edge);
        c.Drag(target);
        c.Up(target);

        Assert.Same(item, changed);
        Assert.Equal(Monday.AddHours(10), item.StartDate);
        Assert.Equal(Monday.AddHours(13), item.EndDate);
    }

    [Fact]
    public void DeleteKey_RemovesTheSelectedItemAndRaisesItemDeleted()
    {
        TestCalendar c = WeekCalendar();
        CalendarItem item = Item(c, "P1", Monday.AddHours(10));
        c.Items.Add(item);
        CalendarItem deleted = null;
        c.ItemDeleted += (s, e) => deleted = e.Item;

        // Delete with nothing selected removes nothing; the click below selects the item first.
        c.Key(Keys.Delete);
        Assert.Null(deleted);

        c.Down(Center(item.Bounds));
        c.Up(Center(item.Bounds));
        c.Key(Keys.Delete);

        Assert.Same(item, deleted);
        Assert.Empty(c.Items);
    }

    [Fact]
    public void MonthViewSelection_SetsTheCalendarRange()
    {
        // The Calendar is never sized; only its view range and Days count are checked.
        var c = new Calendar { calendarView = 2 };
        var mv = new TestMonthView { Size = new Size(220, 160), SelectionMode = MonthView.MonthViewSelection.Week };
        mv.SelectionStart = new DateTime(2019, 3, 13);
        mv.SelectionChanged += (s, e) =>
        {
            // As the scheduler's main window does.
            if (mv.SelectionEnd > mv.SelectionStart && mv.SelectionEnd - mv.SelectionStart < new TimeSpan(33, 0, 0, 0))
                c.SetViewRange(mv.SelectionStart, mv.SelectionEnd);
        };

        // In Week mode a click on Thursday 21 March selects Sunday 17 to Saturday 23, which the
        // handler passes on, giving seven days.
        mv.ClickDay(new DateTime(2019, 3, 21));
        Assert.Equal(new DateTime(2019, 3, 17), c.ViewStart);
        Assert.Equal(new DateTime(2019, 3, 23), c.ViewEnd);
        Assert.Equal(7, c.Days.Count);

        mv.SelectionMode = MonthView.MonthViewSelection.Month;
        // Month mode selects 1 to 31 March, a span within the handler's 33-day limit.
        mv.ClickDay(new DateTime(2019, 3, 21));
        Assert.Equal(new DateTime(2019, 3, 1), c.ViewStart);
        Assert.Equal(new DateTime(2019, 3, 31), c.ViewEnd);

        mv.SelectionMode = MonthView.MonthViewSelection.One;
        // One mode narrows the view to the clicked day alone.
        mv.ClickDay(new DateTime(2019, 3, 21));
        Assert.Equal(new DateTime(2019, 3, 21), c.ViewStart);
        Assert.Single(c.Days);
    }
}

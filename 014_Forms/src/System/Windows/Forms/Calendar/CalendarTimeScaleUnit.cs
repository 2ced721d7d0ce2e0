using System.Drawing;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// One slot of a day column, TimeScale minutes long.
    /// </summary>
    public class CalendarTimeScaleUnit : ICalendarSelectableElement
    {
        internal CalendarTimeScaleUnit(CalendarDay day, int index, DateTime date)
        {
            Day = day;
            Index = index;
            Date = date;
        }

        public CalendarDay Day { get; private set; }
        public int Index { get; private set; }
        public DateTime Date { get; private set; }
        public Calendar Calendar { get { return Day.Calendar; } }
        public string columnHeader { get { return Day.columnHeader; } set { Day.columnHeader = value; } }
        public Rectangle Bounds { get; internal set; }
        public bool Selected { get; internal set; }

        /// <summary>Inside one of the calendar's highlight ranges (working hours).</summary>
        public bool Highlighted { get; internal set; }

        public int CompareTo(ICalendarSelectableElement other)
        {
            return Date.CompareTo(other.Date);
        }

        /// <summary>The date, then " - " and the time of day, e.g. "3/4/2024 - 9:00 AM".</summary>
        public override string ToString()
        {
            return Date.ToShortDateString() + " - " + Date.ToShortTimeString();
        }
    }
}

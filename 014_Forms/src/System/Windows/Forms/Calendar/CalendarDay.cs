/*
 * Holds one calendar column's day, position and header text; its time units, bounds and selection
 * are set internally by the calendar.
 */
using System.Drawing;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// One column of the calendar (a day, or a preparer on one day), or one cell of the month view.
    /// </summary>
    public class CalendarDay : ICalendarSelectableElement
    {
        internal CalendarDay(Calendar calendar, DateTime date, int index, string headerName)
        {
            Calendar = calendar;
            // The time of day is dropped, so Date and CompareTo work on whole days only.
            Date = date.Date;
            Index = index;
            HeaderName = headerName;
            // columnHeader starts equal to HeaderName but can be changed publicly; HeaderName
            // stays fixed and is what ToString returns.
            columnHeader = headerName;
            // Starts as an empty array rather than null, so it can be enumerated before units are
            // assigned.
            TimeUnits = new CalendarTimeScaleUnit[0];
        }

        public Calendar Calendar { get; private set; }
        public DateTime Date { get; private set; }
        public int Index { get; private set; }
        public string HeaderName { get; private set; }
        public string columnHeader { get; set; }
        public CalendarTimeScaleUnit[] TimeUnits { get; internal set; }
        public Rectangle Bounds { get; internal set; }
        public bool Selected { get; internal set; }

        public int CompareTo(ICalendarSelectableElement other)
        {
            // Compares dates alone, so two preparer columns on the same day compare equal; other
            // must not be null.
            return Date.CompareTo(other.Date);
        }

        public override string ToString()
        {
            return HeaderName;
        }
    }
}

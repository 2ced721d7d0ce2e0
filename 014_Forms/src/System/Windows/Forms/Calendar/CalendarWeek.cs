/*
 * Holds one seven-day row of the month view: its first day with the time cut off, its last day six
 * days later, and the bounds it is drawn in.
 */
using System.Drawing;

namespace System.Windows.Forms.Calendar
{
    /// <summary>One row of the month view.</summary>
    public class CalendarWeek
    {
        internal CalendarWeek(DateTime startDate)
        {
            StartDate = startDate.Date;
        }

        public DateTime StartDate { get; private set; }
        public DateTime EndDate { get { return StartDate.AddDays(6); } }
        public Rectangle Bounds { get; internal set; }
    }
}

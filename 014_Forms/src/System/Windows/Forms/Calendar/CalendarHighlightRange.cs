namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// Working hours on one weekday; the time units inside it are drawn highlighted.
    /// </summary>
    public class CalendarHighlightRange
    {
        public DayOfWeek DayOfWeek { get; set; }
        public TimeSpan StartTime { get; set; }
        public TimeSpan EndTime { get; set; }
    }
}

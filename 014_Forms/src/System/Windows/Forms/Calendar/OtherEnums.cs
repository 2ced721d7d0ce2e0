/*
 * Declares three enums: days mode, item image alignment and time scale.
 */
namespace System.Windows.Forms.Calendar
{
    public enum CalendarDaysMode
    {
        Short,
        Expanded
    }

    public enum CalendarItemImageAlign
    {
        North,
        South,
        East,
        West
    }

    /// <summary>
    /// Each value equals its length in minutes, so casting ThirtyMinutes to int gives 30.
    /// </summary>
    public enum CalendarTimeScale
    {
        SixtyMinutes = 60,
        ThirtyMinutes = 30,
        FifteenMinutes = 15,
        TenMinutes = 10,
        SixMinutes = 6,
        FiveMinutes = 5
    }
}

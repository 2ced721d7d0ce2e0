/*
 * Adds a Calendar, a date and a settable column header to selectable elements, which can be
 * compared with each other.
 */
using System;

namespace System.Windows.Forms.Calendar
{
    public interface ICalendarSelectableElement : ISelectableElement, IComparable<ICalendarSelectableElement>
    {
        Calendar Calendar { get; }
        DateTime Date { get; }
        string columnHeader { get; set; }
    }
}

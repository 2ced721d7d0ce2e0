/*
 * Keeps the items a Calendar shows and makes the calendar lay them out again after every change.
 * Each insert, replace, remove and clear first updates the list through the base Collection and
 * only then calls LayoutItems, so the layout always sees the new contents.
 */
using System.Collections.ObjectModel;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// The items the calendar shows. Adding or removing one lays the items out again.
    /// </summary>
    public class CalendarItemCollection : Collection<CalendarItem>
    {
        private readonly Calendar calendar;

        internal CalendarItemCollection(Calendar calendar)
        {
            this.calendar = calendar;
        }

        protected override void InsertItem(int index, CalendarItem item)
        {
            base.InsertItem(index, item);
            calendar.LayoutItems();
        }

        protected override void SetItem(int index, CalendarItem item)
        {
            base.SetItem(index, item);
            calendar.LayoutItems();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            calendar.LayoutItems();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            calendar.LayoutItems();
        }
    }
}

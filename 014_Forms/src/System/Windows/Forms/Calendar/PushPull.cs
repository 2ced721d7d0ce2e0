using ExternalCalendars;
using FileHelpers;
using System.Net.Http;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// Sends one appointment to the user's external calendar (Outlook or Google) and removes it
    /// again. Both calendars are reached through the ExternalCalendars stand-in.
    /// </summary>
    public class PushPull
    {
        private const string OutlookApp = "1";
        private const string GoogleApp = "2";
        private readonly PushPullArgs args;

        public PushPull(PushPullArgs args, CalendarItem item)
        {
            this.args = args ?? new PushPullArgs();
            PreferredGoogleCalendar = this.args.googleCalendarId;
            groupApptColor = this.args.groupApptColor;
            if (item != null)
            {
                eventId = item.EventId;
                recordNumber = item.recordNumber;
                firstName = item.firstName;
                lastName = item.lastName;
                companyName = item.companyName;
            }
        }

        public string eventId { get; set; }
        public int recordNumber { get; set; }
        public string firstName { get; set; }
        public string lastName { get; set; }
        public string companyName { get; set; }
        public string PreferredGoogleCalendar { get; set; }
        public Color groupApptColor { get; set; }
        /// <summary>Start and end of an event pulled from the external calendar.</summary>
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }

        public bool UpdateOutlookAppt(CalendarItem ci)
        {
            return Push(ci, OutlookApp, Outlook());
        }

        public bool UpdateGoogleAppt(CalendarItem ci)
        {
            return Push(ci, GoogleApp, Google());
        }

        public bool DeleteOutlookAppt(string id)
        {
            return Outlook().Delete(id);
        }

        public bool DeleteGoogleAppt(string id)
        {
            return Google().Delete(id);
        }

        /// <summary>True when the calendar of app ("1" Outlook, "2" Google) still holds the event.</summary>
        public bool ApptExists(string app, string id)
        {
            return Store(app).Exists(id);
        }

        /// <summary>The events of the calendar of app, each with its id, subject (as company name) and times.</summary>
        public List<PushPull> PullAppts(string app)
        {
            var list = new List<PushPull>();
            foreach (ExternalEvent ev in Store(app).Events())
                list.Add(new PushPull(args, null) { eventId = ev.Id, companyName = ev.Subject, StartDate = ev.Start, EndDate = ev.End, recordNumber = -1 });
            return list;
        }

        private ExternalCalendarStore Store(string app)
        {
            return (app ?? "").Trim() == GoogleApp ? Google() : Outlook();
        }

        private ExternalCalendarStore Outlook()
        {
            return new ExternalCalendarStore("Outlook");
        }

        private ExternalCalendarStore Google()
        {
            return new ExternalCalendarStore("Google " + PreferredGoogleCalendar);
        }

        /// <summary>
        /// Writes the item to the calendar and links it (event id and app). False when the calendar
        /// can't be written, so the caller marks the item changed but not pushed.
        /// </summary>
        private bool Push(CalendarItem ci, string app, ExternalCalendarStore store)
        {
            try
            {
                string subject = ci.privateFlag ? "Private" : ci.AllNames;
                ci.EventId = store.Save(ci.EventId, ci.StartDate, ci.EndDate, subject, ci.googlecolorid);
                ci.EventApp = app;
                ci.exported = true;
                eventId = ci.EventId;
                return true;
            }
            catch (IOException)
            {
                return false;
            }
            catch (UnauthorizedAccessException)
            {
                return false;
            }
        }
    }

    /// <summary>
    /// Class to hold CollectionEquals comparer for deleted appointments via IEqualityComparer method.
    /// </summary>
    public class DeletedApptsComparer : System.Collections.Generic.IEqualityComparer<PushPull>
    {
        // This method tests Object x and Object y for equality in the IEqualityComparer for the Class type.
        public bool Equals(PushPull x, PushPull y)
        {
            // Two items match only by eventId, so duplicates of one event collapse to one entry
            // when this comparer is used. A null x or y throws before the ids are compared.
            return object.Equals(x.eventId, y.eventId);
        }
        /* This method gets the Hash Code for the Object obj so the CollectionEquals can use it in the IEqualityComparer
         * for the Class type.
         */
        public int GetHashCode(PushPull obj)
        {
            // Return the Hash Code for eventId property.
            return obj.eventId.GetHashCode();
        }
    }
    /// <summary>
    /// Delete Objects for Push and Pull objects.
    /// </summary>
    public class DeleteObjects
    {
        /// <summary>
        /// Event id of the item to delete, the same key DeletedApptsComparer matches on.
        /// </summary>
        public string eventid { get; set; }
        public int recordnumber { get; set; }
    }
    /// <summary>
    /// Arguments for pushing or pulling appointments.
    /// </summary>
    public class PushPullArgs
    {
        /// <summary>
        /// Direction and product are plain ints, so no range is checked here; readers must reject
        /// unknown values.
        /// </summary>
        public int direction;
        public int product;
        public string location;
        public string userName;
        /// <summary>
        /// Password is held as plain text for as long as this object lives.
        /// </summary>
        public string password;
        public string loggedInUser;
        public string googleCalendarId;
        /// <summary>
        /// FileInfo only names the file; it may not exist when read.
        /// </summary>
        public FileInfo colorsFile;
        public int nameOrder;
        public Color groupApptColor;
    }
}

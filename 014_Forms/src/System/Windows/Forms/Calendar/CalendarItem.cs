/*
 * Wraps one appointment record for display. The full constructor copies every record field into
 * properties and sets the drawn text from the names. GetAppointment builds a new record from the
 * current property values, so edits made on the item carry back. DeleteAppts and IgnoreAppts
 * change the deleted flag or the external-calendar link fields that GetAppointment then writes
 * out.
 */
using System.Linq;
using System.Drawing;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// One appointment on the calendar. It carries every field of its CYAppointment record and
    /// gives the record back, with any changes, through GetAppointment.
    /// </summary>
    public class CalendarItem
    {
        /// <summary>A blank item, as made for an empty time slot.</summary>
        public CalendarItem(Calendar calendar)
        {
            // A blank item leaves every other property at its default: null strings, false flags,
            // zero numbers, DateTime.MinValue dates and Color.Empty.
            Calendar = calendar;
            Text = "";
        }

        /// <summary>
        /// The chained constructor first sets Calendar and an empty Text; Text is overwritten at
        /// the end once the names are known.
        /// </summary>
        public CalendarItem(Calendar calendar, CYAppointment appointment) : this(calendar)
        {
            // Most fields copy under the same name; a few are renamed, such as ssn to SSN, zip to
            // ZIP, start to StartDate and GoogleColorId to googlecolorid.
            preparer = appointment.preparer;
            apptType = appointment.apptType;
            firstName = appointment.firstName;
            lastName = appointment.lastName;
            companyName = appointment.companyName;
            clientStat = appointment.clientStat;
            SSN = appointment.ssn;
            phoneDay = appointment.phoneDay;
            EXTDay = appointment.extDay;
            phoneEve = appointment.phoneEve;
            EXTEve = appointment.extEve;
            phoneCell = appointment.phoneCell;
            comment = appointment.comment;
            street = appointment.street;
            city = appointment.city;
            st = appointment.st;
            ZIP = appointment.zip;
            email = appointment.email;
            groupGUID = appointment.groupGUID;
            privateFlag = appointment.privateFlag;
            reminder = appointment.reminder;
            batch = appointment.batch;
            imported = appointment.imported;
            exported = appointment.exported;
            groupFlag = appointment.groupFlag;
            deleted = appointment.deleted;
            recordNumber = appointment.recordNumber;
            recurrenceGUID = appointment.recurrenceGUID;
            recurrenceType = appointment.recurrenceType;
            weekDays = appointment.weekDays;
            weekOfMonth = appointment.weekOfMonth;
            recurrenceEnd = appointment.recurrenceEnd;
            StartDate = appointment.start;
            EndDate = appointment.end;
            showedUp = appointment.showedUp;
            changedButNotPushed = appointment.changedButNotPushed;
            // The record stores the colour as a packed ARGB int; GetAppointment turns it back with
            // ToArgb, so the int comes back unchanged.
            appointmentColor = Color.FromArgb(appointment.AppointmentColor);
            crtByName = appointment.crtByName;
            EventId = appointment.eventId;
            EventApp = appointment.eventApp;
            googlecolorid = appointment.GoogleColorId;
            // This must come after the name fields are copied, since AllNames reads them; Text is
            // a snapshot and does not follow later name changes.
            Text = AllNames;
        }

        public Calendar Calendar { get; private set; }

        public string preparer { get; set; }
        public string apptType { get; set; }
        public string firstName { get; set; }
        public string lastName { get; set; }
        public string companyName { get; set; }
        public string clientStat { get; set; }
        public string SSN { get; set; }
        public string phoneDay { get; set; }
        public string EXTDay { get; set; }
        public string phoneEve { get; set; }
        public string EXTEve { get; set; }
        public string phoneCell { get; set; }
        public string comment { get; set; }
        public string street { get; set; }
        public string city { get; set; }
        public string st { get; set; }
        public string ZIP { get; set; }
        public string email { get; set; }
        public string groupGUID { get; set; }
        public bool privateFlag { get; set; }
        public bool reminder { get; set; }
        public bool batch { get; set; }
        public bool imported { get; set; }
        public bool exported { get; set; }
        public bool groupFlag { get; set; }
        public bool deleted { get; set; }
        public int recordNumber { get; set; }
        public string recurrenceGUID { get; set; }
        public string recurrenceType { get; set; }
        public int weekDays { get; set; }
        public int weekOfMonth { get; set; }
        public DateTime recurrenceEnd { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public string showedUp { get; set; }
        public bool changedButNotPushed { get; set; }
        public Color appointmentColor { get; set; }
        public string crtByName { get; set; }
        public string EventId { get; set; }
        public string EventApp { get; set; }
        public string googlecolorid { get; set; }

        /// <summary>The text drawn on the calendar; empty for a blank slot.</summary>
        public string Text { get; set; }

        /// <summary>Where the item was last drawn; empty when it is outside the view.</summary>
        public Rectangle Bounds { get; internal set; }

        public DateTime Date
        {
            // Unlike CalendarDay.Date, this keeps the time of day.
            get { return StartDate; }
        }

        /// <summary>Group members share their start, so this is the start of the occurrence.</summary>
        public DateTime groupStartDate
        {
            get { return StartDate; }
        }

        public string AllNames
        {
            get
            {
                // Blank or whitespace parts are skipped and the rest trimmed: firstName " X ",
                // lastName null and companyName "Co" give "X Co"; all blank gives "".
                return string.Join(" ", new[] { firstName, lastName, companyName }
                    .Where(s => !string.IsNullOrWhiteSpace(s)).Select(s => s.Trim()));
            }
        }

        /// <summary>True when the item starts on a day the calendar shows.</summary>
        public bool IsOnViewDateRange
        {
            get
            {
                // Only the start date is tested, on whole days: an item starting at any hour of
                // the ViewEnd day counts, while one starting before ViewStart and running into the
                // view does not. With no Calendar the result is false.
                return Calendar != null && StartDate.Date >= Calendar.ViewStart.Date && StartDate.Date <= Calendar.ViewEnd.Date;
            }
        }

        public CYAppointment GetAppointment()
        {
            // A new record is made on each call, mirroring the full constructor field for field,
            // so a field added to one must be added to the other to survive the round trip; Text,
            // Bounds and Calendar are not carried.
            return new CYAppointment
            {
                preparer = preparer,
                apptType = apptType,
                firstName = firstName,
                lastName = lastName,
                companyName = companyName,
                clientStat = clientStat,
                ssn = SSN,
                phoneDay = phoneDay,
                extDay = EXTDay,
                phoneEve = phoneEve,
                extEve = EXTEve,
                phoneCell = phoneCell,
                comment = comment,
                street = street,
                city = city,
                st = st,
                zip = ZIP,
                email = email,
                groupGUID = groupGUID,
                privateFlag = privateFlag,
                reminder = reminder,
                batch = batch,
                imported = imported,
                exported = exported,
                groupFlag = groupFlag,
                deleted = deleted,
                recordNumber = recordNumber,
                recurrenceGUID = recurrenceGUID,
                recurrenceType = recurrenceType,
                weekDays = weekDays,
                weekOfMonth = weekOfMonth,
                recurrenceEnd = recurrenceEnd,
                start = StartDate,
                end = EndDate,
                showedUp = showedUp,
                changedButNotPushed = changedButNotPushed,
                AppointmentColor = appointmentColor.ToArgb(),
                crtByName = crtByName,
                eventId = EventId,
                eventApp = EventApp,
                GoogleColorId = googlecolorid
            };
        }

        /// <summary>The item was removed from the external calendar: remove it here too.</summary>
        public void DeleteAppts()
        {
            // Only the flag is set here; GetAppointment passes it on in the record.
            deleted = true;
        }

        /// <summary>The item was removed from the external calendar but is kept here, unlinked.</summary>
        public void IgnoreAppts()
        {
            // Clearing the event id, app and colour id unlinks the item from the external event
            // while keeping all other data.
            EventId = string.Empty;
            EventApp = string.Empty;
            googlecolorid = string.Empty;
            // Clearing exported marks the item as not sent out, in the record GetAppointment
            // returns.
            exported = false;
        }
    }
}

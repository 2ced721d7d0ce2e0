// Stand-in for the Outlook and Google calendars, which can't be had here. It keeps every pushed
// event as one tab-separated line of a local file (EXTERNAL_CALENDAR_FILE, else
// external-calendar.txt in the temp folder): calendar, event id, start, end, subject, colour id.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace ExternalCalendars
{
    public class ExternalCalendarStore
    {
        private readonly string calendar;

        /// <param name="calendar">"Outlook", or "Google" followed by the calendar id.</param>
        public ExternalCalendarStore(string calendar)
        {
            this.calendar = calendar ?? "";
        }

        public static string FilePath
        {
            get
            {
                string path = Environment.GetEnvironmentVariable("EXTERNAL_CALENDAR_FILE");
                return string.IsNullOrEmpty(path) ? Path.Combine(Path.GetTempPath(), "external-calendar.txt") : path;
            }
        }

        /// <summary>Adds the event, or replaces the one with the same id. Returns the event id.</summary>
        public string Save(string eventId, DateTime start, DateTime end, string subject, string colorId)
        {
            if (string.IsNullOrWhiteSpace(eventId))
                eventId = Guid.NewGuid().ToString("N");
            eventId = eventId.Trim();
            List<string> lines = ReadLines().Where(l => !IsEvent(l, eventId)).ToList();
            lines.Add(string.Join("\t", calendar, eventId,
                start.ToString("s", CultureInfo.InvariantCulture), end.ToString("s", CultureInfo.InvariantCulture),
                Clean(subject), Clean(colorId)));
            File.WriteAllLines(FilePath, lines);
            return eventId;
        }

        /// <summary>Removes the event; False when this calendar holds no event with that id.</summary>
        public bool Delete(string eventId)
        {
            if (string.IsNullOrWhiteSpace(eventId))
                return false;
            List<string> lines = ReadLines();
            int removed = lines.RemoveAll(l => IsEvent(l, eventId.Trim()));
            if (removed > 0)
                File.WriteAllLines(FilePath, lines);
            return removed > 0;
        }

        /// <summary>True when this calendar holds an event with that id.</summary>
        public bool Exists(string eventId)
        {
            return !string.IsNullOrWhiteSpace(eventId) && ReadLines().Any(l => IsEvent(l, eventId.Trim()));
        }

        /// <summary>The events of this calendar: id, start, end, subject and colour id.</summary>
        public List<ExternalEvent> Events()
        {
            return ReadLines().Select(l => l.Split('\t')).Where(f => f.Length > 5 && f[0] == calendar)
                .Select(f => new ExternalEvent
                {
                    Id = f[1],
                    Start = DateTime.Parse(f[2], CultureInfo.InvariantCulture),
                    End = DateTime.Parse(f[3], CultureInfo.InvariantCulture),
                    Subject = f[4],
                    ColorId = f[5]
                }).ToList();
        }

        private bool IsEvent(string line, string eventId)
        {
            string[] f = line.Split('\t');
            return f.Length > 1 && f[0] == calendar && f[1] == eventId;
        }

        private static List<string> ReadLines()
        {
            return File.Exists(FilePath) ? File.ReadAllLines(FilePath).Where(l => l.Length > 0).ToList() : new List<string>();
        }

        private static string Clean(string s)
        {
            return (s ?? "").Replace('\t', ' ').Replace('\r', ' ').Replace('\n', ' ').Trim();
        }
    }

    /// <summary>One event of an external calendar.</summary>
    public class ExternalEvent
    {
        public string Id;
        public DateTime Start;
        public DateTime End;
        public string Subject;
        public string ColorId;
    }
}

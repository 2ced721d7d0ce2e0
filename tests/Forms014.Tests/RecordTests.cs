/*
 * Round-trips the scheduler's FileHelpers records through strings: SchedulerColors lines with a
 * hex ARGB colour, and a CYAppointment taken back from a CalendarItem after its start moves. The
 * last test points EXTERNAL_CALENDAR_FILE at a temporary file and checks that PushPull writes,
 * rewrites and removes one tab-separated line per event there. Its finally block clears the
 * variable and deletes the file, so no other test sees either.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms.Calendar;
using FileHelpers;
using Xunit;

public class RecordTests
{
    [Fact]
    public void SchedulerColors_ReadAndWriteHexColours()
    {
        var engine = new FileHelperEngine<SchedulerColors>();
        // Fields are separated by |, and the colour is eight hex digits with alpha first, matching
        // Color.Gold's ARGB.
        SchedulerColors gold = engine.ReadString("Gold|FFFFD700|3\n")[0];

        Assert.Equal(Color.Gold.ToArgb(), gold.imageRgb.ToArgb());
        Assert.Equal(3, gold.imageIndex);
        Assert.Contains("Gold|FFFFD700|3", engine.WriteString(new[] { gold }));
        // FromHex reads #RRGGBB as opaque: 64, c8, 78 give 100, 200, 120. Five digits throw
        // FormatException.
        Assert.Equal(Color.FromArgb(255, 100, 200, 120), CalendarColorTable.FromHex("#64c878"));
        Assert.Throws<FormatException>(() => CalendarColorTable.FromHex("#12345"));
    }

    [Fact]
    public void CalendarItem_GivesBackItsAppointmentWithChanges()
    {
        var appt = new CYAppointment
        {
            preparer = "P1", firstName = "Ann", lastName = "Lee", companyName = "", ssn = "123456789", recordNumber = 4,
            start = new DateTime(2019, 3, 4, 9, 0, 0), end = new DateTime(2019, 3, 4, 10, 0, 0),
            AppointmentColor = Color.Gold.ToArgb(), crtByName = "admin", eventId = "e1", eventApp = "2"
        };
        var item = new CalendarItem(null, appt);
        Assert.Equal("Ann Lee", item.Text);
        // Moving StartDate from 9:00 to 11:00 must show in the appointment that GetAppointment
        // returns, while ssn, recordNumber, colour and the event fields pass through.
        item.StartDate = item.StartDate.AddHours(2);

        string line = new FileHelperEngine<CYAppointment>().WriteString(new[] { item.GetAppointment() });
        CYAppointment back = new FileHelperEngine<CYAppointment>().ReadString(line)[0];

        Assert.Equal(new DateTime(2019, 3, 4, 11, 0, 0), back.start);
        Assert.Equal("123456789", back.ssn);
        Assert.Equal(4, back.recordNumber);
        Assert.Equal(Color.Gold.ToArgb(), back.AppointmentColor);
        Assert.Equal("admin", back.crtByName.Trim());
        Assert.Equal("e1", back.eventId.Trim());
    }

    [Fact]
    public void PushPull_PushesUpdatesAndDeletesTheExternalEvent()
    {
        string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".txt");
        Environment.SetEnvironmentVariable("EXTERNAL_CALENDAR_FILE", file);
        try
        {
            var item = new CalendarItem(null, new CYAppointment
            {
                preparer = "P1", firstName = "Ann", lastName = "Lee", start = new DateTime(2019, 3, 4, 9, 0, 0), end = new DateTime(2019, 3, 4, 10, 0, 0)
            });
            var pp = new PushPull(new PushPullArgs { googleCalendarId = "work" }, item);

            // The first update creates the event, stores its id on both the item and pp, and sets
            // EventApp to 2. The second update rewrites that same line, so the file still holds
            // one line, now starting 10:00.
            Assert.True(pp.UpdateGoogleAppt(item));
            Assert.Equal("2", item.EventApp);
            Assert.Equal(item.EventId, pp.eventId);
            item.StartDate = item.StartDate.AddHours(1);
            Assert.True(pp.UpdateGoogleAppt(item));
            string[] lines = File.ReadAllLines(file);
            Assert.Single(lines);
            Assert.Contains(item.EventId + "\t2019-03-04T10:00:00", lines[0]);

            // DeleteOutlookAppt fails for this id. DeleteGoogleAppt removes the line, then fails
            // once the id is gone.
            Assert.False(pp.DeleteOutlookAppt(item.EventId));
            Assert.True(pp.DeleteGoogleAppt(item.EventId));
            Assert.Empty(File.ReadAllLines(file));
            Assert.False(pp.DeleteGoogleAppt(item.EventId));
        }
        finally
        {
            Environment.SetEnvironmentVariable("EXTERNAL_CALENDAR_FILE", null);
            File.Delete(file);
        }
    }
}

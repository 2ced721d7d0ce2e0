using System.Drawing;
using FileHelpers;

/// <summary>
/// One preparer's scheduler settings, the record of "&lt;user&gt;.set" (and admin.set), one
/// "|"-delimited line. LastFirst and SSLType come last and may be missing; SchedulerSettings2
/// (".set2") holds them too.
/// </summary>
[DelimitedRecord("|")]
public class SchedulerSettings
{
    [FieldNullValue(0)]
    public int ApptDuration;
    [FieldNullValue(0)]
    public int CalendarScroll;
    public string ConfirmedApptColor;
    [FieldNullValue(0)]
    public int DragDropOnOff;
    public string EmailFromName;
    public string EmailPassword;
    public string EmailPort;
    public string EmailServer;
    public string EmailSubject;
    [FieldNullValue(false)]
    public bool EmailUseSMTP;
    public string EmailUserName;
    [FieldNullValue(0)]
    public int ExportCal;
    [FieldConverter(typeof(hexcolorconvert))]
    public Color GroupAppointmentColor;
    public string PreferredGoogleCalendar;
    [FieldNullValue(false)]
    public bool PrivateDefault;
    [FieldNullValue(false)]
    public bool RemindersOnOff;
    [FieldNullValue(0)]
    public int SchedulerIncrements;
    [FieldNullValue(false)]
    public bool SendEmailShowNoScreen;
    [FieldNullValue(0)]
    public int WhichCalendar;
    [FieldNullValue(false)]
    public bool ZipCodeAuto;
    [FieldOptional]
    [FieldNullValue(0)]
    public int LastFirst;
    [FieldOptional]
    [FieldNullValue(0)]
    public int SSLType;
}

/// <summary>
/// The record of "&lt;user&gt;.set2": name order and the mail server's SSL type.
/// </summary>
[DelimitedRecord("|")]
public class SchedulerSettings2
{
    [FieldNullValue(0)]
    public int LastFirst;
    [FieldNullValue(0)]
    public int SSLType;
}

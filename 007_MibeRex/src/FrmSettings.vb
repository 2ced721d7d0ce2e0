Imports FileHelpers
Imports System.Windows.Forms.Calendar

''' <summary>
''' Setup: the logged-in preparer's scheduler settings (appointment length, time scale,
''' colours, dragging, private default, reminders, ZIP lookup, name order, external calendar,
''' e-mail), saved to &lt;user&gt;.set and &lt;user&gt;.set2 in the schedule folder. The working
''' hours open FrmScheduleSetup, the mail account EmailSetup.
''' </summary>
Public Class FrmSettings
    Private mainWindow As Form1
    ''' <summary>
    ''' Set from mainWindow.settings in Load; every edit in this form lands here, and OK's Save
    ''' writes it to the preparer's files.
    ''' </summary>
    Private settings As SchedulerSettings

    Public Sub New(ByVal pHnd As IntPtr)
        InitializeComponent()
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
    End Sub

    Private Sub FrmSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        settings = mainWindow.settings
        Text = "Setup - " & mainWindow.loggedUser
        ApptDurationCMB.Items.AddRange(Form1.ApptDurationMinutes.Select(Function(m) CObj(m & " minutes")).ToArray)
        ' The stored ApptDuration is an index into Form1.ApptDurationMinutes, not a count of
        ' minutes, so it is clamped to that list's range. For example, with six entries, a value
        ' of 9 from a settings file selects index 5 and -1 selects 0.
        ApptDurationCMB.SelectedIndex = Math.Max(0, Math.Min(settings.ApptDuration, Form1.ApptDurationMinutes.Length - 1))
        IncrementsCMB.Items.AddRange(Form1.SchedulerIncrementMinutes.Select(Function(m) CObj(m & " minutes")).ToArray)
        IncrementsCMB.SelectedIndex = Math.Max(0, Math.Min(settings.SchedulerIncrements, Form1.SchedulerIncrementMinutes.Length - 1))
        ' ExportCal is an index clamped to 0 to 2, so the combo box needs at least three items.
        ExportCalCMB.SelectedIndex = Math.Max(0, Math.Min(settings.ExportCal, 2))
        GoogleCalTXT.Text = settings.PreferredGoogleCalendar
        ' DragDropOnOff and LastFirst are integers in which any nonzero value means on; OK writes
        ' them back as 1 or 0.
        DragDropCHK.Checked = settings.DragDropOnOff <> 0
        PrivateCHK.Checked = settings.PrivateDefault
        RemindersCHK.Checked = settings.RemindersOnOff
        ZipCHK.Checked = settings.ZipCodeAuto
        NoScreenCHK.Checked = settings.SendEmailShowNoScreen
        LastFirstCHK.Checked = settings.LastFirst <> 0
        SubjectTXT.Text = settings.EmailSubject
        ' ConfirmedApptColor is stored as the text of an ARGB integer, which OK writes with
        ' ToArgb. Val reads the leading number, so text that is not numeric becomes 0, which is
        ' fully transparent black.
        ConfirmedColorBTN.BackColor = Color.FromArgb(CInt(Val(settings.ConfirmedApptColor)))
        GroupColorBTN.BackColor = settings.GroupAppointmentColor
    End Sub

    ''' <summary>
    ''' One handler serves both colour buttons. The clicked button's own BackColor holds the chosen
    ''' colour until OK reads it into the settings.
    ''' </summary>
    Private Sub ColorBTN_Click(sender As Object, e As EventArgs) Handles ConfirmedColorBTN.Click, GroupColorBTN.Click
        Dim b As Button = CType(sender, Button)
        Using cd As New ColorDialog With {.Color = b.BackColor, .FullOpen = True}
            If cd.ShowDialog(Me) = DialogResult.OK Then b.BackColor = cd.Color
        End Using
    End Sub

    Private Sub HoursBTN_Click(sender As Object, e As EventArgs) Handles HoursBTN.Click
        ' Nothing from FrmScheduleSetup is read back here.
        Dim f As New FrmScheduleSetup(mainWindow.Handle)
        f.ShowDialog(Me)
    End Sub

    ''' <summary>The mail account kept by EmailSetup becomes this preparer's mail settings.</summary>
    Private Sub EmailBTN_Click(sender As Object, e As EventArgs) Handles EmailBTN.Click
        Dim f As New EmailSetup
        f.ShowDialog(Me)
        ' These are read after EmailSetup closes, whatever its result, so they take whatever
        ' My.Settings holds at that point. They reach the .set file only if OK is pressed.
        settings.EmailUseSMTP = My.Settings.emailusesmtp
        settings.EmailServer = My.Settings.emailserver
        settings.EmailPort = My.Settings.emailport.ToString
        settings.EmailUserName = My.Settings.emailusername
        settings.EmailPassword = My.Settings.emailpassword
        settings.EmailFromName = My.Settings.emailfromName
    End Sub

    Private Sub OkBTN_Click(sender As Object, e As EventArgs) Handles OkBTN.Click
        ' Both combo boxes store their selected index; the minutes are looked up in Form1's arrays
        ' when they are needed.
        settings.ApptDuration = ApptDurationCMB.SelectedIndex
        settings.SchedulerIncrements = IncrementsCMB.SelectedIndex
        settings.ExportCal = ExportCalCMB.SelectedIndex
        settings.PreferredGoogleCalendar = GoogleCalTXT.Text.Trim
        settings.DragDropOnOff = If(DragDropCHK.Checked, 1, 0)
        settings.PrivateDefault = PrivateCHK.Checked
        settings.RemindersOnOff = RemindersCHK.Checked
        settings.ZipCodeAuto = ZipCHK.Checked
        settings.SendEmailShowNoScreen = NoScreenCHK.Checked
        settings.LastFirst = If(LastFirstCHK.Checked, 1, 0)
        ' Pipes become spaces, as in the status names of FrmEditStatus, so the stored subject
        ' holds none.
        settings.EmailSubject = SubjectTXT.Text.Replace("|", " ")
        settings.ConfirmedApptColor = ConfirmedColorBTN.BackColor.ToArgb.ToString
        settings.GroupAppointmentColor = GroupColorBTN.BackColor
        Save(mainWindow.schedDir, mainWindow.loggedUser, settings)
        ' The calendar takes the new time scale on the hour it shows, as Setup keeps its offset.
        Dim minutes As Integer = Form1.SchedulerIncrementMinutes(IncrementsCMB.SelectedIndex)
        ' TimeUnitsOffset counts units of the current scale, so it is rescaled before TimeScale
        ' changes. For example, an offset of 16 at 30 minutes (8:00) becomes 16 * 30 \ 15 = 32 at
        ' 15 minutes. Integer division rounds down, so 3 units of 10 minutes at a 60-minute scale
        ' gives 0.
        Dim offset As Integer = mainWindow.Calendar1.TimeUnitsOffset * CInt(mainWindow.Calendar1.TimeScale) \ minutes
        mainWindow.Calendar1.TimeScale = CType(minutes, CalendarTimeScale)
        mainWindow.Calendar1.TimeUnitsOffset = offset
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>Writes the preparer's settings files: &lt;user&gt;.set and &lt;user&gt;.set2.</summary>
    Public Shared Sub Save(ByVal folder As String, ByVal user As String, ByVal s As SchedulerSettings)
        ' The folder is joined by plain concatenation, so it must end with a separator. The .set
        ' file holds the whole record.
        Call New FileHelperEngine(Of SchedulerSettings)().WriteFile(folder & user & ".set", {s})
        ' The .set2 file is a separate one-record file holding only LastFirst and SSLType.
        Call New FileHelperEngine(Of SchedulerSettings2)().WriteFile(folder & user & ".set2", {New SchedulerSettings2 With {.LastFirst = s.LastFirst, .SSLType = s.SSLType}})
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class

Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar
Imports FileHelpers
Imports SchedulerBatchUpdate
Imports Xunit

Public Class FrmUpdateSettingsTests

    Private Shared Function Appt(Of T As New)(first As String, start As Date, Optional groupGUID As String = "") As T
        Dim a As New T
        ' The template is handed to ShallowCopy, which is expected to fill a. Every record gets
        ' the same preparer and type, no recurrence, and a one-hour length.
        ScheduleBatchAppointments.ShallowCopy(a, New CYAppointment With {.preparer = "P1", .apptType = "I", .firstName = first,
            .lastName = "Client", .groupGUID = groupGUID, .recurrenceGUID = "", .recurrenceEnd = New Date(2000, 1, 1),
            .start = start, .end = start.AddHours(1)})
        Return a
    End Function

    Private Shared Sub Write(Of T As Class)(file As String, ParamArray records As T())
        ' "Call New ..." lets WriteFile be invoked on a freshly built engine in one statement.
        ' Records are written in ASCII.
        Call New FileHelperEngine(Of T) With {.Encoding = Encoding.ASCII}.WriteFile(file, records)
    End Sub

    ''' <summary>Runs the program headless from the prior-year to the current-year folder for 2019; returns its exit code.</summary>
    Private Shared Function RunHeadless(py As String, cy As String) As Integer
        ' The program is expected to sit beside the test assembly.
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(FrmUpdateSettingsTests).Assembly.Location), "SchedulerUpdateSettings.exe")
        ' Both folders are quoted so that temp paths containing spaces stay single arguments. 2019
        ' is the year being run.
        Using p = Process.Start(New ProcessStartInfo(exe, $"UPDATESETTINGS ""{py}"" ""{cy}"" 2019") With {.UseShellExecute = False})
            ' The program gets 120000 ms (two minutes). If it has not exited by then, the test
            ' fails instead of hanging.
            Assert.True(p.WaitForExit(120000))
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>Runs action while each message box it shows is answered with answer; returns their texts.</summary>
    Private Shared Function MessagesAnswered(answer As DialogResult, action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread, and that still happens while a message
        ' box's modal loop is running inside action.
        Dim timer As New Timer With {.Interval = 150}
        AddHandler timer.Tick, Sub()
                                   ' Only boxes not yet answered are taken, so no text is counted
                                   ' twice. ToList copies the set before answering changes
                                   ' OpenForms.
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm" AndAlso x.DialogResult = DialogResult.None).ToList
                                       ' The message text is read from the box form's private
                                       ' field.
                                       texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       ' Setting DialogResult closes the modal box and lets the
                                       ' blocked call return.
                                       f.DialogResult = answer
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Disposing the timer stops it even if action throws.
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>With the setting TaxAppFolder at root, opens the window and presses Run Batch, answering Yes; returns the messages shown.</summary>
    Private Shared Function RunBatchIn(root As String) As List(Of String)
        ' The settings singleton is fetched by type name through reflection from the form's
        ' assembly.
        Dim settings = CType(GetType(SchedulerUpdateSettings.FrmUpdateSettings).Assembly.GetType("SchedulerUpdateSettings.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        ' This changes the setting in memory only, for the form created next.
        settings("TaxAppFolder") = root
        Using form As New SchedulerUpdateSettings.FrmUpdateSettings
            form.Show()
            ' Find searches nested containers. Single fails if the button is missing or appears
            ' more than once.
            Return MessagesAnswered(DialogResult.Yes, Sub() CType(form.Controls.Find("ButtonRunBatch", True).Single, Button).PerformClick())
        End Using
    End Function

    <Fact>
    Public Sub HeadlessUpdateSettings_ExitsWithTheNumberCarried()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' Each folder ends in "/", and file names are appended to it directly.
        Dim py = Path.Combine(root, "py") & "/", cy = Path.Combine(root, "cy") & "/"
        Directory.CreateDirectory(py)
        Directory.CreateDirectory(cy)
        Try
            ' The 2019 and 2018 records are expected to be carried into the current year, and the
            ' 2017 record is not.
            Write(py & "Appts.sch", Appt(Of PYAppointment)("Gil", New Date(2019, 2, 4, 9, 0, 0)),
                  Appt(Of PYAppointment)("Hal", New Date(2018, 6, 1, 9, 0, 0)),
                  Appt(Of PYAppointment)("Old", New Date(2017, 6, 1, 9, 0, 0)))
            ' The exit code equals the number of appointments carried, here 2.
            Assert.Equal(2, RunHeadless(py, cy))
            Assert.Equal(2, New FileHelperEngine(Of CYAppointment)().ReadFile(cy & "Appts.sch").Length)
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub HeadlessUpdateSettings_WithAMissingPriorYearFolderExitsWithThree()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim cy = Path.Combine(root, "cy") & "/"
        Directory.CreateDirectory(cy)
        Try
            ' A prior-year folder that does not exist gives exit code 3.
            Assert.Equal(3, RunHeadless(Path.Combine(root, "missing") & "/", cy))
            ' With nothing to update the run ends the same way, and waits for no one.
            Dim py = Path.Combine(root, "py") & "/"
            Directory.CreateDirectory(py)
            Write(py & "Appts.sch", Appt(Of PYAppointment)("Old", New Date(2017, 6, 1, 9, 0, 0)))
            ' A prior-year file holding only a 2017 record also gives 3. It must exit within the
            ' timeout, with no prompt left waiting.
            Assert.Equal(3, RunHeadless(py, cy))
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub LoadAllAppointments_GivesTheBatchTheCurrentYearItems()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sch")
        Try
            ' Ann's group GUID starts with a NUL character, and Bob's is an ordinary value.
            Write(file, Appt(Of CYAppointment)("Ann", New Date(2019, 3, 4, 9, 0, 0), ChrW(0) & "x"),
                  Appt(Of CYAppointment)("Bob", New Date(2019, 3, 5, 9, 0, 0), "{group}"))
            Dim batch As New ScheduleBatchAppointments With {.ItemsFile = New FileInfo(file), .MainCalItems = New List(Of CalendarItem), .Calendar1 = New Calendar()}

            Using form As New SchedulerUpdateSettings.FrmUpdateSettings
                form.LoadAllAppointments(batch)
            End Using

            ' Names are trimmed because the stored fields come back padded.
            Assert.Equal({"Ann", "Bob"}, batch.MainCalItems.Select(Function(i) i.firstName.Trim))
            ' Loading turns Ann's NUL-led group GUID into an empty string.
            Assert.Equal("", batch.MainCalItems(0).groupGUID)
            Assert.Equal("{group}", batch.MainCalItems(1).groupGUID.Trim)
            ' Each loaded item is tied to the batch's own Calendar1.
            Assert.Same(batch.Calendar1, batch.MainCalItems(1).Calendar)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub Window_OpensWithItsDefaultDatesUnderADayMonthCulture()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' en-GB reads dates day-first, which would swap day and month if the defaults were parsed
        ' from month-first text.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Using form As New SchedulerUpdateSettings.FrmUpdateSettings
                form.Show()
                ' The defaults are 16 April 2018 and 15 April 2019 whatever the culture.
                Assert.Equal(New Date(2018, 4, 16), CType(form.Controls.Find("BeginDateDTP", True).Single, DateTimePicker).Value.Date)
                Assert.Equal(New Date(2019, 4, 15), CType(form.Controls.Find("EndDateDTP", True).Single, DateTimePicker).Value.Date)
            End Using
        Finally
            ' The thread's culture is put back even if an assert fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub RunBatch_WithNoCurrentYearAppointmentsFileSaysSo()
        ' This folder is never created, so there is no current-year appointments file.
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "taxapp")
        Dim shown = RunBatchIn(root)
        ' Two boxes are shown. The first is answered Yes by RunBatchIn, and the second names the
        ' folder it looked in.
        Assert.Equal(2, shown.Count)
        Assert.Contains(root, shown(1))
    End Sub

    <Fact>
    Public Sub RunBatch_MovesAnAppointmentOffChristmas()
        Dim root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(root & "17/schedule")
        Directory.CreateDirectory(root & "19/schedule")
        Try
            ' Wednesday 26 December 2018 keeps its weekday on Wednesday 25 December 2019, which is not available.
            Write(root & "17/schedule/Appts.sch", Appt(Of CYAppointment)("Noel", New Date(2018, 12, 26, 9, 0, 0)))
            ' The current-year file exists but is empty.
            IO.File.WriteAllText(root & "19/schedule/Appts.sch", "")
            RunBatchIn(root)
            Dim moved = New FileHelperEngine(Of CYAppointment)().ReadFile(root & "19/schedule/Appts.sch").Single(Function(a) a.firstName.Trim = "Noel")
            ' The appointment lands the next day, Thursday 26 December 2019, at the same hour.
            Assert.Equal(New Date(2019, 12, 26, 9, 0, 0), moved.start)
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub LoadAllAppointments_ReportsAnUnreadableRecord()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sch")
        Try
            Write(file, Appt(Of CYAppointment)("Ann", New Date(2019, 3, 4, 9, 0, 0)), Appt(Of CYAppointment)("Bob", New Date(2019, 3, 5, 9, 0, 0)))
            ' Bob's date is rewritten as month 13, day 45, so his record cannot be read. This
            ' relies on dates being stored as MM/dd/yyyy HH:mm:ss.
            IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("03/05/2019 09:00:00", "13/45/2019 09:00:00"))
            Dim batch As New ScheduleBatchAppointments With {.ItemsFile = New FileInfo(file), .MainCalItems = New List(Of CalendarItem), .Calendar1 = New Calendar()}

            Using form As New SchedulerUpdateSettings.FrmUpdateSettings
                Dim shown = MessagesAnswered(DialogResult.OK, Sub() form.LoadAllAppointments(batch))
                ' Exactly one box appears, and it gives the bad record's position and the client's
                ' name.
                Assert.Contains("record number 2", Assert.Single(shown))
                Assert.Contains("Bob", shown(0))
            End Using
            ' The readable record is still loaded. The unreadable one is left out.
            Assert.Equal({"Ann"}, batch.MainCalItems.Select(Function(i) i.firstName.Trim))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class

Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar
Imports MibeRex
Imports Xunit

''' <summary>
''' The toolbar's windows (setup, search, client list, status, batch, export and print, push and
''' pull, reports and help), each tried from the main window. Part of SchedulerTests, so that the
''' windows of two tests never run at once.
''' </summary>
Partial Public Class SchedulerTests

    ''' <summary>
    ''' Sets the culture of the calling thread only, and it stays set for later code on that thread.
    ''' </summary>
    Private Shared Sub UsEnglish()
        ' The scheduler is written for US dates and times ("8:00 AM"), as on the machines it serves.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    ''' <summary>
    ''' The same settings instance that the Scheduler constructor changes, so a value written here
    ''' is read by forms created afterwards.
    ''' </summary>
    Private Shared Function AppSettings() As ApplicationSettingsBase
        Return CType(GetType(Form1).Assembly.GetType("MibeRex.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    End Function

    <Fact>
    Public Sub SetupSavesSettingsAndWorkingHoursForTheNextStart()
        UsEnglish()
        Using s As New Scheduler()
            ' The settings dialog's Hours button opens the schedule setup as a nested modal
            ' window, which the second branch answers; any other window gets OK.
            Scheduler.Answering(Sub(f)
                                    If TypeOf f Is FrmSettings Then
                                        Dim st = CType(f, FrmSettings)
                                        ' Index 1 of the increments list is expected to be thirty
                                        ' minutes, as checked below.
                                        st.IncrementsCMB.SelectedIndex = 1
                                        ' ExportCal stores the chosen index, which is 2 here.
                                        st.ExportCalCMB.SelectedIndex = 2
                                        st.HoursBTN.PerformClick()
                                        st.OkBTN.PerformClick()
                                    ElseIf TypeOf f Is FrmScheduleSetup Then
                                        Dim grid = Scheduler.Descendants(f).OfType(Of DataGridView).First(Function(g) g.Name = "dgPrepStandard")
                                        ' First row, start and end columns: the first listed day
                                        ' becomes 8:00 AM to 12:00 PM in the preparer's .dsh file.
                                        grid.Rows(0).Cells(1).Value = "8:00 AM"
                                        grid.Rows(0).Cells(2).Value = "12:00 PM"
                                        Scheduler.Click(f, "Save")
                                    Else
                                        Scheduler.Click(f, "OK")
                                    End If
                                End Sub, Sub() s.Main.SetupBTN.PerformClick())
            Assert.Equal(CalendarTimeScale.ThirtyMinutes, s.Main.Calendar1.TimeScale)
            ' The offset counts time units: 8 hours at 2 half hours per hour gives -16.
            Assert.Equal(-8 * 2, s.Main.Calendar1.TimeUnitsOffset) ' still 8:00 AM at the top, now in half hours
            Assert.Contains("8:00 AM", File.ReadAllText(Path.Combine(s.Folder, "jane.dsh")))
            ' Closing the window and building a new Form1 shows that the choices come back from
            ' saved settings and not from the open window.
            s.Main.Close()
            Dim again As New Form1 With {.StartArguments = {"jane", "START"}}
            again.Show()
            Scheduler.Pump()
            Assert.Equal(CalendarTimeScale.ThirtyMinutes, again.Calendar1.TimeScale)
            Assert.Equal(2, again.settings.ExportCal)
            again.Close()
            again.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub AfterATimeScaleChangeTheScrollBarMovesOnFromTheHourShown()
        Using s As New Scheduler()
            Dim bar = s.Main.VScrollBar1
            ' Setting Value does not raise Scroll, so OnScroll is called by reflection, as an
            ' arrow click would call it.
            Dim scroll = Sub(value As Integer)
                             bar.Value = value
                             GetType(ScrollBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, {New ScrollEventArgs(ScrollEventType.SmallIncrement, value)})
                         End Sub
            ' 48 quarter hours from midnight is 12:00 PM.
            scroll(12 * 4) ' 12:00 PM, in quarter hours
            Scheduler.Answering(Sub(f)
                                    Dim st = TryCast(f, FrmSettings)
                                    If st Is Nothing Then Exit Sub
                                    ' Index 2 is hours.
                                    st.IncrementsCMB.SelectedIndex = 2
                                    st.OkBTN.PerformClick()
                                End Sub, Sub() s.Main.SetupBTN.PerformClick())
            ' After the change the bar counts on from the hour shown, 12, so one step reaches 13,
            ' an offset of -13 for 1:00 PM.
            scroll(bar.Value + bar.SmallChange) ' one click on the down arrow
            Assert.Equal(-13, s.Main.Calendar1.TimeUnitsOffset) ' 1:00 PM, in hours
        End Using
    End Sub

    <Fact>
    Public Sub SearchFindsByClientAndByDateAndOpensTheAppointment()
        Using s As New Scheduler()
            Dim opened As String = Nothing
            Scheduler.Answering(Sub(f)
                                    Dim search = TryCast(f, AppointmentSearch)
                                    If search IsNot Nothing Then
                                        ' Searches by client ID alone, with no date limits.
                                        Assert.Equal({"Ann Smith"}, search.FindAppointments("123456789", Nothing, Nothing).Select(Function(i) i.AllNames))
                                        ' An empty client text with both dates set to tomorrow
                                        ' finds only the appointment on that day.
                                        Assert.Equal({"Dora Lee"}, search.FindAppointments("", Date.Today.AddDays(1), Date.Today.AddDays(1)).Select(Function(i) i.AllNames))
                                        ' Lower case still finds the appointment whose last name
                                        ' is capitalised.
                                        search.ClientTXT.Text = "jones"
                                        ' Unchecked date pickers leave the search unbounded by
                                        ' date.
                                        search.FromDTP.Checked = False
                                        search.ToDTP.Checked = False
                                        search.SearchBTN.PerformClick()
                                        search.ResultsLV.Items(0).Selected = True
                                        ' Open shows the detail dialog modally, and the other
                                        ' branch reads its first name and exits it before Close
                                        ' runs.
                                        search.OpenBTN.PerformClick()
                                        search.CloseBTN.PerformClick()
                                    ElseIf TypeOf f Is ApptDetail Then
                                        opened = CType(f, ApptDetail).FirstNameTXT.Text
                                        CType(f, ApptDetail).TBExit.PerformClick()
                                    End If
                                End Sub, Sub() s.Main.SearchBTN.PerformClick())
            Assert.Equal("Carl", opened)
        End Using
    End Sub

    <Fact>
    Public Sub ClientListFillsTheAppointmentFromTheTaxProgramsNameIndex()
        Using s As New Scheduler()
            ' The tax program's name index: name (50), return type (1), ID (4, little-endian), e-mail (50), extra (22).
            Dim ndx = Path.Combine(s.Folder, "name_ndx")
            ' BinaryWriter writes the UInteger as 4 little-endian bytes, matching the ID field, so
            ' each record is 50 + 1 + 4 + 50 + 22 = 127 bytes.
            Using w As New BinaryWriter(File.Create(ndx))
                ' One record has a blank return type and one has type C; only the first matches
                ' the search below.
                For Each c In {Tuple.Create("Sample, Client & Pat", " ", 123456789UI, "client@example.com"), Tuple.Create("Acme Corp", "C", 12345UI, "")}
                    w.Write(Text.Encoding.ASCII.GetBytes(c.Item1.PadRight(50) & c.Item2))
                    w.Write(c.Item3)
                    w.Write(Text.Encoding.ASCII.GetBytes(c.Item4.PadRight(50) & New String(" "c, 22)))
                Next
            End Using
            ' Points the program at this file through the shared settings instance.
            AppSettings()("NameIndexFile") = ndx
            Dim d As New ApptDetail(Date.Today.AddHours(13), s.Main.Handle)
            Scheduler.Answering(Sub(f)
                                    Dim list = TryCast(f, FrmClientList)
                                    If list Is Nothing Then Exit Sub
                                    ' Part of the name in lower case matches the stored name, and
                                    ' OK takes the match.
                                    list.FindTXT.Text = "samp"
                                    list.OkBTN.PerformClick()
                                End Sub, Sub() d.TBFindClient.PerformClick())
            ' From the stored name, the part before the comma becomes the last name and the next
            ' word becomes the first name.
            Assert.Equal({"123456789", "Client", "Sample", "client@example.com"}, {d.IDTXT.Text, d.FirstNameTXT.Text, d.LastNameTXT.Text, d.EmailTXT.Text})
            d.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub EditStatusRenamesTheStatusAndTheAppointmentKeepsIt()
        Using s As New Scheduler()
            ' Copied into the test folder, so the edit below does not change the program's own
            ' colours file.
            Dim colors = Path.Combine(s.Folder, "SchColors.cfg")
            File.Copy(s.Main.ColorsFile.FullName, colors)
            s.Main.ColorsFile = New FileInfo(colors)
            Dim d As New ApptDetail(s.Main.items(0), s.Main.Handle)
            d.Show()
            d.cboColor.SelectedIndex = 1
            Scheduler.Answering(Sub(f)
                                    Dim edit = TryCast(f, FrmEditStatus)
                                    If edit Is Nothing Then Exit Sub
                                    edit.StatusGrid.Rows(0).Cells(0).Value = "No-show"
                                    edit.SaveBTN.PerformClick()
                                End Sub, Sub() d.btnEditStatus.PerformClick())
            Assert.StartsWith("No-show|FFFF0000", File.ReadAllLines(colors)(1).TrimStart(ChrW(&HFEFF)))
            Assert.Equal("No-show", d.cboColor.Items(1).ToString)
            ' Renaming keeps the selection on the same status.
            Assert.Equal(1, d.cboColor.SelectedIndex)
            d.TBSaveAppt.PerformClick()
            ' The appointment saves the status colour as Color.Red's ARGB value.
            Assert.Equal(Drawing.Color.Red.ToArgb, s.OnDisk(0).AppointmentColor)
        End Using
    End Sub

    ''' <summary>The batch dialog set to today's appointments, with every day of the week available.</summary>
    Private Shared Sub TodayOnEveryWeekday(batch As FrmBatchSchedule)
        ' The range ends at 23:00 today, so all of today's appointments fall inside it.
        batch.BeginDateDTP.Value = Date.Today
        batch.EndDateDTP.Value = Date.Today.AddHours(23)
        For Each c In {batch.chkSaturday, batch.chkSunday, batch.chkMonday, batch.chkTuesday, batch.chkWednesday, batch.chkThursday, batch.chkfriday}
            c.Checked = True
        Next
    End Sub

    <Fact>
    Public Sub AdminBatchCopiesTheRangeToNextYearAndUndoRemovesIt()
        Environment.SetEnvironmentVariable("DOCUMENT_OPENER", "true")
        ' Started as admin, and both preparers' appointments are copied, as the assertion on both
        ' names shows.
        Using s As New Scheduler("admin")
            s.Main.BatchBTN.PerformClick()
            ' The batch button opens a drop-down menu rather than running anything.
            Assert.True(s.Main.BatchBTN.DropDown.Visible)
            Scheduler.Answering(Sub(f)
                                    Dim batch = TryCast(f, FrmBatchSchedule)
                                    If batch IsNot Nothing Then
                                        TodayOnEveryWeekday(batch)
                                        batch.RunBTN.PerformClick()
                                    ElseIf Not TypeOf f Is FrmProgress Then
                                        Scheduler.Click(f, "OK")
                                    End If
                                End Sub, Sub() s.Main.GenerateBatchAppointmentsToolStripMenuItem.PerformClick())
            ' Batch records carry the batch flag, and deleted ones are left out so the same query
            ' checks the undo below.
            Dim made = s.OnDisk.Where(Function(a) a.batch AndAlso Not a.deleted).ToList
            Assert.Equal({"Ann", "Carl"}, made.Select(Function(a) a.firstName).OrderBy(Function(n) n).ToArray)
            ' Next year, on the same day of the week (the default: keep the day of the week).
            Assert.All(made, Sub(a)
                                 ' A year ahead usually lands on another weekday; keeping the
                                 ' weekday moves the date by at most three days either way.
                                 Assert.Equal(Date.Today.DayOfWeek, a.start.DayOfWeek)
                                 Assert.InRange((a.start.Date - Date.Today.AddYears(1)).TotalDays, -3, 3)
                             End Sub)
            ' The batch writes a report into the schedule folder.
            Assert.True(File.Exists(Path.Combine(s.Folder, "SchBatch.html")))
            ' Confirmations that have a Yes button get Yes; other messages get OK.
            Scheduler.Answering(Sub(f) If Not (Scheduler.Descendants(f).OfType(Of Button).Any(Function(b) b.Text.Replace("&", "") = "Yes")) Then Scheduler.Click(f, "OK") Else Scheduler.Click(f, "Yes"),
                                Sub() s.Main.UndoBatchGeneratedAppointmentsToolStripMenuItem.PerformClick())
            ' After the undo, no live batch record is left.
            Assert.Empty(s.OnDisk.Where(Function(a) a.batch AndAlso Not a.deleted))
        End Using
    End Sub

    <Fact>
    Public Sub AClosedDateEnteredInTheGridIsSkippedByTheBatch()
        Environment.SetEnvironmentVariable("DOCUMENT_OPENER", "true")
        ' Next year's day on today's weekday, where the batch puts today's appointments.
        Dim closed As Date = Enumerable.Range(-3, 7).Select(Function(i) Date.Today.AddYears(1).AddDays(i)).First(Function(d) d.DayOfWeek = Date.Today.DayOfWeek)
        ' Exactly one of the seven days from three before to three after has today's weekday, so
        ' the First above always finds the day the batch would use.
        Dim entered As Exception = Nothing
        Using s As New Scheduler("admin")
            Scheduler.Answering(Sub(f)
                                    Dim batch = TryCast(f, FrmBatchSchedule)
                                    If batch IsNot Nothing Then
                                        TodayOnEveryWeekday(batch)
                                        Dim grid = batch.dgNotAvailableDates
                                        ' Making the first cell current and starting an edit gives
                                        ' a date picker as its editing control.
                                        grid.CurrentCell = grid.Rows(0).Cells(0)
                                        Try
                                            grid.BeginEdit(True)
                                            CType(grid.EditingControl, DateTimePicker).Value = closed
                                        Catch ex As Exception
                                            entered = ex ' reported below, not left in an error box that holds the dialog open
                                        End Try
                                        batch.RunBTN.PerformClick()
                                    ElseIf Not TypeOf f Is FrmProgress Then
                                        Scheduler.Click(f, "OK")
                                    End If
                                End Sub, Sub() s.Main.GenerateBatchAppointmentsToolStripMenuItem.PerformClick())
            Assert.Null(entered)
            Dim made = s.OnDisk.Where(Function(a) a.batch).ToList
            ' Both of today's appointments are still copied.
            Assert.Equal(2, made.Count)
            ' Each lands on the day after the closed date.
            Assert.All(made, Sub(a) Assert.Equal(closed.AddDays(1), a.start.Date))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheShownDayToAWorkbookAndPrintToAnHtmlReport()
        UsEnglish()
        Environment.SetEnvironmentVariable("DOCUMENT_OPENER", "true")
        Using s As New Scheduler()
            ' Files written from here on count as this test's output; Single fails if there is
            ' none or more than one.
            Dim since = Date.Now.AddSeconds(-1)
            Scheduler.Answering(Sub(f) Scheduler.Click(f, "OK"), Sub() s.Main.ExportBTN.PerformClick())
            Dim book = Directory.GetFiles(Path.GetTempPath, "*.xlsx").Where(Function(x) File.GetLastWriteTime(x) >= since).Single
            ' An .xlsx file is a zip archive, and the first worksheet's XML holds the cell text.
            Using z = IO.Compression.ZipFile.OpenRead(book)
                Using r As New StreamReader(z.GetEntry("xl/worksheets/sheet1.xml").Open)
                    Dim sheet = r.ReadToEnd
                    Assert.Contains("DAILY View for Preparer:JANE", sheet)
                    Assert.Contains("Meet with:Ann Smith From:9:00 AM until:10:00 AM.", sheet)
                End Using
            End Using
            Scheduler.Answering(Sub(f) Scheduler.Click(f, "OK"), Sub() s.Main.PrintBTN.PerformClick())
            ' Print writes exactly one new HTML file to the temporary folder.
            Dim report = Directory.GetFiles(Path.GetTempPath, "*.html").Where(Function(x) File.GetLastWriteTime(x) >= since).Single
            Assert.Contains("<td> Meet with:Ann Smith From:9:00 AM until:10:00 AM. </td>", File.ReadAllText(report))
            File.Delete(book)
            File.Delete(report)
        End Using
    End Sub

    <Fact>
    Public Sub PushPullRemoveImportedAndAnEventDeletedOutsideIsOfferedForDeletion()
        Dim calendarFile = Path.Combine(Path.GetTempPath, "extcal-" & Guid.NewGuid.ToString("N") & ".txt")
        ' The program writes and reads external calendar events through the file named here.
        Environment.SetEnvironmentVariable("EXTERNAL_CALENDAR_FILE", calendarFile)
        Using s As New Scheduler()
            ' Chooses the external calendar kind that the push writes.
            s.Main.settings.ExportCal = CYApp.OutlookApp
            Dim push As New PushAppts(s.Main.Handle)
            ' From today on, the logged-in preparer's two appointments are pushed; the other
            ' preparer's is not.
            Assert.Equal(2, push.Push(push.ApptsToPush(Date.Today)))
            ' Lines are tab-separated, and field 4 holds the title, the client's full name.
            Assert.Equal({"Ann Smith", "Dora Lee"}, File.ReadAllLines(calendarFile).Select(Function(l) l.Split(ControlChars.Tab)(4)))
            ' The push stored each event's ID on its record; the field is padded, hence Trim.
            Dim annEvent = s.OnDisk(0).eventId.Trim
            ' Outside: Ann's event is deleted and a new one added.
            Dim tomorrow = Date.Today.AddDays(1).AddHours(11).ToString("s")
            ' Drops the first record's line as if deleted elsewhere, and adds a new event: source,
            ' ID, start, end, title and an empty field.
            File.WriteAllLines(calendarFile, File.ReadAllLines(calendarFile).Where(Function(l) Not l.Contains(annEvent)).
                               Concat({"Outlook" & vbTab & "ev1" & vbTab & tomorrow & vbTab & Date.Today.AddDays(1).AddHours(12).ToString("s") & vbTab & "Dentist" & vbTab}))
            ' Only the unknown event is imported, so the count is 1.
            Assert.Equal(1, New PullAppts(s.Main.Handle).Pull(Date.Today))
            Dim pulled = s.OnDisk.Single(Function(a) a.eventId.Trim = "ev1")
            Assert.True(pulled.imported)
            ' The event's title becomes the company name.
            Assert.Equal("Dentist", pulled.companyName.Trim)
            Scheduler.Answering(Sub(f)
                                    Dim ext = TryCast(f, FrmExternalAppts)
                                    If ext Is Nothing Then Exit Sub
                                    ' The grid lists only the appointment whose event vanished;
                                    ' ticking it and clicking Delete marks it deleted.
                                    Dim grid = Scheduler.Descendants(ext).OfType(Of DataGridView).First
                                    Assert.Equal(1, grid.Rows.Count)
                                    grid.Rows(0).Cells(0).Value = True
                                    Scheduler.Click(ext, "Delete")
                                End Sub, Sub() s.Main.CheckExtCalendarUpdates(s.Main.items))
            Assert.True(s.OnDisk(0).deleted)
            ' Removing imported appointments asks first, and Yes deletes the imported one.
            Scheduler.Answering(Sub(f) Scheduler.Click(f, "Yes"), Sub() s.Main.RemoveImportedBTN.PerformClick())
            Assert.True(s.OnDisk.Single(Function(a) a.eventId.Trim = "ev1").deleted)
        End Using
        ' Cleared so later code in the process no longer uses the file.
        Environment.SetEnvironmentVariable("EXTERNAL_CALENDAR_FILE", Nothing)
        File.Delete(calendarFile)
    End Sub

    <Fact>
    Public Sub ReportsStartTheTaxProgramAndHelpOpensItsTopic()
        Dim log = Path.Combine(Path.GetTempPath, "started-" & Guid.NewGuid.ToString("N") & ".log")
        Dim helpLog = Path.Combine(Path.GetTempPath, "help-" & Guid.NewGuid.ToString("N") & ".log")
        ' These variables point the started-program and help records at the two logs read below.
        Environment.SetEnvironmentVariable("STARTED_PROGRAMS_LOG", log)
        Environment.SetEnvironmentVariable("NETTOPB_HELPLOG", helpLog)
        Using s As New Scheduler()
            s.Main.ReportsBTN.PerformClick()
            ' globalP holds the started program's process, and waiting lets it finish writing its
            ' log entry.
            s.Main.globalP.WaitForExit(20000)
            s.Main.HelpBTN.PerformClick()
        End Using
        ' A tab, a program name ending in two digits, another tab, then arguments naming the
        ' report and the login, ending in a bar.
        Assert.Matches("\tBelritec\d\d\tReports=Scheduler LOGIN=jane\|", File.ReadAllText(log))
        ' The help log begins with the topic that was opened.
        Assert.StartsWith("help 10310", File.ReadAllText(helpLog))
        File.Delete(log)
        File.Delete(helpLog)
    End Sub
End Class

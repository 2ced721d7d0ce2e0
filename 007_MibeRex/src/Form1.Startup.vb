Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Calendar
Imports FileHelpers

''' <summary>
''' The main window's start (folders, logged-in preparer from the arguments, the shared
''' appointment file and its watcher, the update timer, the preparer lists) and the helpers the
''' views, the settings and the workers call.
''' </summary>
Partial Public Class Form1

    Private Const ItemsFileName As String = "Appts.sch"
    ''' <summary>Appointment lengths in minutes, indexed by SchedulerSettings.ApptDuration.</summary>
    Friend Shared ReadOnly ApptDurationMinutes As Integer() = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}
    ''' <summary>The calendar's time scale in minutes, indexed by SchedulerSettings.SchedulerIncrements.</summary>
    Friend Shared ReadOnly SchedulerIncrementMinutes As Integer() = {15, 30, 60}
    Private rightClickItem As CalendarItem
    ''' <summary>The program's arguments, handed in by My.Application at the start.</summary>
    Public Property StartArguments As IList(Of String)

    ''' <summary>
    ''' Arguments: &lt;preparer&gt; [clientID|START], or SHUTDOWN (close once no save is running),
    ''' or UPDATE (also shut Reminder.exe down). With no argument the admin user starts.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        bOnLoad = True
        ApplicationState.Form1 = Me
        exeDir = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
        FileIO.FileSystem.CurrentDirectory = exeDir
        Dim folder As String = My.Settings.ScheduleFolder.Replace("\"c, Path.DirectorySeparatorChar)
        If Not Path.IsPathRooted(folder) Then folder = Path.Combine(exeDir, folder)
        schedDir = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        pdataPath = schedDir
        Directory.CreateDirectory(schedDir)
        ApplicationState.TaxYearSet = TaxYearOf(exeDir)

        ItemsFile = New FileInfo(schedDir & ItemsFileName)
        If Not ItemsFile.Exists Then
            File.WriteAllBytes(ItemsFile.FullName, New Byte() {})
            ItemsFile.Refresh()
        End If
        items = New List(Of CalendarItem)

        timer = New System.Timers.Timer(60000) With {.SynchronizingObject = Me}
        AddHandler timer.Elapsed, AddressOf ProcessUpdates

        Dim args As IList(Of String) = If(StartArguments, New List(Of String))
        Dim user As String = "admin"
        If args.Count > 0 AndAlso args(0).Trim <> "" Then
            If args(0) = "SHUTDOWN" OrElse args(0).ToUpper = "UPDATE" Then
                If args(0).ToUpper = "UPDATE" AndAlso isRunning("Reminder") Then
                    Process.Start(exeDir.TrimEnd("\"c) + "\Reminder.exe", "SHUTDOWN")
                End If
                ShutdownWorker.RunWorkerAsync()
            Else
                user = args(0).Trim
                If args.Count > 1 AndAlso args(1).ToUpper <> "START" Then
                    bIsSSNum = True
                    SSNum = args(1).Trim
                End If
            End If
        End If

        FillPreparerLists(user.ToLower)
        SetPreparer(user.ToLower)
        Calendar1.AllowNew = True
        MonthView1.LastViewDate = Date.Today
        TopDTP.Value = Date.Today

        FileSystemWatcher1.Path = schedDir
        FileSystemWatcher1.Filter = ItemsFileName
        FileSystemWatcher1.EnableRaisingEvents = True
        PriorSize = Size
        bOnLoad = False
    End Sub

    ''' <summary>The two-digit tax year from the program's install folder (…\taxappNN\…), else last year's.</summary>
    Private Shared Function TaxYearOf(folder As String) As String
        Dim m = Regex.Match(folder, "taxapp(\d\d)", RegexOptions.IgnoreCase)
        If m.Success Then Return m.Groups(1).Value
        Return ((Date.Today.Year - 1) Mod 100).ToString("00")
    End Function

    ''' <summary>
    ''' The preparers are those with a settings file (&lt;name&gt;.set) in the schedule folder and
    ''' those with appointments in the appointment file, plus the logged-in one; admin is none.
    ''' </summary>
    Private Sub FillPreparerLists(user As String)
        Dim names As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each f In Directory.GetFiles(schedDir, "*.set")
            names.Add(Path.GetFileNameWithoutExtension(f).ToLower)
        Next
        Try
            Dim engine As New FileHelperEngine(Of CYAppointment)
            engine.ErrorManager.ErrorMode = ErrorMode.IgnoreAndContinue
            For Each a In engine.ReadFile(ItemsFile.FullName)
                If Not a.deleted AndAlso Not String.IsNullOrWhiteSpace(a.preparer) Then names.Add(a.preparer.Trim.ToLower)
            Next
        Catch ex As IOException
        End Try
        names.Add(user)
        names.Remove("admin")
        PrepsLB.Items.Clear()
        SelectedPrepCMB.Items.Clear()
        For Each n In names
            PrepsLB.Items.Add(n, n = user)
            SelectedPrepCMB.Items.Add(n)
        Next
    End Sub

    ''' <summary>Makes name the logged-in preparer and selects it in the preparer list; admin alone may run batches.</summary>
    Private Sub SetPreparer(ByVal name As String)
        loggedUser = name.Trim.ToLower
        PrepName = loggedUser
        Dim index As Integer = -1
        For i As Integer = 0 To SelectedPrepCMB.Items.Count - 1
            If SelectedPrepCMB.Items(i).ToString.ToLower = loggedUser Then index = i
        Next
        If index >= 0 Then SelectedPrepCMB.SelectedIndex = index
        PreparerStatusBar.Text = "Preparer: " & loggedUser
        DataPathStatusBar.Text = "Data: " & schedDir
        Dim admin As Boolean = loggedUser = "admin"
        BatchBTN.Visible = admin
        BatchBTN.Enabled = admin
        Text = "MibeRex - " & loggedUser
    End Sub

    ''' <summary>True when a process of that name (without .exe) runs.</summary>
    Private Function isRunning(ByVal processName As String) As Boolean
        Return Process.GetProcessesByName(processName).Length > 0
    End Function

    ''' <summary>
    ''' Puts the appointments of the shown range and preparers (all of them when no preparer is
    ''' named) into the calendar; deleted ones stay out.
    ''' </summary>
    Public Sub PlaceItems()
        If items Is Nothing Then Exit Sub
        Dim preps As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If Calendar1.prepList IsNot Nothing Then
            For Each p In Calendar1.prepList
                If Not String.IsNullOrWhiteSpace(p) Then preps.Add(p.Trim)
            Next
        End If
        Dim viewStart As Date = Calendar1.ViewStart.Date
        Dim viewEnd As Date = Calendar1.ViewEnd.Date.AddDays(1)
        Dim shown = items.Where(Function(ci) Not ci.deleted AndAlso ci.StartDate < viewEnd AndAlso ci.EndDate >= viewStart AndAlso
                                    (preps.Count = 0 OrElse preps.Contains(If(ci.preparer, "").Trim))).ToList
        Calendar1.Items.Clear()
        For Each ci In shown
            Calendar1.Items.Add(ci)
        Next
    End Sub

    ''' <summary>
    ''' Fits the columns of the weekly and preparer views to the calendar's width; when not all
    ''' fit, the horizontal scroll bar scrolls through them.
    ''' </summary>
    Private Sub SetHScrollResize()
        If Calendar1.calendarView <> View.Weekly AndAlso Calendar1.calendarView <> View.Preparer Then Exit Sub
        Dim full As String() = If(Calendar1.prepListFull, New String() {})
        If full.Length = 0 Then Exit Sub
        Dim fit As Integer = Math.Max(1, (Calendar1.Width - 60) \ 110)
        Dim inView As Integer = Math.Min(fit, full.Length)
        Dim weekly As Boolean = Calendar1.calendarView = View.Weekly
        Calendar1.prepsInView = inView
        If inView < full.Length Then
            Calendar1.PreparerMode = If(weekly, System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.ScrollColumns, System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Normal)
        Else
            Calendar1.PreparerMode = If(weekly, System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Weekly, System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Multi)
        End If
        Calendar1.scrollStart = 0
        Calendar1.scrollEnd = inView - 1
        If weekly Then
            If Calendar1.HScrollStart = Date.MinValue Then Calendar1.HScrollStart = Calendar1.ViewStart
            Calendar1.ViewStart = Calendar1.HScrollStart
            Calendar1.ViewEnd = Calendar1.HScrollStart.Date.AddDays(inView - 1)
        End If
        Calendar1.SetPrepListView(SelectedPrepCMB.Text)
        HScrollBar1.Visible = inView < full.Length
        If HScrollBar1.Visible Then
            HScrollBar1.Minimum = 0
            HScrollBar1.Maximum = full.Length
            HScrollBar1.Minimum = inView
            HScrollBar1.LargeChange = 1
            HScrollBar1.SmallChange = 1
            HScrollBar1.Value = inView
        End If
        PlaceItems()
    End Sub

    ''' <summary>The settings of a preparer without a settings file.</summary>
    Private Sub SetDefaultSettings()
        settings = New SchedulerSettings With {
            .ApptDuration = 5,
            .CalendarScroll = 9,
            .ConfirmedApptColor = CalendarColorTable.FromHex("#64c878").ToArgb.ToString,
            .DragDropOnOff = 1,
            .EmailFromName = "",
            .EmailPassword = "",
            .EmailPort = "25",
            .EmailServer = "",
            .EmailSubject = "Appointment notification from your preparer",
            .EmailUseSMTP = True,
            .EmailUserName = "",
            .ExportCal = 0,
            .GroupAppointmentColor = CalendarColorTable.FromHex("#6495ED"),
            .PreferredGoogleCalendar = "",
            .PrivateDefault = False,
            .RemindersOnOff = False,
            .SchedulerIncrements = 0,
            .SendEmailShowNoScreen = False,
            .WhichCalendar = 0,
            .ZipCodeAuto = True}
        settings2 = New SchedulerSettings2 With {.LastFirst = settings.LastFirst, .SSLType = settings.SSLType}
    End Sub

    ''' <summary>Applies the settings: time scale, first hour shown, dragging and creating on the calendar.</summary>
    Private Sub SetSettings()
        If settings Is Nothing Then SetDefaultSettings()
        If settings2 Is Nothing Then settings2 = New SchedulerSettings2 With {.LastFirst = settings.LastFirst, .SSLType = settings.SSLType}
        Dim minutes As Integer = IncrementMinutes()
        Calendar1.TimeScale = CType(minutes, CalendarTimeScale)
        Dim units As Integer = 24 * 60 \ minutes
        VScrollBar1.Minimum = 0
        VScrollBar1.Maximum = units - 1
        ' CalendarScroll is the first hour shown: 0 the current hour, 1 to 24 12:00 AM to 11:00 PM.
        Dim hour As Integer = If(settings.CalendarScroll <= 0, Date.Now.Hour, Math.Min(settings.CalendarScroll, 24) - 1)
        Calendar1.TimeUnitsOffset = -(hour * 60 \ minutes)
        Calendar1.AllowDragDrop = settings.DragDropOnOff <> 0
        Calendar1.AllowNew = True
        defaultColor = Color.FromArgb(CInt(Val(settings.ConfirmedApptColor)))
    End Sub

    Private Function IncrementMinutes() As Integer
        Return SchedulerIncrementMinutes(Math.Max(0, Math.Min(settings.SchedulerIncrements, SchedulerIncrementMinutes.Length - 1)))
    End Function

    ''' <summary>Keeps the last view and the scrolled time for the next start in the preparer's settings file.</summary>
    Private Sub SavePriorSettings()
        If settings Is Nothing OrElse String.IsNullOrEmpty(loggedUser) Then Exit Sub
        Select Case LastView
            Case View.Weekly
                settings.WhichCalendar = 1
            Case View.Monthly
                settings.WhichCalendar = 2
            Case View.Preparer
                settings.WhichCalendar = 3
            Case Else
                settings.WhichCalendar = 0
        End Select
        settings.CalendarScroll = 1 + Math.Min(23, -Calendar1.TimeUnitsOffset * IncrementMinutes() \ 60)
        Try
            Dim engine As New FileHelperEngine(Of SchedulerSettings)
            engine.WriteFile(schedDir & loggedUser & ".set", {settings})
        Catch ex As IOException
        End Try
    End Sub

#Region "Unhandled events"
    ''' <summary>After a preparer switch from a second start: waits for a running save, then reloads the appointments.</summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        WaitWhileSaving()
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        LoadSCH()
    End Sub

    ''' <summary>SHUTDOWN: waits for a running save, then closes the window.</summary>
    Private Sub ShutdownWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ShutdownWorker.DoWork
        WaitWhileSaving()
    End Sub

    Private Sub ShutdownWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ShutdownWorker.RunWorkerCompleted
        Close()
    End Sub

    Private Sub WaitWhileSaving()
        Dim watch = Stopwatch.StartNew
        Do While iAmSaving AndAlso watch.ElapsedMilliseconds < 30000
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Pauses the file watcher for a second, so that the burst of change notices one save makes
    ''' reloads the appointment file once. What another program wrote meanwhile raises no notice
    ''' (under Mono even a read raises one and starts a pause), so it is loaded when the pause ends.
    ''' </summary>
    Private Sub FileWatcherPauseBW_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles FileWatcherPauseBW.DoWork
        Dim written As Date = File.GetLastWriteTimeUtc(ItemsFile.FullName)
        FileSystemWatcher1.EnableRaisingEvents = False
        Threading.Thread.Sleep(1000)
        FileSystemWatcher1.EnableRaisingEvents = True
        e.Result = File.GetLastWriteTimeUtc(ItemsFile.FullName) <> written
    End Sub

    Private Sub FileWatcherPauseBW_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles FileWatcherPauseBW.RunWorkerCompleted
        If e.Error Is Nothing AndAlso CBool(e.Result) AndAlso Not iAmSaving Then LoadSCH()
    End Sub

    ''' <summary>Checks or unchecks every preparer; the preparer view follows.</summary>
    Private Sub CheckBoxAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAll.CheckedChanged
        If byPassCheckBox Then
            byPassCheckBox = False
            Exit Sub
        End If
        RemoveHandler PrepsLB.ItemCheck, AddressOf PrepsLB_ItemCheck
        For i As Integer = 0 To PrepsLB.Items.Count - 1
            PrepsLB.SetItemChecked(i, CheckBoxAll.Checked)
        Next
        AddHandler PrepsLB.ItemCheck, AddressOf PrepsLB_ItemCheck
        If Calendar1.calendarView = View.Preparer Then SetCalendarToPreparer()
    End Sub

    ''' <summary>The date picker above the calendar moves the month view, and the view shown, to its date.</summary>
    Private Sub TopDTP_ValueChanged(sender As Object, e As EventArgs) Handles TopDTP.ValueChanged
        If lockOtherDTP OrElse bOnLoad Then Exit Sub
        lockOtherDTP = True
        MonthView1.LastViewDate = TopDTP.Value.Date
        Select Case LastView
            Case View.Weekly
                SetCalendarToWeekly()
            Case View.Preparer
                SetCalendarToPreparer()
            Case View.Monthly
                MonthView1.SelectionStart = TopDTP.Value.Date
                SetCalendarToMonthly()
            Case Else
                SetCalendarToDaily()
        End Select
        lockOtherDTP = False
    End Sub

    ''' <summary>A click on a day or slot makes its date the one the views return to.</summary>
    Private Sub Calendar1_Click(sender As Object, e As EventArgs) Handles Calendar1.Click
        If Calendar1.SelectedElementStart IsNot Nothing Then MonthView1.LastViewDate = Calendar1.SelectedElementStart.Date.Date
    End Sub

    ''' <summary>A right click on an appointment opens the calendar's menu for it.</summary>
    Private Sub Calendar1_MouseUp(sender As Object, e As MouseEventArgs) Handles Calendar1.MouseUp
        bMouseRight = e.Button = MouseButtons.Right
        If Not bMouseRight Then Exit Sub
        mousePoint = e.Location
        rightClickItem = Calendar1.ItemAt(e.Location)
        If rightClickItem Is Nothing Then Exit Sub
        FillColorMenu()
        ContextMenuStripCalendar.Show(Calendar1, mousePoint)
    End Sub

    ''' <summary>The colours of the colours file as the entries of "change colour".</summary>
    Private Sub FillColorMenu()
        TSChangeApptColor.DropDownItems.Clear()
        If ColorsFile Is Nothing OrElse Not ColorsFile.Exists Then Exit Sub
        Dim engine As New FileHelperEngine(Of SchedulerColors)
        For Each c In engine.ReadFile(ColorsFile.FullName)
            Dim entry As New ToolStripMenuItem(c.appointmentColor) With {.Tag = c.imageRgb}
            AddHandler entry.Click, AddressOf ApptColorEntry_Click
            TSChangeApptColor.DropDownItems.Add(entry)
        Next
    End Sub

    ''' <summary>Gives the right-clicked appointment the chosen colour and saves it in place.</summary>
    Private Sub ApptColorEntry_Click(sender As Object, e As EventArgs)
        If rightClickItem Is Nothing Then Exit Sub
        rightClickItem.appointmentColor = CType(CType(sender, ToolStripItem).Tag, Color)
        SaveRecord(rightClickItem.recordNumber)
        Calendar1.Invalidate()
    End Sub
#End Region

End Class

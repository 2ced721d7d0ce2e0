' Switches the calendar between daily, weekly, preparer and monthly layouts, and handles the
' calendar's item events by opening ApptDetail dialogs, saving changes and pushing them to
' external calendars. Each view setter sets the toolbar checks, the panels, the scrollbars, the
' preparer columns in Calendar1 and the MonthView1 selection mode and range. Appointments live in
' the shared items list, which is indexed by record number. SaveRecord serialises one appointment
' with FileHelpers and WriteRecord overwrites it in place at a fixed-length slot in ItemsFile,
' while LoadSCH rebuilds the whole list from that file. A timer drives ProcessUpdates, and the
' code stops that timer while modal dialogs are open.
Imports System.Globalization
Imports System.Threading
Imports System.IO
Imports FileHelpers
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar
Imports System.Text
Imports System.Timers
Imports System.Drawing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Daily view shows one column, for the preparer in SelectedPrepCMB, and narrows the MonthView1
    ''' selection to a single day. Layout of MonthView1 stays suspended until the selection is
    ''' final.
    ''' </summary>
    Private Sub SetCalendarToDaily()
        DTPPanel.Size = New System.Drawing.Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = True
        WeeklyViewTS.Checked = False
        MonthlyViewTS.Checked = False
        PreparerView.Checked = False
        VScrollBar1.Visible = True
        MonthView1.SuspendLayout()
        Calendar1.calendarView = View.Daily
        Panel4.Visible = True
        Panel3.Visible = False
        LastView = View.Daily
        HScrollBar1.Visible = False
        Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Single
        Dim s(0) As String
        s(0) = SelectedPrepCMB.Text
        Calendar1.prepList = s

        MonthView1.SelectionMode = MonthView.MonthViewSelection.One
        If bNotLastView = True Then
            ' Setting the end to the start collapses a range, such as a week left over from the
            ' weekly view, to its first day.
            MonthView1.SelectionStart = MonthView1.SelectionStart
            MonthView1.SelectionEnd = MonthView1.SelectionStart
        Else
            ' When bNotLastView is not set, the day is restored from LastViewDate instead of being
            ' kept from the current selection.
            MonthView1.SelectionStart = MonthView1.LastViewDate
            MonthView1.SelectionEnd = MonthView1.LastViewDate
            MonthView1.LastViewDate = MonthView1.SelectionStart
        End If
        MonthView1.ResumeLayout()
        setHighlights(Calendar1.calendarView)

    End Sub

    ''' <summary>
    ''' Weekly view uses the seven day names as the calendar's columns and selects the whole week
    ''' that contains LastViewDate.
    ''' </summary>
    Private Sub SetCalendarToWeekly()
        DTPPanel.Size = New System.Drawing.Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = False
        WeeklyViewTS.Checked = True
        MonthlyViewTS.Checked = False
        PreparerView.Checked = False
        VScrollBar1.Visible = True
        MonthView1.SuspendLayout()
        Calendar1.calendarView = View.Weekly
        Panel4.Visible = True
        Panel3.Visible = False
        LastView = View.Weekly
        Dim s(0) As String
        s(0) = SelectedPrepCMB.Text
        Calendar1.prepList = s
        MonthView1.SelectionMode = MonthView.MonthViewSelection.Week


        ' #12:00:00 AM# is the default Date value, so this test catches a selection that was never
        ' set and replaces it with today.
        If MonthView1.SelectionStart = #12:00:00 AM# Then
            MonthView1.SelectionStart = Date.Today
        End If
        If MonthView1.LastViewDate = #12:00:00 AM# Then
            MonthView1.LastViewDate = Date.Today
        End If
        ' lockOtherDTP is held True only while the two selection lines below rewrite the range.
        lockOtherDTP = True
        ' Steps back to the first day of the week. For example, a Wednesday (3) with
        ' FirstDayOfWeek Sunday (0) gives (3-0+7) Mod 7 = 3, so the start moves back 3 days. A
        ' Sunday with FirstDayOfWeek Monday (1) gives (0-1+7) Mod 7 = 6, which lands on the
        ' previous Monday. Adding 7 keeps the value non-negative.
        MonthView1.SelectionStart = MonthView1.LastViewDate.AddDays(-((MonthView1.LastViewDate.DayOfWeek() - MonthView1.FirstDayOfWeek + 7) Mod 7))
        ' Six days after the start makes an inclusive seven-day range.
        MonthView1.SelectionEnd = MonthView1.SelectionStart.AddDays(6)
        lockOtherDTP = False
        MonthView1.ResumeLayout()
        Dim prepList() As String
        ' The names of DayOfWeek serve as the column list in Weekly mode, so prepListFull has
        ' seven entries.
        prepList = System.Enum.GetNames(GetType(System.DayOfWeek))
        Calendar1.prepListFull = prepList
        Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Weekly
        ' The scrollbar spans from prepsInView to the full count. With prepsInView = 5, columns 0
        ' to 4 show first and the bar runs from 5 to 7. When more columns fit than exist, the
        ' scroll setup is skipped.
        If Calendar1.prepListFull.Count >= Calendar1.prepsInView Then
            HScrollBar1.Maximum = Calendar1.prepListFull.Count
            HScrollBar1.Minimum = Calendar1.prepsInView
            HScrollBar1.LargeChange = 1
            HScrollBar1.SmallChange = 1
            Calendar1.scrollStart = 0
            Calendar1.scrollEnd = Calendar1.prepsInView - 1
            Calendar1.SetPrepListView(s(0))
            Calendar1.HScrollStart = Calendar1.ViewStart
            ' ViewEnd covers only the columns on screen (prepsInView days), while HScrollEnd
            ' always covers the full week.
            Calendar1.ViewEnd = Calendar1.HScrollStart.Date.AddDays(Calendar1.prepsInView - 1)
            Calendar1.HScrollEnd = Calendar1.HScrollStart.Date.AddDays(6)
            Calendar1.ViewStart = Calendar1.ViewStart
            PlaceItems()
        End If
        ' Runs whether or not the scroll setup above ran.
        SetHScrollResize()
    End Sub

    ''' <summary>
    ''' Preparer view shows Panel3 in place of Panel4 and lays out one column per checked preparer,
    ''' or only the logged-in user when none are checked.
    ''' </summary>
    Private Sub SetCalendarToPreparer()
        DTPPanel.Size = New System.Drawing.Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = False
        WeeklyViewTS.Checked = False
        MonthlyViewTS.Checked = False
        PreparerView.Checked = True
        VScrollBar1.Visible = True
        Panel4.Visible = False
        Panel3.Visible = True
        byPassCheckBox = False
        LastView = View.Preparer
        Calendar1.calendarView = View.Preparer
        MonthView1.SelectionMode = MonthView.MonthViewSelection.One
        If bNotLastView = True Then
            ' A selection that is unset or spans more than one day is reset to the calendar's
            ' current start date. A six-day week range left by the weekly view trips this check.
            If MonthView1.SelectionStart = #12:00:00 AM# Or (MonthView1.SelectionEnd - MonthView1.SelectionStart) > New TimeSpan(1, 0, 0, 0) Then
                MonthView1.SelectionStart = Calendar1.ViewStart.Date
                MonthView1.SelectionEnd = Calendar1.ViewStart.Date
            End If
        Else
            MonthView1.SelectionStart = MonthView1.LastViewDate
            MonthView1.SelectionEnd = MonthView1.LastViewDate
            MonthView1.LastViewDate = MonthView1.SelectionStart
        End If
        Dim s(0) As String
        s(0) = loggedUser
        ' With no preparers checked in PrepsLB, the view falls back to Single mode for loggedUser
        ' and hides the horizontal scrollbar.
        If PrepsLB.CheckedItems.Count = 0 Then
            Calendar1.prepList = s
            Calendar1.prepListFull = s
            Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Single
            Calendar1.ViewStart = Calendar1.ViewStart
            PlaceItems()
            setHighlights(Calendar1.calendarView)
            HScrollBar1.Visible = False
        Else
            ' In Multi mode the checked preparers become the columns, and scrolling is set up as
            ' in the weekly view, starting from loggedUser.
            Calendar1.prepListFull = PrepsLB.CheckedItems.Cast(Of String)().ToArray()
            Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Multi
            HScrollBar1.Maximum = Calendar1.prepListFull.Count
            HScrollBar1.Minimum = Calendar1.prepsInView
            HScrollBar1.LargeChange = 1
            HScrollBar1.SmallChange = 1
            Calendar1.scrollStart = 0
            Calendar1.scrollEnd = Calendar1.prepsInView - 1
            Calendar1.SetPrepListView(s(0))
            SetHScrollResize()
        End If
    End Sub

    ''' <summary>
    ''' Monthly view selects the full calendar month that contains the current selection start, and
    ''' hides the vertical scrollbar.
    ''' </summary>
    Private Sub SetCalendarToMonthly()
        DTPPanel.Size = New System.Drawing.Size(DTPPanel.Size.Width, 22)
        DailyViewTS.Checked = False
        WeeklyViewTS.Checked = False
        MonthlyViewTS.Checked = True
        PreparerView.Checked = False
        MonthView1.SuspendLayout()
        VScrollBar1.Visible = False
        Panel4.Visible = True
        Panel3.Visible = False
        LastView = View.Monthly
        Calendar1.calendarView = View.Monthly
        HScrollBar1.Visible = False
        Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Single
        Dim s(0) As String
        s(0) = SelectedPrepCMB.Text
        Calendar1.prepList = s
        MonthView1.SelectionMode = MonthView.MonthViewSelection.Month

        If MonthView1.SelectionStart = #12:00:00 AM# Then
            MonthView1.SelectionStart = Date.Today
        End If
        ' Moves to the 1st. For example, the 17th gets AddDays(1 - 17) = AddDays(-16).
        MonthView1.SelectionStart = MonthView1.SelectionStart.AddDays(1 - MonthView1.SelectionStart.Day)
        ' The end is the last day of the month. In a 30-day month, the 1st plus 29 days gives the
        ' 30th.
        MonthView1.SelectionEnd = MonthView1.SelectionStart.AddDays(DateTime.DaysInMonth(MonthView1.SelectionStart.Year, MonthView1.SelectionStart.Month) - 1)
        MonthView1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Handles ItemCreating. The timer stays off while the modal dialog is open. Both branches
    ''' cancel the event, so the calendar never adds the item itself and the dialog does the saving.
    ''' </summary>
    Private Sub Calendar1_ItemCreated(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemCancelEventArgs) Handles Calendar1.ItemCreating
        ActivateTimerUpdates(False)
        ' ItemDoubleClick checks stopDetail and clears it, so a double-click that arrives along
        ' with creation does not open a second dialog.
        Calendar1.stopDetail = True
        ' A slot with no preparer opens a blank appointment for that date. Otherwise the item is
        ' passed in, with mode 1.
        If String.IsNullOrEmpty(e.Item.preparer) Then
            Dim newApptDetail = New ApptDetail(e.Item.Date, Me.Handle)
            newApptDetail.ShowDialog()
            newApptDetail.Dispose()

            e.Cancel = True
        Else
            Dim newApptDetail = New ApptDetail(e.Item, Me.Handle, 1)
            newApptDetail.ShowDialog()
            newApptDetail.Dispose()

            e.Cancel = True

        End If

        ActivateTimerUpdates(True)
    End Sub

    ''' <summary>
    ''' Runs after an item is dragged or resized. It saves the item, then spreads the new times to
    ''' its group or to its recurrence series. iAmSaving stays True for the whole update.
    ''' </summary>
    Private Sub Calendar1_ItemDatesChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDatesChanged
        Dim grouped As Boolean = False
        iAmSaving = True
        Dim ppargs = New PushPullArgs() With {.loggedInUser = loggedUser, .colorsFile = ColorsFile, .product = settings.ExportCal, .groupApptColor = settings.GroupAppointmentColor, .googleCalendarId = settings.PreferredGoogleCalendar}
        Dim pp = New PushPull(ppargs, e.Item)
        ' Only a standalone item with an external EventId is pushed here. Group and recurrence
        ' members are pushed by the helpers below.
        If String.IsNullOrEmpty(e.Item.groupGUID) And String.IsNullOrEmpty(e.Item.recurrenceGUID) And Not String.IsNullOrWhiteSpace(e.Item.EventId) Then
            UpdateExternals(e.Item, pp, ppargs.googleCalendarId)
            SaveRecord(e.Item.recordNumber)
        Else
            SaveRecord(e.Item.recordNumber)
        End If

        ' Group propagation needs groupFlag set and a non-blank groupGUID. An item that also has a
        ' non-blank recurrenceGUID is treated as a recurrence instead, because grouped stays
        ' False.
        If Not e.Item.groupGUID Is Nothing Then
            If e.Item.groupFlag = True Then
                If e.Item.groupGUID.Trim <> "" Then
                    If Not e.Item.recurrenceGUID Is Nothing Then
                        If e.Item.recurrenceGUID.Trim <> "" Then
                            'it is also a recur
                            grouped = False
                        Else
                            UpdateGroupMembers(e, e.Item.groupGUID, pp, ppargs.googleCalendarId)
                            grouped = True
                        End If
                    Else
                        UpdateGroupMembers(e, e.Item.groupGUID, pp, ppargs.googleCalendarId)
                        grouped = True
                    End If
                End If

            End If
        End If

        If Not e.Item.recurrenceGUID Is Nothing And grouped = False Then
            If e.Item.recurrenceGUID.Trim <> "" Then
                UpdateRecurMembers(e, e.Item.recurrenceGUID, pp, ppargs.googleCalendarId)
            End If
        End If
        ' Lets pending window messages run before iAmSaving is cleared and the items are placed
        ' again.
        Application.DoEvents()
        Thread.Sleep(0)
        iAmSaving = False

        PlaceItems()
    End Sub

    ''' <summary>
    ''' Pushes the item to Outlook or Google according to EventApp. If EventApp matches neither,
    ''' updated stays False and the item is flagged changedButNotPushed.
    ''' </summary>
    Private Sub UpdateExternals(ByVal ci As CalendarItem, ByVal pp As PushPull, ByVal googleCalendarId As String)
        Dim updated As Boolean
        Dim eventApp As String = ci.EventApp
        If eventApp = CType(EventAppType.Outlook, String) Then
            updated = pp.UpdateOutlookAppt(ci)
        ElseIf eventApp = CType(EventAppType.Google, String) Then
            updated = pp.UpdateGoogleAppt(ci)
        End If

        ci.changedButNotPushed = Not updated
    End Sub

    ''' <summary>
    ''' Applies the moved item's exact start and end to every item sharing the groupGUID, including
    ''' the moved item itself. Nothing changes unless the moved item lies in the visible date range.
    ''' </summary>
    Private Sub UpdateGroupMembers(ByRef e As CalendarItemEventArgs, ByVal GroupGUID As String, ByVal pp As PushPull, ByVal googleCalendarId As String)
        Dim sd As DateTime
        Dim ed As DateTime

        Dim st As String
        Dim nd As String


        If e.Item.IsOnViewDateRange = True Then
            sd = e.Item.StartDate
            ed = e.Item.EndDate
            st = e.Item.StartDate.ToShortTimeString
            nd = e.Item.EndDate.ToShortTimeString
            For Each event1 In items.FindAll(Function(i) i.groupGUID = GroupGUID)
                event1.StartDate = e.Item.StartDate
                event1.EndDate = e.Item.EndDate
                ' Whether to push is decided by the moved item's EventId, not by each member's own
                ' EventId.
                If Not String.IsNullOrWhiteSpace(e.Item.EventId) Then UpdateExternals(event1, pp, googleCalendarId)
                ' Each member is written to the file individually.
                SaveRecord(event1.recordNumber)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Keeps each occurrence's own date and replaces only its time of day with the moved item's
    ''' times. For example, an occurrence on another day that gets end time "10:30 AM" keeps that
    ''' day and ends at 10:30.
    ''' </summary>
    Private Sub UpdateRecurMembers(ByRef e As CalendarItemEventArgs, ByVal RecurGUID As String, ByVal pp As PushPull, ByVal googleCalendarId As String)
        Dim sd As DateTime
        Dim ed As DateTime
        Dim st As String
        Dim nd As String

        If e.Item.IsOnViewDateRange = True Then
            sd = e.Item.StartDate
            ed = e.Item.EndDate
            st = e.Item.StartDate.ToShortTimeString
            nd = e.Item.EndDate.ToShortTimeString
            Dim foudItems As New List(Of CalendarItem)
            foudItems = items.FindAll(Function(i) i.recurrenceGUID = RecurGUID)
            For Each event1 In foudItems
                ' The joined date-and-time string is converted back to a Date implicitly, so this
                ' depends on the current culture's short date and time formats parsing back.
                event1.StartDate = event1.StartDate.ToShortDateString & " " & st
                event1.EndDate = event1.EndDate.ToShortDateString & " " & nd
                If Not String.IsNullOrWhiteSpace(e.Item.EventId) Then UpdateExternals(event1, pp, googleCalendarId)
                SaveRecord(event1.recordNumber)
            Next
        End If

    End Sub

    Private Sub Calendar1_ItemDeleted1(ByVal sender As Object, ByVal e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDeleted
        DeleteAppointment(e.Item.recordNumber)
    End Sub

    ''' <summary>
    ''' Soft delete: the record keeps its slot in items and in the file. Clearing groupGUID stops
    ''' group lookups from matching it later.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long)
        items(p1).deleted = True
        items(p1).groupFlag = False
        items(p1).groupGUID = ""

        SaveRecord(p1)
        PlaceItems()

    End Sub
    ''' <summary>
    ''' Deletes every item that shares p1's groupGUID. groupFlag is never read and only separates
    ''' this overload from the others.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, groupFlag As Long)
        items(p1).deleted = True
        For Each event1 In items.FindAll(Function(i) i.groupGUID = items(p1).groupGUID)
            event1.deleted = True
            SaveRecord(event1.recordNumber)
        Next
        PlaceItems()

    End Sub

    ''' <summary>
    ''' Deletes group members whose groupStartDate is on or after the given date. p1 is affected
    ''' only if it matches that filter.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, groupFlag As Long, GroupStartDate As Date)

        For Each event1 In items.FindAll(Function(i) i.groupGUID = items(p1).groupGUID And i.groupStartDate >= GroupStartDate)
            event1.deleted = True
            SaveRecord(event1.recordNumber)
        Next
        PlaceItems()

    End Sub
    ''' <summary>
    ''' Narrows the group delete to members with the exact groupStartDate and the given preparer.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, GroupStartDate As Date, prep As String)
        For Each event1 In items.FindAll(Function(i) i.groupGUID = items(p1).groupGUID And i.groupStartDate = GroupStartDate And i.preparer = prep)
            event1.deleted = True
            SaveRecord(event1.recordNumber)
        Next
        PlaceItems()

    End Sub

    ''' <summary>
    ''' Deletes the occurrences of p1's recurrence that start on or after RecurStartDate.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal p1 As Long, RecurStartDate As Date)
        items(p1).deleted = True
        For Each event1 In items.FindAll(Function(i) i.recurrenceGUID = items(p1).recurrenceGUID)
            If event1.StartDate >= RecurStartDate Then
                event1.deleted = True
                SaveRecord(event1.recordNumber)
            End If
        Next
        PlaceItems()

    End Sub

    ''' <summary>
    ''' Writes one appointment to its slot in ItemsFile. It starts FileWatcherPauseBW if that worker
    ''' is idle, and the record is serialised in the same FileHelpers format that LoadSCH reads.
    ''' </summary>
    Public Sub SaveRecord(ByVal recordNumber As Integer)
        If Not FileWatcherPauseBW.IsBusy Then
            FileWatcherPauseBW.RunWorkerAsync()
        End If

        Dim singleAppt(0) As CYAppointment
        singleAppt(0) = items(recordNumber).GetAppointment
        Dim singleApptFE As New FileHelperEngine(Of CYAppointment)
        Dim singleApptAsString = singleApptFE.WriteString(singleAppt)

        Dim maxAttempts As Long = 20
        ' The first round makes 21 attempts, 0 to 20, about 100 ms apart. If the user answers Yes,
        ' attempts is set to 0 and Next raises it to 1, so later rounds make 20 attempts.
        ' Answering No reloads the whole file with LoadSCH, which discards in-memory changes, and
        ' the loop ends.
        For attempts As Long = 0 To maxAttempts
            If Me.WriteRecord(recordNumber, singleApptAsString) Then
                Exit Sub
            Else
                Thread.Sleep(100)
            End If

            If attempts = maxAttempts Then
                If MsgBoxResult.Yes = MsgBox("Appointment file is in use would you like to continue waiting?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "File In Use") Then
                    attempts = 0
                Else
                    LoadSCH()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Overwrites one fixed-length record in place. The offset is recordNumber times the record
    ''' length, so a 300-character record number 4 starts at byte 1200. This only lines up if every
    ''' serialised record has the same length. Returns False when the open, the write or the close
    ''' fails, and sets fileOpenError accordingly.
    ''' </summary>
    Private Function WriteRecord(recordNumber As Integer, fileString As String) As Boolean
        If IsNothing(fileString) Then
            MsgBox("FileString was blank.")
        End If
        ' ASCII encoding gives one byte per character, so the byte offset matches the character
        ' length used in Seek.
        Dim toWriteAsAsciiBytes = Encoding.ASCII.GetBytes(fileString)
        Dim fileStream As Stream

        Try
            ' OpenOrCreate opens the file for writing while letting other readers share it.
            fileStream = ItemsFile.Open(FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read)
            fileStream.Seek(recordNumber * fileString.Length, SeekOrigin.Begin)
            fileStream.Write(toWriteAsAsciiBytes, 0, toWriteAsAsciiBytes.Length)
            WriteRecord = True
            fileOpenError = False
        Catch ex As Exception
            WriteRecord = False
            fileOpenError = True
        Finally
            Try
                If Not IsNothing(fileStream) Then
                    fileStream.Flush()
                    fileStream.Close()
                    fileStream.Dispose()
                End If
            Catch ex As Exception
                WriteRecord = False
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Opens the detail dialog for an item, but skips once when ItemCreating has just shown one.
    ''' Every exit path restarts the timer.
    ''' </summary>
    Private Sub Calendar1_ItemDoubleClick(sender As Object, e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemDoubleClick
        ActivateTimerUpdates(False)
        If Calendar1.stopDetail Then
            Calendar1.stopDetail = False
        Else
            If e.Item.privateFlag Then
                ' A private appointment opens only for its own preparer, and the names are
                ' compared without regard to case.
                If loggedUser.ToLower <> e.Item.preparer.ToLower Then
                    MsgBox("Only the preparers assigned to a Private appointment can view or modify the details.", MsgBoxStyle.OkOnly, "MibeRex")
                    ActivateTimerUpdates(True)
                    Exit Sub
                End If
            End If
            ' An item with empty text or the text "0 : " is treated as an empty slot, so a new
            ' appointment is started for its date.
            If e.Item.Text <> "" And e.Item.Text <> "0 : " Then
                Dim apptDetail = New ApptDetail(e.Item, Me.Handle)
                apptDetail.ShowDialog()
                apptDetail.Dispose()
            Else
                Dim apptDetail = New ApptDetail(e.Item.Date, Me.Handle)
                apptDetail.ShowDialog()
                apptDetail.Dispose()
            End If
        End If
        ActivateTimerUpdates(True)
    End Sub


    Public Sub ActivateTimerUpdates(enabled As Boolean)
        Select Case enabled
            Case False
                timer.Stop()
            Case True
                timer.Start()
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds items from ItemsFile. FileHelpers runs in SaveAndContinue mode, so bad records are
    ''' collected rather than thrown.
    ''' </summary>
    Public Sub LoadSCH()
        If ItemsFile.Exists Then
            items.Clear()
            iAmSaving = True
            Dim fe As New FileHelperEngine(Of CYAppointment)
            fe.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue
            Try
                Dim result = fe.ReadFile(ItemsFile.FullName)
                ' Each unreadable record is reported with its line and its contents, with null
                ' characters shown as spaces. The good records are then renumbered 0 to n-1 and
                ' the file is rewritten without the bad ones, so record numbers match file
                ' positions again.
                If fe.ErrorManager.HasErrors Then

                    Dim errors = fe.ErrorManager.Errors
                    For Each err As ErrorInfo In errors
                        Dim rn As New StringBuilder
                        rn.Append("There was an error reading record number ")
                        rn.Append(err.LineNumber.ToString() & " This appointment will need to be re-entered.  ")
                        rn.Append(" record contents: ")
                        rn.Append(vbCrLf)
                        rn.Append(err.RecordString.Replace(Chr(0), " ").Trim)
                        MsgBox(rn.ToString)
                    Next
                    For i As Integer = 0 To result.Count - 1
                        result(i).recordNumber = i
                    Next
                    fe.WriteFile(ItemsFile.FullName, result)

                End If
                Dim ci As CalendarItem
                For Each app In result
                    ci = New CalendarItem(Calendar1, app)
                    ' A GUID that starts with Chr(0) is empty padding read from the file, so it is
                    ' cleared to "".
                    If Not IsNothing(ci.recurrenceGUID) Then
                        If ci.recurrenceGUID.Length > 0 AndAlso ci.recurrenceGUID(0) = Chr(0) Then
                            ci.recurrenceGUID = ""
                        End If
                    End If
                    If Not IsNothing(ci.groupGUID) Then
                        If ci.groupGUID.Length > 0 AndAlso ci.groupGUID(0) = Chr(0) Then
                            ci.groupGUID = ""
                        End If
                    End If
                    ' Older records flagged batch take groupFlag from whether a groupGUID is
                    ' present.
                    If ci.batch Then
                        'Convert legacy flags (Batch Updates)
                        If ci.groupGUID.Trim <> "" Then
                            ci.groupFlag = True
                        Else : ci.groupFlag = False
                        End If
                    End If
                    items.Add(ci)

                Next
                PlaceItems()
            Catch ex As IO.IOException
                fileOpenError = True
                Exit Sub
            Catch ex As Exception
                MessageBox.Show("Error reading file: " + ex.Message.ToString)
            End Try
            iAmSaving = False

        End If

        ' Also runs when the file does not exist and after a non-IO read error.
        fileOpenError = False
        ActivateTimerUpdates(True)
    End Sub


    ''' <summary>
    ''' Polls external calendars. It does nothing when the items file is missing or ExportCal is 0,
    ''' and it stops the timer during the check so ticks cannot overlap.
    ''' </summary>
    Private Sub ProcessUpdates(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If Not My.Computer.FileSystem.FileExists(ItemsFile.FullName) Or settings.ExportCal = 0 Then Exit Sub
        timer.Stop()
        CheckExtCalendarUpdates(items)
        ActivateTimerUpdates(True)
        PlaceItems()
    End Sub

    ''' <summary>
    ''' Settings are saved on close unless bOnLoad is still set.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not bOnLoad Then
            SavePriorSettings()
        End If
    End Sub

    ''' <summary>
    ''' Ctrl shortcuts call the matching button handlers and F1 opens help. Ctrl+U, Ctrl+O, Ctrl+Q,
    ''' Alt combinations and Escape are caught but do nothing.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.N
                    NewApptBTN_Click(sender, e)
                Case Keys.S
                    SearchBTN_Click(sender, e)
                Case Keys.P
                    PrintBTN_Click(sender, e)
                Case Keys.R
                    ReportsBTN_Click(sender, e)
                Case Keys.E
                    ExportBTN_Click(sender, e)
                Case Keys.T
                    SetupBTN_Click(sender, e)
                Case Keys.B
                    GenerateBatchAppointmentsToolStripMenuItem_Click(sender, e)
                Case Keys.U
                Case Keys.O
                Case Keys.Q
            End Select
        End If
        If e.Alt = True Then
        End If

        Select Case e.KeyCode
            Case Keys.Escape

            Case Keys.F1
                HelpBTN_Click(sender, e)
        End Select
    End Sub

End Class

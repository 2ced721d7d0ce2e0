' Rolls a range of scheduled appointments forward one year and writes each result to the items
' file, and separately seeds a new schedule folder from an older one. RunBatch backs up the items
' file and loads every record from the schedule file. It keeps those starting between BeginDate
' and EndDate and shifts each by a year, through ConvertAppointments when recurrenceGUID is blank
' and ConvertAppointmentsRecur otherwise. It checks the result for a preparer clash in
' MainCalItems, saves it with SaveRow and records report rows that createReport renders as HTML.
' UpdateSettings converts PYAppointment records into CYAppointment ones, saves them the same way
' and copies the settings files into CYPath. Before either entry point runs, the caller must set
' ItemsFile, PYItemsFile, FilePath, MainCalItems, Calendar1, the weekday flags and
' NotAvailableDates.
Imports FileHelpers
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms


''' <summary>
''' One instance carries all options and working lists across calls. The three private report lists
''' are only appended to by RunBatch and only read by createReport.
''' </summary>
Public Class ScheduleBatchAppointments

    Public Property mainWindow As Object
    ''' <summary>
    ''' Late-bound: getControlSettings reads controls from it by member name, so the object must
    ''' expose chkMonday, rbtnRollPrev, BeginDateDTP, dgNotAvailableDates, SelectedPath and the
    ''' rest, or those reads fail at run time.
    ''' </summary>
    Public Property FrmBatchSchedule As Object
    ''' <summary>
    ''' Serves as both the conflict search space and the save target. SaveRow appends to it and uses
    ''' its count as the next record number, so appointments saved earlier in a batch are visible to
    ''' later conflict checks in the same batch.
    ''' </summary>
    Public Property MainCalItems As List(Of Calendar.CalendarItem)
    ''' <summary>
    ''' Target of every SaveRow write. Its folder becomes CYPath in RunBatch, and createReport
    ''' writes SchBatch.html beside it.
    ''' </summary>
    Public Property ItemsFile As FileInfo
    ''' <summary>
    ''' Only its existence is tested, in BackupCYScheduleFile. When it is missing no backup is made
    ''' and UpdateSettings skips loading records.
    ''' </summary>
    Public Property PYItemsFile As FileInfo
    Public Property Calendar1 As Calendar.Calendar
    ''' <summary>
    ''' Appended straight onto FilePath with no separator by both loaders, so FilePath must already
    ''' end with one.
    ''' </summary>
    Public Property ScheduleFileName As String = "Appts.sch"
    ''' <summary>
    ''' Matched against the last 9 characters of each .set path in UpdateSettings. The 9 is fixed in
    ''' that code, so a value of another length never matches.
    ''' </summary>
    Public Property AdminFileName As String = "admin.set"
    ''' <summary>
    ''' Only the file name part is used; UpdateSettings joins it to the application startup folder.
    ''' </summary>
    Public Property ColorsFile As String = "SchColors.cfg"
    ''' <summary>
    ''' A True flag allows appointments on that weekday. All flags start False, and with none set
    ''' ConvertAppointments rejects every candidate: it tries eight consecutive days, then returns
    ''' Nothing.
    ''' </summary>
    Public Property Monday As Boolean = False
    Public Property Tuesday As Boolean = False
    Public Property Wednesday As Boolean = False
    Public Property Thursday As Boolean = False
    Public Property Friday As Boolean = False
    Public Property Saturday As Boolean = False
    Public Property Sunday As Boolean = False
    ''' <summary>
    ''' Inclusive bounds compared against the full start date and time. An EndDate at midnight
    ''' therefore leaves out that day's later appointments.
    ''' </summary>
    Public Property BeginDate As Date
    Public Property EndDate As Date
    ''' <summary>
    ''' The search direction in ConvertAppointments is decided by RollBack alone. When RollBack is
    ''' False the search steps forward, whatever this holds.
    ''' </summary>
    Public Property RollForward As Boolean = False
    Public Property RollBack As Boolean = False
    ''' <summary>
    ''' When True, ConvertAppointments pulls the shifted date back one or two days to restore the
    ''' original weekday. KeepDates is not read during conversion; the keep-dates branch runs
    ''' whenever this is False.
    ''' </summary>
    Public Property KeepDayOfWeek As Boolean = False
    Public Property KeepDates As Boolean = False
    Public Property DriveLetter As String = ""
    Public Property FilePath As String = ""
    ''' <summary>
    ''' UpdateSettings prefixes it with 01/01/ and converts the result to a Date, so it must hold a
    ''' year that parses as one.
    ''' </summary>
    Public Property TaxYearPY As String = ""
    Public Property PYPath As String = ""
    ''' <summary>
    ''' RunBatch sets this to the items file folder plus a backslash. BackupCYScheduleFile and
    ''' UpdateSettings combine file names with it, and UpdateSettings does not set it itself.
    ''' </summary>
    Public Property CYPath As String = ""
    ''' <summary>
    ''' Matched by calendar day only, so the time part of an entry is ignored. It must be
    ''' non-Nothing whenever ConvertAppointments reaches an allowed weekday.
    ''' </summary>
    Public Property NotAvailableDates As List(Of Date)
    ''' <summary>
    ''' Holds the whole schedule file after LoadAllAppointments. In UpdateSettings it is instead
    ''' replaced by the converted records.
    ''' </summary>
    Public Property CYAppointmentAllList As New Generic.List(Of CYAppointment)
    ''' <summary>
    ''' The in-range subset that RunBatch shifts. GetAppointmentsRange appends to it, so RunBatch
    ''' replaces it with a new list first.
    ''' </summary>
    Public Property CYAppointmentStartList As New Generic.List(Of CYAppointment)
    Public Property CYAppointmentResultList As New Generic.List(Of CYAppointment)
    Public Property CYApptRecord As New CYAppointment
    Public Property PYAppointmentAllList As New Generic.List(Of PYAppointment)
    ''' <summary>
    ''' GetAppointmentsRangePYandFuture appends to this list rather than replacing it.
    ''' UpdateSettings converts whatever it holds and returns its count.
    ''' </summary>
    Public Property PYAppointmentStartList As New Generic.List(Of PYAppointment)
    Public Property PYAppointmentResultList As New Generic.List(Of PYAppointment)
    Public Property ConflictList As List(Of BatchList)
    ''' <summary>
    ''' Rows for appointments that got no usable date and were therefore not saved.
    ''' </summary>
    Private Property errorAppts As New List(Of BatchReportData)
    ''' <summary>
    ''' Rows for saved appointments that overlap another item of the same preparer.
    ''' </summary>
    Private Property conflictApptsSorted As New List(Of BatchReportData)
    ''' <summary>
    ''' One row for every appointment that was converted and saved, conflicting ones included.
    ''' </summary>
    Private Property allApptsSorted As New List(Of BatchReportData)

    ''' <summary>
    ''' Values 0, 1 and 2 in declaration order; ConvertAppointmentsRecur compares recurrenceType
    ''' against them.
    ''' </summary>
    Enum TypeOfRecurrence
        Daily
        Weekly
        Monthly
    End Enum
    ''' <summary>
    ''' Values 0, 1 and 2; only consulted for monthly recurrences, against weekOfMonth.
    ''' </summary>
    Enum WeekOfMonth
        DayOfMonth
        DayOfWeek
        LastDayOfMonth
    End Enum


    ''' <summary>
    ''' Returns True when at least one appointment fell in range and the report step ran. It returns
    ''' False when none did, or after showing a message on any exception. The backup result and
    ''' createReport's result are both ignored, so the batch proceeds either way.
    ''' </summary>
    Public Function RunBatch() As Boolean
        Try
            Dim bReturn As Boolean = True
            Dim NewAppointment As CYAppointment
            Dim ExistingAppointment As CYAppointment
            Dim errorAppt As BatchReportData
            Dim ConFlictAppt As BatchReportData

            'Get the file path to save to for the calendar files
            _CYPath = System.IO.Path.GetDirectoryName(ItemsFile.FullName)
            ' BackupCYScheduleFile, which runs next, writes its copy into this folder, so CYPath
            ' must be set before that call.
            _CYPath &= "\"

            'Backup the current appointments file to a new file name appended with a _B and a time stamp
            BackupCYScheduleFile(True)

            'Create a list of current appointments to hold to display on the calendar and match again the items being inserted.
            CYAppointmentStartList = New List(Of CYAppointment)

            'Get all of the appointments
            LoadAllAppointments()

            'Load the list of appointments within the time range
            GetAppointmentsRange()

            ' AddYears keeps the month and day, so the weekday drifts by one, or by two when the
            ' span crosses a 29 February. A 29 February start becomes 28 February.
            Dim sStartDate As Date
            'Loop through the appointments that need to be processed
            For Each ExistingAppointment In CYAppointmentStartList

                'Shift the appointment to next year
                sStartDate = ExistingAppointment.start.AddYears(1)

                ' Cleared on each pass so that a Nothing from ConvertAppointments is seen as a
                ' failure rather than leaving the previous result in place.
                NewAppointment = Nothing
                'Check if this is a recurring appointment
                If Not ExistingAppointment.recurrenceGUID Is Nothing Then
                    If ExistingAppointment.recurrenceGUID.Trim <> "" Then
                        'This is a recurrence appointment
                        NewAppointment = ConvertAppointmentsRecur(ExistingAppointment, sStartDate)
                    Else
                        NewAppointment = ConvertAppointments(ExistingAppointment, sStartDate)
                    End If
                Else
                    NewAppointment = ConvertAppointments(ExistingAppointment, sStartDate)
                End If

                ' Only ConvertAppointments returns Nothing, when no allowed day lies within a
                ' week. Recurring appointments always get a result.
                If Not NewAppointment Is Nothing Then
                    'Check if a preparer has a conflicting appointment on the same datetime
                    ConFlictAppt = CheckIfPreparerHasConflictingAppt(NewAppointment.start, NewAppointment.end, NewAppointment.preparer, NewAppointment.recordNumber)

                    ' The returned row describes the existing clashing item, but every field is
                    ' overwritten below with the new appointment's data. The report therefore
                    ' lists the new appointment, not the item it overlaps.
                    If Not IsNothing(ConFlictAppt) Then
                        'Append it to the conflict list
                        ConFlictAppt.RecordNumber = NewAppointment.recordNumber
                        'get the client name
                        If NewAppointment.privateFlag Then
                            'private appt
                            ConFlictAppt.ClientName = "Private"
                        Else
                            ' Trim on a Nothing name field throws; the outer Catch then ends the
                            ' whole run after rows already saved have been written.
                            ConFlictAppt.ClientName = NewAppointment.firstName.Trim & " " & NewAppointment.lastName.Trim & " " & NewAppointment.companyName.Trim
                        End If

                        ConFlictAppt.Phone = NewAppointment.phoneDay
                        ConFlictAppt.Email = NewAppointment.email
                        ConFlictAppt.Preparer = NewAppointment.preparer
                        ConFlictAppt.PriorApptDate = ExistingAppointment.start
                        ConFlictAppt.CurrentApptDate = NewAppointment.start
                        ConFlictAppt.ApptTime = NewAppointment.start
                        ConFlictAppt.ApptEnd = NewAppointment.end
                        ConFlictAppt.RecurType = NewAppointment.recurrenceType
                        ConFlictAppt.RecurEndDate = NewAppointment.recurrenceEnd

                        ' This key sorts the report by preparer, then year, month and day. For
                        ' example, preparer JD with a start of 5 March gives JD, the four-digit
                        ' year, then 0305. Because the key is plain text, preparers sort
                        ' alphabetically before dates.
                        If IsDate(ConFlictAppt.CurrentApptDate) Then
                            ConFlictAppt.PrepYearMonthDay = NewAppointment.preparer & NewAppointment.start.ToString("yyyy") & NewAppointment.start.ToString("MM") & NewAppointment.start.ToString("dd")
                        Else
                            ConFlictAppt.PrepYearMonthDay = ""
                        End If

                        ' The appointment is still saved below, which is why the report describes
                        ' conflicts as duplicates to review.
                        conflictApptsSorted.Add(ConFlictAppt)

                    End If

                    ' Every converted appointment gets an all-appointments row, whether or not it
                    ' conflicted.
                    errorAppt = New BatchReportData
                    errorAppt.RecordNumber = NewAppointment.recordNumber
                    'get the client name
                    If NewAppointment.privateFlag Then
                        'private appt
                        errorAppt.ClientName = "Private"
                    Else
                        errorAppt.ClientName = NewAppointment.firstName.Trim & " " & NewAppointment.lastName.Trim & " " & NewAppointment.companyName.Trim
                    End If
                    errorAppt.Phone = NewAppointment.phoneDay
                    errorAppt.Email = NewAppointment.email
                    errorAppt.Preparer = NewAppointment.preparer
                    errorAppt.PriorApptDate = ExistingAppointment.start
                    errorAppt.CurrentApptDate = NewAppointment.start
                    errorAppt.ApptTime = NewAppointment.start
                    errorAppt.ApptEnd = NewAppointment.end
                    errorAppt.RecurType = NewAppointment.recurrenceType
                    errorAppt.RecurEndDate = NewAppointment.recurrenceEnd

                    If IsDate(errorAppt.CurrentApptDate) Then
                        errorAppt.PrepYearMonthDay = NewAppointment.preparer & NewAppointment.start.ToString("yyyy") & NewAppointment.start.ToString("MM") & NewAppointment.start.ToString("dd")
                    Else
                        errorAppt.PrepYearMonthDay = ""
                    End If

                    allApptsSorted.Add(errorAppt)

                    'Save the appointment
                    SaveRow(NewAppointment)

                Else
                    'add to the error list with explanation
                    NewAppointment = ExistingAppointment
                    ' The source appointment fills the row, so the prior and current dates both
                    ' show the original start. Nothing is saved for it.
                    errorAppt = New BatchReportData
                    errorAppt.RecordNumber = NewAppointment.recordNumber
                    'get the client name
                    If NewAppointment.privateFlag Then
                        'private appt
                        errorAppt.ClientName = "Private"
                    Else
                        errorAppt.ClientName = NewAppointment.firstName.Trim & " " & NewAppointment.lastName.Trim & " " & NewAppointment.companyName.Trim
                    End If
                    errorAppt.Phone = NewAppointment.phoneDay
                    errorAppt.Email = NewAppointment.email
                    errorAppt.Preparer = NewAppointment.preparer
                    errorAppt.PriorApptDate = ExistingAppointment.start
                    errorAppt.CurrentApptDate = NewAppointment.start
                    errorAppt.ApptTime = NewAppointment.start
                    errorAppt.ApptEnd = NewAppointment.end
                    errorAppt.RecurType = NewAppointment.recurrenceType
                    errorAppt.RecurEndDate = NewAppointment.recurrenceEnd
                    errorAppt.Explanation = "No available day found within a week."

                    If IsDate(errorAppt.CurrentApptDate) Then
                        errorAppt.PrepYearMonthDay = NewAppointment.preparer & NewAppointment.start.ToString("yyyy") & NewAppointment.start.ToString("MM") & NewAppointment.start.ToString("dd")
                    Else
                        errorAppt.PrepYearMonthDay = ""
                    End If

                    errorAppts.Add(errorAppt)

                End If

            Next
            'Create a report of new appointments that have been created
            If CYAppointmentStartList.Count > 0 Then
                ' Runs only when something was in range. It also renders error rows, so a batch in
                ' which every appointment failed still produces a report.
                createReport()

                bReturn = True

            Else
                bReturn = False
            End If

            Return bReturn
        Catch ex As Exception
            ' SaveRow writes each appointment as it goes, so appointments saved before the failure
            ' remain in the items file.
            MsgBox("Error = " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' AddYearDate is ByRef, so the adjustments below also change the caller's date. The result is
    ''' a field-by-field copy with a new start and end, or Nothing when the search below finds no
    ''' allowed day.
    ''' </summary>
    Private Function ConvertAppointments(ByRef AppointmentItem As CYAppointment, ByRef AddYearDate As Date) As CYAppointment

        Dim NewAppointment As New CYAppointment
        Dim bDate As Boolean = True
        Dim TempDate As Date

        'Check the keep dates or dayofweek option
        'If keep dates is selected then make sure that the same date is kept
        'If keep DayOfWeek is selected then make sure that the next year day of week is the same
        'If this is a leap year and it is the 29th of February see if a year can be moved forward or backwards.
        If KeepDayOfWeek = True Then
            'Do nothing - if the dates overlap then appointments with conflicting times will not be added.
            If System.DateTime.IsLeapYear(AppointmentItem.start.Year) Then
                ' AddYears turned 29 February into 28 February; one day forward gives 1 March.
                If AppointmentItem.start.Month = 2 And AppointmentItem.start.Day = 29 Then
                    'Move the date forward to to the next working day
                    AddYearDate = AddYearDate.AddDays(1)
                Else
                    ' The year from a leap-year date after February to the same date next year is
                    ' 365 days, so stepping back one day restores the weekday. From January or
                    ' February the span includes 29 February (366 days), so the code steps back
                    ' two. For example, 10 January moves two weekdays later and is stepped back
                    ' two days.
                    If AddYearDate.Month > 2 Then
                        AddYearDate = AddYearDate.AddDays(-1)
                    Else
                        AddYearDate = AddYearDate.AddDays(-2)
                    End If
                End If
            Else
                ' Going into a leap year, a date after February spans 366 days and needs two days
                ' back; January and February dates span 365 days and need one.
                If System.DateTime.IsLeapYear(AddYearDate.Year) Then
                    If AddYearDate.Month > 2 Then
                        AddYearDate = AddYearDate.AddDays(-2)
                    Else
                        AddYearDate = AddYearDate.AddDays(-1)
                    End If
                Else
                    ' 365 days is 52 weeks plus one day, so a Tuesday becomes a Wednesday, and one
                    ' day back restores Tuesday.
                    AddYearDate = AddYearDate.AddDays(-1)
                End If
            End If
        Else
            'If keep dates is selected then a slight adjustment to the appointment date may be required if
            'it lands on a weekend or you change a non leap year to a leap year and on the second day of March
            'there is a weekend appointment.
            'If it is a leap year and the appointment is on the 29th of February you will only add 366 days.
            'If it is not a leap year then the appointment may need to be adjusted by a day so that it lands on the weekend and not a holiday.
            If System.DateTime.IsLeapYear(AppointmentItem.start.Year) Then

                ' In keep-dates mode none of these branches alters the date. AddDays(0) leaves 29
                ' February as the 28 February that AddYears produced.
                If AppointmentItem.start.Month = 2 And AppointmentItem.start.Day = 29 Then
                    'Don't do anything becasuse it will be on the same date next year.
                    AddYearDate = AddYearDate.AddDays(0)

                Else
                    If AddYearDate.Month > 2 Then

                    Else

                    End If

                End If
            Else

            End If
        End If


        'Loop through to see if a conflict exists

        TempDate = AddYearDate
        ' TempDate anchors the seven-day limit on the search below.
        bDate = True

        ' bDate True means the current candidate still needs testing. A rejected day moves one
        ' step and loops; an accepted day sets bDate False and exits. For example, a Saturday
        ' candidate with Saturday and Sunday off and Monday on, going forward, ends on that Monday
        ' after two steps.
        While bDate
            Select Case AddYearDate.DayOfWeek
                Case DayOfWeek.Sunday
                    If Me.Sunday = False Then
                        bDate = False
                    End If
                Case DayOfWeek.Monday
                    If Me.Monday = False Then
                        bDate = False
                    End If
                Case DayOfWeek.Tuesday
                    If Me.Tuesday = False Then
                        bDate = False
                    End If
                Case DayOfWeek.Wednesday
                    If Me.Wednesday = False Then
                        bDate = False
                    End If
                Case DayOfWeek.Thursday
                    If Me.Thursday = False Then
                        bDate = False
                    End If
                Case DayOfWeek.Friday
                    If Me.Friday = False Then
                        bDate = False
                    End If
                Case DayOfWeek.Saturday
                    If Me.Saturday = False Then
                        bDate = False
                    End If
                Case Else
                    bDate = False
            End Select

            'Is the day on the calendar or an admin day
            If bDate = True Then

                ' Both sides are formatted to a day string, so a not-available entry at any hour
                ' blocks the whole day.
                Dim AddYearDateString As String = AddYearDate.ToString("dd/MM/yyyy")
                Dim ConflictingAdminDate = NotAvailableDates.FindAll(Function(x As Date) x.ToString("dd/MM/yyyy") = AddYearDateString)

                If ConflictingAdminDate.Count > 0 Then
                    bDate = False
                End If
            End If

            ' RollBack alone chooses the direction; any other setting searches forward.
            If bDate = False Then
                'Try the previous or the next day
                If RollBack = True Then
                    AddYearDate = AddYearDate.AddDays(-1)
                Else
                    AddYearDate = AddYearDate.AddDays(1)
                End If
                ' Reset so the loop tests the newly chosen day.
                bDate = True
            Else
                ' Accepted: clearing the flag ends the loop with AddYearDate as the chosen day.
                bDate = False
            End If
            'Don't process more than a week away
            If AddYearDate > TempDate.AddDays(7) Or AddYearDate < TempDate.AddDays(-7) Then
                ' The check follows every step. Going forward, days +0 to +7 are tried (eight
                ' candidates), and a step to +8 returns Nothing; going back is symmetric.
                Return Nothing
            End If

        End While

        'Add the appointment to the list to save
        ShallowCopy(NewAppointment, AppointmentItem)
        ' ShallowCopy has already copied every other field, record number included. Only the
        ' timing fields and the three flags below are changed.
        NewAppointment.start = AddYearDate
        ' The end takes the new start's calendar day and the old end's time of day.
        NewAppointment.end = GetEndDate(AddYearDate, AppointmentItem.end)
        ' New records are flagged as batch-created and marked as neither exported nor imported.
        NewAppointment.batch = True
        NewAppointment.exported = False
        NewAppointment.imported = False
        Return NewAppointment

    End Function


    ''' <summary>
    ''' Joins the new start's short date and the old end's short time into text, which Visual Basic
    ''' converts back to a Date under the current culture. Precision beyond what the short time
    ''' pattern shows is lost.
    ''' </summary>
    Private Function GetEndDate(sNewStartDate As Date, sPriorEndDate As Date) As Date

        Dim sNewEndDate As Date = sNewStartDate.ToShortDateString & " " & sPriorEndDate.ToShortTimeString

        Return sNewEndDate

    End Function
    ''' <summary>
    ''' Unlike ConvertAppointments, this path never returns Nothing and does not test weekday flags
    ''' or not-available dates. Only the start, end and recurrence end are moved.
    ''' </summary>
    Private Function ConvertAppointmentsRecur(ByRef AppointmentItem As CYAppointment, ByRef AddYearDate As Date) As CYAppointment
        'Add the recurring appointment to the list to save and do not generate recur instances.

        Dim NewAppointment As New CYAppointment
        ' Captured from the AddYears result before any adjustment, so the monthly tests below use
        ' the unadjusted month and day.
        Dim mMonth As Integer = AddYearDate.Month
        Dim mDay As Integer = AddYearDate.Day
        Dim sNewAppointmentRecurEnd As Date

        'Figure out if the recurrence was disabled
        Select Case AppointmentItem.recurrenceType
            ' Daily recurrences keep the plain AddYears date.
            Case TypeOfRecurrence.Daily
                'do nothing
            Case TypeOfRecurrence.Weekly, "W" ' the scheduler stores a weekly recurrence as "W"
                'See if the appointment is on Leap day
                If System.DateTime.IsLeapYear(AppointmentItem.start.Year) Then
                    ' From a leap year, dates after February and 29 February span 365 days (one
                    ' back), earlier dates 366 (two back).
                    If AddYearDate.Month > 2 Or (AppointmentItem.start.Month = 2 And AppointmentItem.start.Day = 29) Then
                        ' For example, 29 February shifts to 28 February, 365 days on; one day
                        ' back gives 27 February, 364 days on, the same weekday.
                        AddYearDate = AddYearDate.AddDays(-1)
                    Else
                        AddYearDate = AddYearDate.AddDays(-2)
                    End If
                ElseIf System.DateTime.IsLeapYear(AddYearDate.Year) Then
                    ' Into a leap year, dates after February span 366 days (two back), earlier
                    ' dates 365 (one back).
                    If AddYearDate.Month > 2 Then
                        AddYearDate = AddYearDate.AddDays(-2)
                    Else
                        AddYearDate = AddYearDate.AddDays(-1)
                    End If
                Else
                    ' Neither year is leap: 365 days, so one day back keeps the weekday.
                    AddYearDate = AddYearDate.AddDays(-1)
                End If
            ' Monthly recurrences are adjusted according to how the month position is stored in
            ' weekOfMonth.
            Case TypeOfRecurrence.Monthly
                Select Case AppointmentItem.weekOfMonth
                    ' The AddYears date is kept, so the same day number recurs.
                    Case WeekOfMonth.DayOfMonth
                        'Do nothing - keep the same date of month

                    Case WeekOfMonth.DayOfWeek
                        'Find the same day of the week on next year
                        AddYearDate = AddYearDate.AddDays(-1)
                        ' Traced net moves: most days in January or February end one day back, and
                        ' most later months two days back. Day 1 gains a week: net +6 early in the
                        ' year and +5 later. Day 2 after February also nets +5. Day 8 nets +6 in
                        ' January or February and +5 later, and day 9 after February nets +5.
                        If mDay = 1 Then
                            AddYearDate = AddYearDate.AddDays(7)
                        End If

                        'Test if the leap year appointment has shifted a month because someone manually mmoved it forward
                        'and test for moving appointments forward one month should be rejected
                        If mDay = 2 And mMonth > 2 Then
                            AddYearDate = AddYearDate.AddDays(7)
                            'resolve leap year recurring the 2nd weekday whether it is leap year this year or next year
                        End If

                        If mMonth > 2 Then
                            'Test if this is a leap year and if the leap day has pushed the appt into the next week
                            AddYearDate = AddYearDate.AddDays(-1)
                            If mDay = 9 Or mDay = 8 Then
                                AddYearDate = AddYearDate.AddDays(7)
                            End If
                        Else
                            'Test if this is a leap year and if the leap day has pushed the appt into the next week
                            If mDay = 8 Then
                                AddYearDate = AddYearDate.AddDays(7)
                            End If
                        End If

                    ' Only a shifted 29 February is touched here; every other date keeps the
                    ' AddYears result.
                    Case WeekOfMonth.LastDayOfMonth
                        'Adjust the leap day
                        If mMonth = 2 And mDay = 29 Then
                            AddYearDate = AddYearDate.AddDays(-1)
                        End If
                End Select
            ' Any other recurrence type keeps the AddYears date.
            Case Else
                'do nothing

        End Select

        'Add the appointment to the list to save
        ShallowCopy(NewAppointment, AppointmentItem)
        ' The recurrence end moves by a calendar year, independent of the weekday adjustments
        ' applied to the start.
        sNewAppointmentRecurEnd = AppointmentItem.recurrenceEnd.AddYears(1)
        NewAppointment.recurrenceEnd = sNewAppointmentRecurEnd
        ' Replaces the value just set: it keeps the shifted end date but takes its time of day
        ' from the appointment's end time.
        NewAppointment.recurrenceEnd = GetEndDate(sNewAppointmentRecurEnd, AppointmentItem.end)
        ' For weekly recurrences, the weekday-preserving date computed above becomes the new
        ' start.
        NewAppointment.start = AddYearDate
        NewAppointment.end = GetEndDate(AddYearDate, AppointmentItem.end)
        NewAppointment.batch = True
        NewAppointment.exported = False
        NewAppointment.imported = False
        Return NewAppointment

    End Function

    ''' <summary>
    ''' Returns a row for the first non-deleted item of the same preparer (case-insensitive) whose
    ''' times overlap, skipping the given record number, or Nothing. A blank record number becomes
    ''' -1, so no item is skipped, and a non-numeric one throws in Convert.ToInt32.
    ''' </summary>
    Public Function CheckIfPreparerHasConflictingAppt(sStartDate As Date, sEndDate As Date, sPrep As String, sSendRecNum As String) As BatchReportData

        Dim sTempID As String = ""
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        Dim iSendRecNum As Integer = -1
        Dim batchListAppt As BatchReportData = Nothing

        If sSendRecNum.Trim <> "" Then
            iSendRecNum = Convert.ToInt32(sSendRecNum)
        End If


        With MainCalItems

            ' Items that merely touch are not conflicts, because the tests are strict except for
            ' equal starts or equal ends. An existing 9:00 to 10:00 item and a new 10:00 to 11:00
            ' appointment pass every test and do not clash. A new 8:00 to 12:00 appointment does
            ' clash, through the enclosing case.
            Dim myAppts = .FindAll(Function(g) (g.preparer.ToLower = sPrep.ToLower) And
                                    ((sStartDate.CompareTo(g.StartDate) > 0 And sStartDate.CompareTo(g.EndDate) < 0) Or
                                    (sEndDate.CompareTo(g.StartDate) > 0 And sEndDate.CompareTo(g.EndDate) < 0) Or
                                    (sStartDate.CompareTo(g.StartDate) = 0) Or
                                    (sEndDate.CompareTo(g.EndDate) = 0) Or
                                    (sStartDate.CompareTo(g.StartDate) < 0 And sEndDate.CompareTo(g.EndDate) > 0) Or
                                    (sStartDate.CompareTo(g.StartDate) > 0 And sEndDate.CompareTo(g.EndDate) < 0)) And
                                    g.recordNumber <> iSendRecNum And g.deleted = False)
            ' Only the first match is used, so the report names one clashing item even when
            ' several overlap.
            For Each thisAppt As Calendar.CalendarItem In myAppts
                batchListAppt = New BatchReportData
                batchListAppt.RecordNumber = thisAppt.recordNumber.ToString
                batchListAppt.ClientName = thisAppt.AllNames
                batchListAppt.Phone = thisAppt.phoneDay
                batchListAppt.Email = thisAppt.email
                batchListAppt.Preparer = thisAppt.preparer
                ' A calendar item has no earlier date of its own, so the prior date is left blank.
                batchListAppt.PriorApptDate = ""
                batchListAppt.CurrentApptDate = thisAppt.StartDate
                batchListAppt.ApptTime = thisAppt.StartDate
                batchListAppt.ApptEnd = thisAppt.EndDate

                Exit For
            Next

        End With

        Return batchListAppt

    End Function

    ''' <summary>
    ''' Keeps non-deleted records whose start lies inclusively between BeginDate and EndDate.
    ''' Matches are appended, so the caller must start with an empty list.
    ''' </summary>
    Public Sub GetAppointmentsRange()

        'Get the appointments within the time range and assign them to the effective list.
        Dim myAppts = CYAppointmentAllList.FindAll(Function(s) (s.start >= _BeginDate And s.start <= _EndDate) And s.deleted = False)
        For Each thisAppt In myAppts
            CYAppointmentStartList.Add(thisAppt)
        Next

    End Sub
    ''' <summary>
    ''' Lower bound only: every non-deleted record from sDate onward is appended, with no end limit.
    ''' </summary>
    Public Sub GetAppointmentsRangePYandFuture(sDate As Date)

        'Get the appointments from the given date on and assign them to the effective list.
        Dim myAppts = PYAppointmentAllList.FindAll(Function(s) ((s.start >= sDate) And s.deleted = False))
        For Each thisAppt In myAppts
            PYAppointmentStartList.Add(thisAppt)
        Next

    End Sub

    ''' <summary>
    ''' Replaces PYAppointmentAllList with the parsed contents of FilePath plus ScheduleFileName. In
    ''' SaveAndContinue mode, bad lines are skipped and reported, so the result holds only the
    ''' records that parsed.
    ''' </summary>
    Public Sub LoadAllPYAppointments()
        'Open the file
        Dim engine As FileHelperEngine(Of PYAppointment) = New FileHelperEngine(Of PYAppointment)()
        engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue

        PYAppointmentAllList = New Generic.List(Of PYAppointment)

        ' No separator is inserted, so FilePath must end with one. This reads the same file as
        ' LoadAllAppointments.
        Dim sFiletoRead As String = _FilePath & _ScheduleFileName

        Dim result As PYAppointment() = engine.ReadFile(sFiletoRead)

        If engine.ErrorManager.HasErrors Then

            ' Each unreadable line produces its own message box, so a badly damaged file raises
            ' one dialog per bad record.
            For Each err As ErrorInfo In engine.ErrorManager.Errors
                Dim errorSb As New StringBuilder()
                errorSb.Append("There was an error reading record number ")
                errorSb.Append(err.LineNumber.ToString() & " This appointment will need to be re-entered.  ")

                errorSb.Append(" record contents: ")
                errorSb.Append(vbNewLine)
                ' NUL characters are replaced so that the record text can be shown in the message.
                errorSb.Append(err.RecordString.Replace(Chr(0), " ").Trim())
                MsgBox(errorSb.ToString())
            Next
        End If

        For Each itm In result
            'For each of the file load the appointments into memory
            'Check for an issue with the leading trailing space with recur and groups
            If Not IsNothing(itm.recurrenceGUID) Then
                If itm.recurrenceGUID.Length > 0 Then
                    ' Only the first character is tested: a NUL-padded field is cleared entirely,
                    ' so later blank checks treat it as having no recurrence.
                    If itm.recurrenceGUID(0) = Chr(0) Then
                        itm.recurrenceGUID = ""
                    End If
                End If
            End If
            If Not IsNothing(itm.groupGUID) Then
                If itm.groupGUID.Length > 0 Then
                    If itm.groupGUID(0) = Chr(0) Then
                        itm.groupGUID = ""
                    End If
                End If
            End If
            'Load the group flag if need be.
            If itm.batch Then
                ' groupFlag is only set to True here, never cleared, and only for batch records
                ' that have a group GUID.
                If itm.groupGUID.Trim <> "" Then
                    itm.groupFlag = True
                End If
            End If
            PYAppointmentAllList.Add(itm)
        Next

    End Sub

    ''' <summary>
    ''' Same procedure as LoadAllPYAppointments, but fills CYAppointmentAllList with CYAppointment
    ''' records from the same file path.
    ''' </summary>
    Public Sub LoadAllAppointments()
        'Open the file
        Dim engine As FileHelperEngine(Of CYAppointment) = New FileHelperEngine(Of CYAppointment)()
        engine.ErrorManager.ErrorMode = ErrorMode.SaveAndContinue

        CYAppointmentAllList = New Generic.List(Of CYAppointment)

        Dim sFiletoRead As String = _FilePath & _ScheduleFileName

        Dim result As CYAppointment() = engine.ReadFile(sFiletoRead)

        If engine.ErrorManager.HasErrors Then

            For Each err As ErrorInfo In engine.ErrorManager.Errors
                Dim errorSb As New StringBuilder()
                errorSb.Append("There was an error reading record number ")
                errorSb.Append(err.LineNumber.ToString() & " This appointment will need to be re-entered.  ")

                errorSb.Append(" record contents: ")
                errorSb.Append(vbNewLine)
                errorSb.Append(err.RecordString.Replace(Chr(0), " ").Trim())
                MsgBox(errorSb.ToString())
            Next
        End If

        For Each itm In result
            'For each of the file load the appointments into memory
            'Check for an issue with the leading trailing space with recur and groups
            If Not IsNothing(itm.recurrenceGUID) Then
                If itm.recurrenceGUID.Length > 0 Then
                    ' A NUL first character blanks the GUID, so RunBatch sends the record through
                    ' ConvertAppointments rather than the recurrence path.
                    If itm.recurrenceGUID(0) = Chr(0) Then
                        itm.recurrenceGUID = ""
                    End If
                End If
            End If
            If Not IsNothing(itm.groupGUID) Then
                If itm.groupGUID.Length > 0 Then
                    If itm.groupGUID(0) = Chr(0) Then
                        itm.groupGUID = ""
                    End If
                End If
            End If
            'Load the group flag if need be.
            If itm.batch Then
                ' Trim here assumes groupGUID is not Nothing for batch records; the NUL check
                ' above does not guard that case.
                If itm.groupGUID.Trim <> "" Then
                    itm.groupFlag = True
                End If
            End If
            CYAppointmentAllList.Add(itm)
        Next

    End Sub


    ''' <summary>
    ''' Copies every option RunBatch relies on from the batch form: weekday flags, roll and keep
    ''' choices, the date range, the not-available days and the folder to read.
    ''' </summary>
    Private Sub getControlSettings()

        'get all of the options from the batch form
        _Monday = FrmBatchSchedule.chkMonday.Checked
        _Tuesday = FrmBatchSchedule.chkTuesday.Checked
        _Wednesday = FrmBatchSchedule.chkWednesday.Checked
        _Thursday = FrmBatchSchedule.chkThursday.Checked
        _Friday = FrmBatchSchedule.chkfriday.Checked
        _Saturday = FrmBatchSchedule.chkSaturday.Checked
        _Sunday = FrmBatchSchedule.chkSunday.Checked

        ' The form's rbtnRollPrev selection becomes RollBack, the only direction setting
        ' ConvertAppointments reads.
        _RollBack = FrmBatchSchedule.rbtnRollPrev.Checked
        _RollForward = FrmBatchSchedule.rbtnRollForward.Checked
        _KeepDates = FrmBatchSchedule.rbtnKeepDates.Checked
        _KeepDayOfWeek = FrmBatchSchedule.rbtnKeepDays.Checked

        _BeginDate = FrmBatchSchedule.BeginDateDTP.Value
        _EndDate = FrmBatchSchedule.EndDateDTP.Value


        _NotAvailableDates = New List(Of Date)
        Dim NotAvailableDate As Date

        ' Each row's first cell is converted to Date implicitly; ConvertAppointments compares only
        ' the day part.
        For i As Integer = 0 To (FrmBatchSchedule.dgNotAvailableDates.Rows.Count - 1)
            NotAvailableDate = FrmBatchSchedule.dgNotAvailableDates.Rows(i).Cells(0).Value
            _NotAvailableDates.Add(NotAvailableDate)
        Next

        ' Becomes the folder both loaders read. ScheduleFileName is appended directly, so the
        ' selected path needs a trailing separator.
        _FilePath = FrmBatchSchedule.SelectedPath

        Dim TestCount As Integer

        TestCount = MainCalItems.Count

    End Sub

    ''' <summary>
    ''' Turns one appointment into a calendar item and writes it at once, so each appointment is
    ''' saved as soon as it is processed. An exception shows a message and returns, letting the
    ''' batch continue with the next appointment.
    ''' </summary>
    Private Sub SaveRow(AppointmentIn As CYAppointment)

        Try

            'Save the appointment to the calendar
            Dim iNewRecordNumber As Integer = MainCalItems.Count
            Dim ApptItem As New Calendar.CalendarItem(Calendar1, AppointmentIn)
            MainCalItems.Add(ApptItem)
            ' This replaces the record number copied from the source appointment, which the
            ' conflict check has already used.
            ApptItem.recordNumber = iNewRecordNumber
            ' If this write throws, the item has already been added to MainCalItems and stays
            ' there.
            ApplicationCode.SaveRecord(iNewRecordNumber, MainCalItems, ItemsFile)

        Catch ex As Exception
            MsgBox("Error in SaveRow = " & ex.Message)
        End Try

    End Sub

    ' Create the page to display the items.

    Public Function createReport() As Boolean
        ' Returns False, after showing a message, when the report cannot be written.
        Dim page_text As String

        'Sort by prepyearmonthday
        Dim allSortedList = _allApptsSorted.OrderBy(Function(s) s.PrepYearMonthDay)
        ' OrderBy is stable, so rows with equal keys keep their batch order. The all-appointments
        ' list includes conflicting appointments, so the summary's success count counts them too.
        Dim conflictSortedList = _conflictApptsSorted.OrderBy(Function(s) s.PrepYearMonthDay)

        Dim savehtmlfile As String
        Dim writer As StreamWriter

        Try
            'Add a summary to the top
            page_text = "<html>                                                 " & Environment.NewLine &
                "<head><title>Batch Created Appointment</title></head>        " & Environment.NewLine &
                "<style type=""text/css"">  " & Environment.NewLine &
                "table.sample {                                         " & Environment.NewLine &
                "   border-width: 0px 0px 0px 0px;                      " & Environment.NewLine &
                "   border-spacing: 0px;                                " & Environment.NewLine &
                "   border-style: none none none none;                  " & Environment.NewLine &
                "   border-color: white white white white;              " & Environment.NewLine &
                "   border-collapse: collapse;                          " & Environment.NewLine &
                "   background-color: white;                            " & Environment.NewLine &
                "}                                                      " & Environment.NewLine &
                "table.sample th {                                      " & Environment.NewLine &
                "   border-width: 1px 1px 1px 1px;                      " & Environment.NewLine &
                "   padding: 1px 1px 1px 1px;                           " & Environment.NewLine &
                "   border-style: solid solid solid solid;              " & Environment.NewLine &
                "   border-color: gray gray gray gray;                  " & Environment.NewLine &
                "   background-color: white;                            " & Environment.NewLine &
                "   -moz-border-radius: 0px 0px 0px 0px;                " & Environment.NewLine &
                "}                                                      " & Environment.NewLine &
                "table.sample td {                                      " & Environment.NewLine &
                "   border-width: 1px 1px 1px 1px;                      " & Environment.NewLine &
                "   padding: 2px 2px 2px 2px;                           " & Environment.NewLine &
                "   border-style: solid solid solid solid;              " & Environment.NewLine &
                "   border-color: gray gray gray gray;                  " & Environment.NewLine &
                "   -moz-border-radius: 0px 0px 0px 0px;                " & Environment.NewLine &
                "   font-size:10pt;                                     " & Environment.NewLine &
                "}                                                      " & Environment.NewLine &
                "</style>                                               " & Environment.NewLine &
                "                                                       " & Environment.NewLine &
                "<body>                                                 " & Environment.NewLine &
                "<h2><center>Scheduler - Batch Created Appointments <br>" & Environment.NewLine &
                "Date: " & Now & " </h2></center>                     " & Environment.NewLine &
                "<hr size = ""5""><b>       " & Environment.NewLine &
                "<Font size=""4"">Summary </font></b>    <br>" & Environment.NewLine &
                _errorAppts.Count.ToString & " appointments were not generated (see explanation)<br>" & Environment.NewLine &
                conflictSortedList.Count.ToString & " appointments had conflicts (A duplicate appointment was created - please review.)<br>" & Environment.NewLine &
                allSortedList.Count.ToString & " new appointments generated successfully<br>" & Environment.NewLine

            ' The not-created table appears only when some appointment had no allowed day within a
            ' week.
            If _errorAppts.Count > 0 Then

                'Display a grid with all of the info
                page_text &= "<hr>                                                                                         " & Environment.NewLine &
                    "<b><Font size=""4"">Appointments Not Created </font></b>         " & Environment.NewLine &
                    "    <TABLE class=""sample"">                                     " & Environment.NewLine &
                    "         <tr>   <td                                           bgcolor=""BEIGE""><b>Client Name    </b></td>" & Environment.NewLine &
                    "                <td                                           bgcolor=""BEIGE""><b>Phone          </b></td>" & Environment.NewLine &
                    "                <td                                           bgcolor=""BEIGE""><b>Email          </b></td>" & Environment.NewLine &
                    "                <td                                           bgcolor=""BEIGE""><b>Preparer       </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Prior Appt     </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Appt Time      </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Explanation    </b></td>" & Environment.NewLine &
                    "         </tr>                                                                               " & Environment.NewLine

                ' Each row shows the original start twice, since failed rows were filled from the
                ' source appointment.
                For Each itm In _errorAppts

                    page_text &= "         <tr><td                                          >" & itm.ClientName & "</td>           " & Environment.NewLine &
                        "             <td nowrap = ""nowrap"">" & itm.Phone & "</td>           " & Environment.NewLine &
                        "             <td                                          >" & itm.Email & "</td>           " & Environment.NewLine &
                        "             <td                                          >" & itm.Preparer & "</td>           " & Environment.NewLine &
                        "             <td nowrap = ""nowrap"">" & itm.PriorApptDate & "</td>           " & Environment.NewLine &
                        "             <td nowrap = ""nowrap"">" & itm.CurrentApptDate & "</td>      " & Environment.NewLine &
                        "             <td                                          >" & itm.Explanation & "</td> " & Environment.NewLine &
                        "         </tr>                           " & Environment.NewLine

                Next itm

                ' Each table is closed before the next section starts, so sections stay
                ' independent.
                page_text &= "    </table>" & Environment.NewLine

            End If

            'Add table of conflicting appointments
            If conflictSortedList.Count > 0 Then

                'Display a grid with all of the info
                page_text &= "<hr>                                                                                         " & Environment.NewLine &
                    "<b><Font size=""4"">Conflicting Appointments </font></b>         <i>(These overlap with another appointment)</i>                                              " & Environment.NewLine &
                    "    <TABLE class=""sample"">                                     " & Environment.NewLine &
                    "         <tr>   <td                                       bgcolor=""BEIGE""><b>Client Name    </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Phone          </b></td>" & Environment.NewLine &
                    "                <td                                       bgcolor=""BEIGE""><b>Email          </b></td>" & Environment.NewLine &
                    "                <td                                       bgcolor=""BEIGE""><b>Preparer       </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Prior Appt     </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Current Appt   </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Appt Start Time      </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Appt End Time      </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Recur </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Recur End Time      </b></td>" & Environment.NewLine &
                    "         </tr>                                                                               " & Environment.NewLine

                For Each itm In conflictSortedList

                    page_text &= "         <tr><td                                       >" & itm.ClientName & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.Phone & "</td>" & Environment.NewLine &
                        "             <td                                       >" & itm.Email & "</td>" & Environment.NewLine &
                        "             <td                                       >" & itm.Preparer & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.PriorApptDate & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.CurrentApptDate & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.ApptTime & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.ApptEnd & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.RecurType & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.RecurEndDate & "</td>" & Environment.NewLine &
                        "         </tr>" & Environment.NewLine

                Next itm

                page_text &= "    </table>" & Environment.NewLine

            End If

            'Add table of all appointments
            If allSortedList.Count > 0 Then

                'Display a grid with all of the info
                page_text &= "<hr>                                                                                         " & Environment.NewLine &
                    "<b><Font size=""4"">All Appointments </font></b>                 " & Environment.NewLine &
                    "    <TABLE class=""sample"">                                     " & Environment.NewLine &
                    "         <tr>   <td                                       bgcolor=""BEIGE""><b>Client Name    </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Phone          </b></td>" & Environment.NewLine &
                    "                <td                                       bgcolor=""BEIGE""><b>Email          </b></td>" & Environment.NewLine &
                    "                <td                                       bgcolor=""BEIGE""><b>Preparer       </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Prior Appt     </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Current Appt   </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Appt Start Time      </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Appt End Time      </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Recur </b></td>" & Environment.NewLine &
                    "                <td nowrap =""nowrap""bgcolor=""BEIGE""><b>Recur End Time      </b></td>" & Environment.NewLine &
                    "         </tr>                                                                               " & Environment.NewLine

                For Each itm In allSortedList

                    page_text &= "         <tr><td                                       >" & itm.ClientName & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.Phone & "</td>" & Environment.NewLine &
                        "             <td                                       >" & itm.Email & "</td>" & Environment.NewLine &
                        "             <td                                       >" & itm.Preparer & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.PriorApptDate & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.CurrentApptDate & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.ApptTime & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.ApptEnd & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.RecurType & "</td>" & Environment.NewLine &
                        "             <td nowrap =""nowrap"">" & itm.RecurEndDate & "</td>" & Environment.NewLine &
                        "         </tr>" & Environment.NewLine

                Next itm

                page_text &= "    </table>" & Environment.NewLine

            End If

            ' End the page.

            page_text += " </body></html>"

            'Write the file
            savehtmlfile = _ItemsFile.DirectoryName & "\SchBatch.html"
            ' The previous report is removed first; opening the writer without append would
            ' overwrite it as well.
            If My.Computer.FileSystem.FileExists(savehtmlfile) Then
                My.Computer.FileSystem.DeleteFile(savehtmlfile)
            End If
            writer = New StreamWriter(savehtmlfile, False)
            writer.Write(page_text)
            writer.Flush()
            ' Flushing and closing completes the file before the method returns True.
            writer.Close()

        Catch ex As Exception
            ' A failure to write the report leaves every appointment already saved.
            MsgBox("The report file could not be written: " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Copies fields, not properties, matched by name and exact type; static and non-public fields
    ''' are included and const fields are skipped. Auto-property backing fields are therefore copied
    ''' too. Reference-typed fields end up shared between the two objects. Here both sides are
    ''' CYAppointment, so every non-const field matches.
    ''' </summary>
    Public Shared Sub ShallowCopy(dest As Object, src As Object)
        Dim bindFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.[Static] Or BindingFlags.[Public] Or BindingFlags.NonPublic

        Dim destFields As FieldInfo() = dest.[GetType]().GetFields(bindFlags)

        Dim srcFields As FieldInfo() = src.[GetType]().GetFields(bindFlags)

        For Each srcField As FieldInfo In srcFields
            Dim destField As FieldInfo =
                    destFields.FirstOrDefault(Function([field]) [field].Name = srcField.Name)

            ' A destination field with the same name but a different type is left as it was.
            If (destField IsNot Nothing) AndAlso (Not destField.IsLiteral) Then
                If srcField.FieldType = destField.FieldType Then
                    destField.SetValue(dest, srcField.GetValue(src))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the number of source records converted, 0 when there were none, or -1 after showing
    ''' a message on an exception. It uses CYPath without setting it, so CYPath must already hold
    ''' the target folder.
    ''' </summary>
    Public Function UpdateSettings(sPathIn As String) As Integer

        'The actions which will happen with this button are as follows:
        '   1) Copy all of the admin settings items from the current folder and put them in the next years folder
        '   2) Truncate the files to remove associations to prior years.
        '   3) Create appointments for the next year.

        Dim bBackupFiles As Boolean
        Dim bFile As Boolean

        Dim iReturn As Integer = 0
        Dim slstContent As SchedulerSettings() = {}

        ' Stays Color.Empty when no admin settings file is found, and an admin file with no
        ' records also yields Color.Empty.
        Dim appColor As Color? = Color.Empty

        ' Passed to ConvertConfColor together with the confirmed appointment color.
        Dim destFileName As String = IO.Path.Combine(Application.StartupPath,
                                                     IO.Path.GetFileName(ColorsFile))

        ' This search runs outside the Try, so a failure to list or read the folder reaches the
        ' caller instead of returning -1.
        Dim allCurrentAdminSetFiles As String() = IO.Directory.GetFiles(sPathIn, "*.set", IO.SearchOption.TopDirectoryOnly)

        For Each fileName As String In allCurrentAdminSetFiles
            ' Only the first matching file is read, and only its first record's confirmed color is
            ' used.
            If fileName.Substring(fileName.Length - 9, 9).Equals(AdminFileName) Then
                slstContent = (New FileHelpers.FileHelperEngine(Of SchedulerSettings)).ReadFile(fileName)
                appColor = slstContent.Select(Function(a) Color.FromArgb(a.ConfirmedApptColor)).FirstOrDefault
                Exit For
            End If
        Next


        ' Everything from the backup onward reports failure as -1.
        Try

            'See if all of the admin files have been backed up
            bBackupFiles = BackupCYScheduleFile(False)

            ' False only when PYItemsFile is missing. No records are loaded in that case, and the
            ' conversion below works on whatever the list already holds.
            If bBackupFiles Then
                'Load the appointments into a list
                LoadAllPYAppointments()

                'Get all of the appointments in the range of dates for last year
                'Get the year
                Dim sTaxYear As Date = "01/01/" & _TaxYearPY
                ' Every non-deleted record from 1 January of that year onward is kept, with no end
                ' date.
                GetAppointmentsRangePYandFuture(sTaxYear)

            End If

            'Convert the PY Appointment to a CY Appointment
            CYAppointmentAllList = PYAppointmentStartList.ConvertAll(Function(c As PYAppointment) (
                                                    New CYAppointment With {
                                .changedButNotPushed = c.changedButNotPushed,
                                .AppointmentColor = If(c.changedButNotPushed = True, New ColorConversion().ConvertConfColor(appColor.GetValueOrDefault(), destFileName).ToArgb, c.AppointmentColor),
                                .apptType = c.apptType,
                                .batch = c.batch,
                                .city = c.city,
                                .clientStat = c.clientStat,
                                .comment = c.comment,
                                .companyName = c.companyName,
                                .crtByName = c.crtByName,
                                .deleted = c.deleted,
                                .email = c.email,
                                .end = c.end,
                                .eventApp = c.eventApp,
                                .eventId = c.eventId,
                                .exported = c.exported,
                                .extDay = c.extDay,
                                .extEve = c.extEve,
                                .firstName = c.firstName,
                                .GoogleColorId = c.GoogleColorId,
                                .groupFlag = c.groupFlag,
                                .groupGUID = c.groupGUID,
                                .imported = c.imported,
                                .lastName = c.lastName,
                                .phoneCell = c.phoneCell,
                                .phoneDay = c.phoneDay,
                                .phoneEve = c.phoneEve,
                                .preparer = c.preparer,
                                .privateFlag = c.privateFlag,
                                .recordNumber = c.recordNumber,
                                .recurrenceEnd = c.recurrenceEnd,
                                .recurrenceGUID = c.recurrenceGUID,
                                .recurrenceType = c.recurrenceType,
                                .reminder = c.reminder,
                                .showedUp = c.showedUp,
                                .ssn = c.ssn,
                                .st = c.st,
                                .start = c.start,
                                .street = c.street,
                                .weekDays = c.weekDays,
                                .weekOfMonth = c.weekOfMonth,
                                .zip = c.zip
                                                    }))


            ' The ConvertAll above copies fields one by one. Records with changedButNotPushed take
            ' their color from the admin confirmed color through ConvertConfColor; the rest keep
            ' their own color.
            Dim EffectiveAppt As CYAppointment
            For Each EffectiveAppt In CYAppointmentAllList

                ' SaveRow appends each record to MainCalItems and renumbers it by position, so the
                ' source record numbers are not kept.
                SaveRow(EffectiveAppt)

            Next

            'Copy the admin files
            Dim allAdminSetFiles As String() = IO.Directory.GetFiles(sPathIn, "*.set", IO.SearchOption.TopDirectoryOnly)
            ' Every .set file is copied into CYPath, replacing any existing copy.
            For Each fileName As String In allAdminSetFiles

                If System.IO.File.Exists(fileName) = True Then
                    System.IO.File.Copy(fileName, System.IO.Path.Combine(_CYPath, System.IO.Path.GetFileName(fileName)), True)
                    bFile = True
                End If
            Next

            'Copy the admin files
            Dim allAdminSet2Files As String() = IO.Directory.GetFiles(sPathIn, "*.set2", IO.SearchOption.TopDirectoryOnly)
            ' The .set2 copies must be in place before the settings pass below, which reads them
            ' from CYPath.
            For Each fileName As String In allAdminSet2Files

                If System.IO.File.Exists(fileName) = True Then
                    System.IO.File.Copy(fileName, System.IO.Path.Combine(_CYPath, System.IO.Path.GetFileName(fileName)), True)
                    bFile = True
                End If
            Next

            Dim allDashFiles As String() = IO.Directory.GetFiles(sPathIn, "*.dsh", IO.SearchOption.TopDirectoryOnly)
            ' Files with the .dsh extension are copied the same way.
            For Each fileName As String In allDashFiles

                If System.IO.File.Exists(fileName) = True Then
                    System.IO.File.Copy(fileName, System.IO.Path.Combine(_CYPath, System.IO.Path.GetFileName(fileName)), True)
                    bFile = True
                End If
            Next

            Dim allReminderFiles As String() = IO.Directory.GetFiles(sPathIn, "*.pls", IO.SearchOption.TopDirectoryOnly)
            ' Files with the .pls extension are copied the same way.
            For Each fileName As String In allReminderFiles

                If System.IO.File.Exists(fileName) = True Then
                    System.IO.File.Copy(fileName, System.IO.Path.Combine(_CYPath, System.IO.Path.GetFileName(fileName)), True)
                    bFile = True
                End If
            Next

            'Read and write the PrepSettings to the new file
            Dim allPrepSettingsFiles As String() = IO.Directory.GetFiles(sPathIn, "*.set", IO.SearchOption.TopDirectoryOnly)
            ' The loop takes names from the source folder but reads and rewrites the copies in
            ' CYPath. It pairs each with its name plus 2, so admin.set merges with admin.set2.
            For Each fileName As String In allPrepSettingsFiles
                If System.IO.File.Exists(fileName) = True Then
                    Dim PrepSettingsFile As String = System.IO.Path.Combine(_CYPath, System.IO.Path.GetFileName(fileName))
                    Dim PrepSettingsFile2 As String = System.IO.Path.Combine(_CYPath, System.IO.Path.GetFileName(fileName)) & "2"
                    ReadWriteSettings(PrepSettingsFile, PrepSettingsFile2)
                    bFile = True
                End If
            Next

            ' The count reported is that of the source list, not of the saves that succeeded.
            If Not PYAppointmentStartList Is Nothing Then
                If PYAppointmentStartList.Count > 0 Then
                    iReturn = PYAppointmentStartList.Count
                Else
                    iReturn = 0
                End If
            Else
                iReturn = 0
            End If


            Return iReturn

        Catch ex As Exception
            MsgBox("Error = " & ex.Message)
            ' Files copied before the failure remain in CYPath.
            iReturn = -1
            Return iReturn
        End Try

    End Function

    ''' <summary>
    ''' Returns False only when PYItemsFile is missing, and True when the items file is missing
    ''' (nothing copied) or after copying it. In update mode the items file is deleted after the
    ''' copy.
    ''' </summary>
    Private Function BackupCYScheduleFile(ByVal bProcessBatch As Boolean) As Boolean

        'Keep a copy of the current file.

        'Check that both files exist
        Dim CYAppt As String = ItemsFile.FullName
        Dim PYAppt As String = PYItemsFile.FullName

        If IO.File.Exists(PYAppt) Then
            If IO.File.Exists(CYAppt) Then
                ' Seconds since the start of 1970, measured in local time, make the backup name
                ' unique per second; a second run in the same second and mode overwrites the
                ' earlier backup.
                Dim sFileDate As Long = DateDiff("s", "01/1/1970 12:00:00 AM", Now)
                Dim sBackupFile As String = ""
                If bProcessBatch Then
                    ' Batch backups take the _B tag and update backups the _U tag, placed between
                    ' the base name and the extension.
                    sBackupFile = System.IO.Path.GetFileNameWithoutExtension(ItemsFile.Name) & "_B" & sFileDate & ItemsFile.Extension
                Else
                    sBackupFile = System.IO.Path.GetFileNameWithoutExtension(ItemsFile.Name) & "_U" & sFileDate & ItemsFile.Extension

                End If
                ' The backup goes into CYPath, which need not be the items file's own folder.
                IO.File.Copy(CYAppt, IO.Path.Combine(_CYPath, sBackupFile), True)
                If Not bProcessBatch Then
                    IO.File.Delete(CYAppt)
                End If
                Return True
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Rewrites the settings file as a single record: the first stored record, with LastFirst and
    ''' SSLType taken from the paired file when present. Records after the first are dropped, and
    ''' any read or write error is silently ignored.
    ''' </summary>
    Private Sub ReadWriteSettings(PrepSettingsFile As String, PrepSettingsFile2 As String)

        Dim PrepSetting As New SchedulerSettings

        If My.Computer.FileSystem.FileExists(PrepSettingsFile) Then
            Try

                Dim engine1 As FileHelperEngine
                Dim records1() As SchedulerSettings

                engine1 = New FileHelperEngine(GetType(SchedulerSettings))
                records1 = CType(engine1.ReadFile(PrepSettingsFile), SchedulerSettings())

                ' An empty file leaves PrepSetting as a new default record, which is then written
                ' back.
                If Not IsNothing(records1) Then
                    If records1.Length > 0 Then
                        PrepSetting = records1(0)
                    End If
                Else
                    'No prep settings - exit
                    Exit Sub
                End If

                'Read the 2 file to get the lastfirst and sslType settings

                Dim PrepSettings2 As New SchedulerSettings2

                ' Without a paired file, the settings are written back with their own LastFirst
                ' and SSLType.
                If My.Computer.FileSystem.FileExists(PrepSettingsFile2) Then
                    Try

                        Dim engine2 As FileHelperEngine
                        Dim records2() As SchedulerSettings2

                        engine2 = New FileHelperEngine(GetType(SchedulerSettings2))
                        records2 = CType(engine2.ReadFile(PrepSettingsFile2), SchedulerSettings2())

                        If Not IsNothing(records2) Then
                            If records2.Length > 0 Then
                                PrepSettings2 = records2(0)

                                'Update the two settings now
                                PrepSetting.LastFirst = PrepSettings2.LastFirst
                                PrepSetting.SSLType = PrepSettings2.SSLType

                            End If

                        Else
                            'Set them to default values.
                            PrepSetting.LastFirst = 0
                            ' Both settings fall back to 0 only when the paired file yields
                            ' Nothing; an empty array leaves them unchanged.
                            PrepSetting.SSLType = 0
                        End If

                    Catch

                    End Try
                End If

                'Save the new settings file.
                Dim TempEffectiveSchedulerSettingsItems(0) As SchedulerSettings
                ' One-element array, so the write replaces the file's contents with just this
                ' record.
                TempEffectiveSchedulerSettingsItems(0) = PrepSetting

                Dim engineWrite As FileHelperEngine
                engineWrite = New FileHelperEngine(GetType(SchedulerSettings))
                engineWrite.WriteFile(PrepSettingsFile, TempEffectiveSchedulerSettingsItems)


            Catch

            End Try
        Else
            'The file can not be found.

        End If


    End Sub

End Class

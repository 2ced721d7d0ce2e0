' Saves, regroups, expands into recurring series and deletes appointment rows held in
' mainWindow.items, where each CalendarItem's recordNumber is its index in that list and
' mainWindow.SaveRecord persists one index. Writes go through SaveSingleRow or the loops in
' SaveGroupRows and SaveRecurRows into SaveRow, which builds a CalendarItem from the shared
' newAppt buffer, stores it by index and pushes already-linked rows to the external calendar. Old
' rows are reused by record number where possible, and the rest are soft-deleted by setting
' deleted and clearing their group and recurrence fields. SetUpdatetype must run before
' GetUpdateType can report transitions, and SetGroupGUID must run before it for NoLongerGroup to
' count. SaveRecurRows must run before the recurring path of SaveGroupRows because it fills
' PrepRecurItems.
Imports System.Text
Imports System.Windows.Forms.Calendar
''' <summary>
''' State lives in mutable properties that the methods both read and overwrite; for example the
''' group save methods rewrite preparer, recordNumber and tempStartDate before each SaveSingleRow,
''' so property values after a call reflect the last row written, not the caller's input.
''' </summary>
Public Class SaveAppointment
    ''' <summary>
    ''' Requests passed into the dialog methods (Delete, Save) and the choices they hand back;
    ''' Cancel is each dialog's result when no recognised button and radio combination is chosen.
    ''' </summary>
    Public Enum ShowMessage
        Delete
        Save
        DeleteALL
        SaveAll
        DeleteOne
        SaveOne
        Cancel
        DeleteGroupAppointment
        DeleteAttendee
        SaveGroupAppointment
        SaveAttendee
        NotGroupAnymore
        SaveGroupNormally
    End Enum
    ''' <summary>
    ''' Classification of an edit. The first six members describe an item's shape (recurring,
    ''' grouped, or leaving a group); GetUpdateType maps them to the Delete or Update forms, and the
    ''' members from GroupAddingRecurGroup on name a change between the shape at load time and the
    ''' current one.
    ''' </summary>
    Public Enum UpdateType
        Normal
        RecurOnly
        GroupOnly
        RecurGroup
        NoLongerGroup
        NoLongerGroupRecur
        DeleteNormal
        DeleteRecurOnly
        DeleteGroupOnly
        DeleteRecurGroup
        DeleteNoLongerGroup
        DeleteNoLongerGroupRecur
        UpdateNormal
        UpdateRecurOnly
        UpdateGroupOnly
        UpdateRecurGroup
        UpdateNoLongerGroup
        UpdateNoLongerGroupRecur
        GroupAddingRecurGroup
        RecurGroupRemovingRecur
        NewRecurOnly
        NewGroupOnly
        NewRecurGroupOnly
        RecurSetToNone
        RecurGroupSetToNone
    End Enum
    ''' <summary>
    ''' Snapshot of one preparer's row in a group occurrence, used by SaveOneGroupAppointment and
    ''' SaveAllGroupAppointment: SaveRecord marks a preparer still selected, AddedPrep a selected
    ''' preparer with no existing row, and RecordNumber stays empty for added ones, so only rows
    ''' with AddedPrep False are converted to an index.
    ''' </summary>
    Private Class OneGroupApponiment
        Public GroupGUID As String
        Public Prep As String
        Public RecordNumber As String
        Public SaveRecord As Boolean
        Public AddedPrep As Boolean
        Public StartDate As Date
        Public EndDate As Date
        Public Exported As Boolean
        Public EventId As String
        Public EventApp As String

    End Class
    ''' <summary>
    ''' Owner of items, the list whose index equals each row's recordNumber, and of SaveRecord,
    ''' settings and loggedUser; every read and write in this class goes through it.
    ''' </summary>
    Public Property mainWindow As Form1
    Public Property apptWindow As ApptDetail
    Public Property oldAppt As CalendarItem
    ''' <summary>
    ''' Its SelectedItems, read as strings, are the preparers an appointment is saved for; more than
    ''' one selected makes a group, and the conflict checks may deselect entries.
    ''' </summary>
    Public Property PrepsLB As ListBox
    ''' <summary>
    ''' Start and end that SaveSingleRow and the series loops actually write; startDate is read only
    ''' by RecurGroupMessage.
    ''' </summary>
    Public Property tempStartDate As Date
    Public Property tempEndDate As Date
    ''' <summary>
    ''' Added to each generated occurrence start to get its end, so every occurrence of a rebuilt
    ''' series has the same length.
    ''' </summary>
    Public Property tempDurration As TimeSpan
    ''' <summary>
    ''' One buffer reused for every row: each save path overwrites only some fields before SaveRow,
    ''' so the rest carry over from the previous row, which is how all rows of a group or series
    ''' share the same client details.
    ''' </summary>
    Public Property newAppt As New CYAppointment
    ''' <summary>
    ''' Index in mainWindow.items to write; a value equal to items.Count makes SaveRow append a new
    ''' row.
    ''' </summary>
    Public Property newApptNumber As Integer
    Public Property recurDates As List(Of Date)
    Public Property SavedPrep As String
    Public Property SavedStartDate As Date
    Public Property SavedEndDate As Date
    ''' <summary>
    ''' IsRecur switches SaveGroupRows to its series path; IsGroup False lets SaveRecurRows
    ''' soft-delete leftover rows itself.
    ''' </summary>
    Public Property IsGroup As Boolean = False
    Public Property IsRecur As Boolean = False
    ''' <summary>
    ''' Set by RecurMessage: True when the user chose this and all future occurrences.
    ''' </summary>
    Public Property ChangAllRecur As Boolean = False
    Public Property NewRecurStartDate As Date = Nothing
    Public Property startDate As Date
    Public Property endDate As Date
    Public Property firstName As String
    Public Property lastName As String
    Public Property companyName As String
    Public Property preparer As String
    Public Property recordNumber As String
    ''' <summary>
    ''' recordNumber holds the edited row's index as text and is read with Val by two
    ''' FindSetPrepGroupItem overloads; currentRecordNumber is set by SaveSingleRow to the index
    ''' just written.
    ''' </summary>
    Public Property currentRecordNumber As String
    Public Property ssn As String
    Public Property phoneDay As String
    Public Property extDay As String
    Public Property phoneEve As String
    Public Property extEve As String
    Public Property phoneCell As String
    Public Property comment As String
    Public Property street As String
    Public Property city As String
    Public Property st As String
    Public Property zip As String
    Public Property email As String
    Public Property reminder As Boolean
    Public Property privateFlag As Boolean
    Public Property groupFlag As Boolean
    Public Property groupGUID As String
    Public Property clientStat As String
    Public Property apptType As String
    Public Property recurrenceEnd As Date
    Public Property recurrenceType As String
    Public Property recurrenceGUID As String
    Public Property weekDays As Integer
    Public Property weekOfMonth As Integer
    Public Property batch As Boolean
    Public Property imported As Boolean
    Public Property exported As Boolean
    Public Property showedUp As Boolean
    ''' <summary>
    ''' Group GUID of the loaded appointment as found by SetGroupGUID, emptied when no row carries
    ''' it; SaveGroupRows uses it to find the old rows in the UpdateNoLongerGroup case.
    ''' </summary>
    Public Property checkGroupGUID As String = ""
    ''' <summary>
    ''' Text that GroupMessage shows in front of the save question.
    ''' </summary>
    Public Property DirtyMessagePrefix As String = ""
    Public Property appointmentColor As Integer
    Public Property changedButNotPushed As Boolean
    Public Property crtByName As String
    ''' <summary>
    ''' Set by SaveSingleRow to the CalendarItem it last stored.
    ''' </summary>
    Public Property MainApptItem As CalendarItem = Nothing
    ''' <summary>
    ''' External event link and color copied into newAppt; SaveRow clears the link again for rows of
    ''' any preparer other than the logged-in user.
    ''' </summary>
    Public Property EventId As String
    Public Property EventApp As String
    Public Property GoogleColorId As String
    ''' <summary>
    ''' Last CalendarItem built by SaveRow; DeleteAppointmentRecur hands it to PushPull, so it is
    ''' whatever row was written most recently.
    ''' </summary>
    Private ci As CalendarItem = Nothing
    ''' <summary>
    ''' Set by SetGroupGUID when several preparers are selected, alongside groupFlag and groupGUID.
    ''' </summary>
    Private tempGroupFlag As Boolean = False
    Private tempGroupGUID As String = ""
    ''' <summary>
    ''' Rows written by the last SaveRecurRows, in generated date order; the recurring path of
    ''' SaveGroupRows replays these dates for each selected preparer, so SaveRecurRows must run
    ''' first on the same instance.
    ''' </summary>
    Private PrepRecurItems As List(Of CalendarItem)
    ''' <summary>
    ''' Set by SetGroupGUID when the loaded appointment belonged to a group of more than one row but
    ''' only one preparer is now selected; GetUpdateType reads it to return the NoLongerGroup kinds.
    ''' </summary>
    Private NoLongerGroup As Boolean = False
    ''' <summary>
    ''' Shape of the appointment as loaded, from SetUpdatetype; GetUpdateType compares the current
    ''' shape with it to report transitions.
    ''' </summary>
    Private _priorUpdateType As UpdateType
    ''' <summary>
    ''' Item given to SetUpdatetype, or Nothing for a new appointment; GetUpdateType classifies this
    ''' instead of oldAppt when bSetPrior is True.
    ''' </summary>
    Private _originalCalendarItem As CalendarItem
    ''' <summary>
    ''' Recurrence settings captured at load time by SetUpdatetype.
    ''' </summary>
    Private _priorRecurrenceEnd As Date
    Private _priorRecurrenceType As String
    Private _priorRecurrenceGUID As String
    Private _priorWeekDays As Integer
    Private _priorWeekOfMonth As Integer
    ''' <summary>
    ''' Copies every detail property into newAppt and writes it at newApptNumber through SaveRow.
    ''' The start and end come from tempStartDate and tempEndDate, and deleted is forced to False so
    ''' a reused index is revived. The group methods call this once per row after changing preparer,
    ''' index, start and GUID, so every other field repeats the current property values.
    ''' </summary>
    Public Sub SaveSingleRow()

        newAppt.start = tempStartDate
        newAppt.end = tempEndDate
        newAppt.firstName = firstName
        newAppt.lastName = lastName
        newAppt.companyName = companyName
        newAppt.preparer = preparer
        newAppt.recordNumber = newApptNumber
        newAppt.ssn = ssn
        newAppt.phoneDay = phoneDay
        newAppt.extDay = extDay
        newAppt.phoneEve = phoneEve
        newAppt.extEve = extEve
        newAppt.phoneCell = phoneCell
        newAppt.comment = comment
        newAppt.street = street
        newAppt.city = city
        newAppt.st = st
        newAppt.zip = zip
        newAppt.email = email
        newAppt.reminder = reminder
        newAppt.privateFlag = privateFlag
        newAppt.groupFlag = groupFlag
        newAppt.groupGUID = groupGUID
        newAppt.clientStat = clientStat
        newAppt.apptType = apptType
        newAppt.recurrenceEnd = recurrenceEnd
        newAppt.recurrenceType = recurrenceType
        newAppt.recurrenceGUID = recurrenceGUID
        newAppt.weekDays = weekDays
        newAppt.weekOfMonth = weekOfMonth
        newAppt.batch = batch
        newAppt.imported = imported
        newAppt.exported = exported
        newAppt.showedUp = showedUp
        newAppt.deleted = False
        newAppt.AppointmentColor = appointmentColor
        newAppt.changedButNotPushed = changedButNotPushed
        newAppt.crtByName = crtByName
        newAppt.eventId = EventId
        newAppt.eventApp = EventApp
        newAppt.GoogleColorId = GoogleColorId
        ' Kept as text because currentRecordNumber is a String.
        currentRecordNumber = newApptNumber
        SaveRow(_newApptNumber)

        ' Exposes the item SaveRow just stored, which is also what ci now holds.
        If ci IsNot Nothing Then _MainApptItem = ci

    End Sub
    ''' <summary>
    ''' Writes the appointment once per selected preparer, reusing the record numbers of the old
    ''' group's rows (or of the old series' future rows when IsRecur) before appending, then
    ''' soft-deletes whichever old rows were not reused. check decides which GUID finds the old
    ''' group: checkGroupGUID for UpdateNoLongerGroup, otherwise groupGUID when oldAppt exists. With
    ''' IsRecur True, oldAppt must be set and PrepRecurItems must come from SaveRecurRows.
    ''' </summary>
    Public Sub SaveGroupRows(check As UpdateType)
        'these need to be inside procedure to make sure each 
        'appointment is deleted or added only once to the group
        Dim DestroyAppointments As New List(Of CalendarItem)
        Dim DestroyAppointmentsRecur As New List(Of CalendarItem)
        ' When leaving a group, the old rows are found by the GUID SetGroupGUID kept in
        ' checkGroupGUID.
        If check = UpdateType.UpdateNoLongerGroup Then
            If groupFlag = True Then
                For Each findApointment As CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = _checkGroupGUID)
                    DestroyAppointments.Add(findApointment)
                Next
            End If
        Else
            ' A new appointment has no old rows, so every preparer gets an appended row.
            If Not IsNothing(oldAppt) Then
                If _groupFlag = True Then
                    For Each findApointment As CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = _groupGUID)
                        DestroyAppointments.Add(findApointment)
                    Next
                End If
            End If
        End If
        ' Future rows of the series from the edited occurrence on, across all preparers; the list
        ' is shared by every preparer in the loop below, so each index is reused at most once. The
        ' loop variable ci is local and hides the field of the same name.
        If IsRecur = True Then
            For Each ci As CalendarItem In mainWindow.items.FindAll(Function(x) x.recurrenceGUID = _recurrenceGUID)
                If ci.StartDate >= oldAppt.StartDate Then
                    DestroyAppointmentsRecur.Add(ci)
                End If
            Next
        End If
        ' Each selected preparer gets one row, or one row per replayed date when recurring.
        For Each prep As String In PrepsLB.SelectedItems
            If IsRecur = False Then
                ' Reuses an old group row's index while any remain, unless newApptNumber currently
                ' equals items.Count. Example: old group rows 4 and 7, preparers A, B and C
                ' selected, newApptNumber 4 on entry with 20 items: A takes 4, B takes 7, C finds
                ' the list empty and appends at 20.
                If DestroyAppointments.Count > 0 And Not newApptNumber = mainWindow.items.Count Then
                    newApptNumber = DestroyAppointments(0).recordNumber
                    DestroyAppointments.Remove(DestroyAppointments(0))
                Else
                    ' Appending at items.Count creates a new row, which starts without an external
                    ' calendar link.
                    newApptNumber = mainWindow.items.Count
                    newAppt.eventId = String.Empty
                    newAppt.eventApp = String.Empty
                    newAppt.exported = False
                End If

                ' Preparer is stored lowercased on this path and as selected on the recurring
                ' path.
                newAppt.preparer = prep.ToLower
                newAppt.recordNumber = newApptNumber
                SaveRow(newApptNumber)
            Else
                ' Replays each date of the series built by SaveRecurRows for this preparer; the
                ' end is always the start plus tempDurration.
                For Each te As CalendarItem In PrepRecurItems
                    tempStartDate = te.StartDate
                    tempEndDate = tempStartDate.Add(tempDurration)
                    ' An occurrence keeps its external event only when the replayed item is this
                    ' preparer's own and already exported; other preparers start unlinked.
                    If te.preparer.ToLower = prep.ToLower And te.exported Then
                        newAppt.eventId = te.EventId
                        newAppt.eventApp = te.EventApp
                    Else
                        newAppt.eventId = String.Empty
                        newAppt.eventApp = String.Empty
                        newAppt.exported = False
                    End If

                    ' Same reuse rule as the non-recurring path, drawing from the series' future
                    ' rows. Example: 3 dates, 2 preparers and 4 found rows give six writes, the
                    ' first four reusing indexes and the last two appending.
                    If DestroyAppointmentsRecur.Count > 0 And Not newApptNumber = mainWindow.items.Count Then
                        newApptNumber = DestroyAppointmentsRecur(0).recordNumber
                        DestroyAppointmentsRecur.Remove(DestroyAppointmentsRecur(0))
                    Else
                        newApptNumber = mainWindow.items.Count
                    End If
                    newAppt.start = tempStartDate
                    newAppt.end = tempEndDate
                    newAppt.preparer = prep
                    newAppt.recordNumber = newApptNumber
                    SaveRow(newApptNumber)
                Next
            End If

        Next
        ' Old rows not reused are soft-deleted: they stay in items at their index with deleted set
        ' and group fields cleared, so later GUID searches skip them.
        If IsRecur = False Then
            For Each ci As CalendarItem In DestroyAppointments
                mainWindow.items(ci.recordNumber).deleted = True
                mainWindow.items(ci.recordNumber).groupFlag = False
                mainWindow.items(ci.recordNumber).groupGUID = ""
                mainWindow.SaveRecord(ci.recordNumber)
            Next
        Else
            ' In the recurring case leftover rows also lose their recurrence settings, so they no
            ' longer match the series GUID.
            For Each ci As CalendarItem In DestroyAppointmentsRecur
                mainWindow.items(ci.recordNumber).deleted = True
                mainWindow.items(ci.recordNumber).groupFlag = False
                mainWindow.items(ci.recordNumber).groupGUID = ""
                mainWindow.items(ci.recordNumber).recurrenceGUID = ""
                mainWindow.items(ci.recordNumber).recurrenceEnd = Nothing
                mainWindow.items(ci.recordNumber).weekDays = 0
                mainWindow.items(ci.recordNumber).weekOfMonth = 0
                mainWindow.SaveRecord(ci.recordNumber)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds a series for the current preparer from the edited occurrence forward. For an
    ''' existing recurring appointment it gathers the series' rows from oldAppt.StartDate on, starts
    ''' at this preparer's earliest such row, and lets CreateRecurList produce every date up to
    ''' recurrenceEnd; otherwise it writes the single date tempStartDate. Each date reuses an old
    ''' row's index if one remains, else appends, and every written row goes into PrepRecurItems.
    ''' Leftover old rows are soft-deleted here only when IsGroup is False, leaving them to
    ''' SaveGroupRows otherwise.
    ''' </summary>
    Public Sub SaveRecurRows()
        'Create a list of CalendarItems to find all old appointments
        'with the same recurrenceGUID, preparer, >startdate
        'as this one
        Dim DestroyAppointmentsRecur As New List(Of CalendarItem)
        ' Holds start dates despite its name; only its minimum is used.
        Dim ListOfPreparers As New List(Of Date)
        Dim ListToAdd As New List(Of Date)
        PrepRecurItems = New List(Of CalendarItem)
        If Not IsNothing(oldAppt) Then 'not a new record
            If Not IsNothing(oldAppt.recurrenceGUID) Then 'has a recurrenceguid
                If oldAppt.recurrenceGUID.Trim <> "" Then 'has a recurrenceguid
                    For Each ci As CalendarItem In mainWindow.items.FindAll(Function(x) x.recurrenceGUID = oldAppt.recurrenceGUID)
                        If ci.StartDate >= oldAppt.StartDate Then
                            DestroyAppointmentsRecur.Add(ci)
                        End If
                    Next
                    ' The rebuilt series starts at this preparer's earliest remaining occurrence,
                    ' or at oldAppt when none of the found rows belongs to _preparer.
                    For Each ci As CalendarItem In DestroyAppointmentsRecur.FindAll(Function(x) x.preparer.ToLower = _preparer.ToLower)
                        ListOfPreparers.Add(ci.StartDate)
                    Next
                    If ListOfPreparers.Count = 0 Then ListOfPreparers.Add(oldAppt.StartDate)
                    ' The recurrence pattern (type, weekDays, weekOfMonth, recurrenceEnd) is read
                    ' from oldAppt, not from this class's properties.
                    ListToAdd = CreateRecurList(oldAppt, ListOfPreparers.Min)
                Else
                    ' A blank recurrence GUID, or a new appointment below, yields one date, so the
                    ' loop writes a single row.
                    ListToAdd.Add(tempStartDate)
                End If
            Else
                ListToAdd.Add(tempStartDate)
            End If
        Else
            ListToAdd.Add(tempStartDate)
        End If
        ' DesRecur is never advanced, so each reuse takes the first remaining old row.
        Dim DesRecur As Integer = 0
        For Each sd As Date In ListToAdd
            tempStartDate = sd

            tempEndDate = tempStartDate.Add(tempDurration)
            ' The event link comes from the first old row still unused at this point, which shifts
            ' as rows are reused below; once none remain the occurrence is unlinked and
            ' unexported.
            If DestroyAppointmentsRecur.Count > 0 Then
                newAppt.eventApp = DestroyAppointmentsRecur(0).EventApp
                newAppt.eventId = DestroyAppointmentsRecur(0).EventId
            Else
                newAppt.eventId = String.Empty
                newAppt.eventApp = String.Empty
                newAppt.exported = False
            End If
            ' Example: 5 dates and 3 old rows give the three old indexes in the order found, then
            ' items.Count for the last two, each append growing Count by one.
            If DestroyAppointmentsRecur.Count > DesRecur Then
                newApptNumber = DestroyAppointmentsRecur(DesRecur).recordNumber
                DestroyAppointmentsRecur.Remove(DestroyAppointmentsRecur(DesRecur))
            Else
                newApptNumber = mainWindow.items.Count
            End If
            newAppt.start = tempStartDate
            newAppt.end = tempEndDate
            newAppt.recordNumber = newApptNumber
            SaveRow(newApptNumber)
            ' Reads the stored item back, so PrepRecurItems holds the same objects that are now in
            ' items.
            PrepRecurItems.Add(mainWindow.items(newAppt.recordNumber))
        Next
        ' When the old occurrence was linked externally, every row written here without an event
        ' ID calls PushRecur with its series GUID; one call is made per such row, so one series
        ' can be pushed several times.
        Dim pp As New PushAppts(ApplicationState.Form1.Handle)
        If Not IsNothing(oldAppt) AndAlso Not String.IsNullOrEmpty(oldAppt.EventId) Then
            'dont delete, just flag to be pushed
            For Each find As CalendarItem In PrepRecurItems
                If String.IsNullOrEmpty(find.EventId.Trim) Then
                    pp.PushRecur(find.recurrenceGUID)
                End If
            Next
        End If
        ' When grouped, the leftover rows stay for SaveGroupRows to reuse or delete.
        If IsGroup = False Then
            For Each ci As CalendarItem In DestroyAppointmentsRecur
                mainWindow.items(ci.recordNumber).deleted = True
                mainWindow.items(ci.recordNumber).recurrenceGUID = ""
                mainWindow.items(ci.recordNumber).recurrenceEnd = Nothing
                mainWindow.items(ci.recordNumber).weekDays = 0
                mainWindow.items(ci.recordNumber).weekOfMonth = 0
                mainWindow.SaveRecord(ci.recordNumber)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds a CalendarItem from newAppt and stores it at newAppt.recordNumber, appending when
    ''' that equals items.Count, so the number must be an existing index or exactly Count. It then
    ''' pushes linked rows to the external calendar and persists iRecordNumber, which every caller
    ''' in this class sets equal to newAppt.recordNumber.
    ''' </summary>
    Private Sub SaveRow(ByVal iRecordNumber As Integer)

        ci = New CalendarItem(mainWindow.Calendar1, newAppt)
        ' Only rows of the logged-in user keep an external event link; rows built for other
        ' preparers are always stored unlinked and unexported.
        If ci.preparer.ToLower = mainWindow.loggedUser.ToLower Then
        Else
            ci.EventId = String.Empty
            ci.EventApp = String.Empty
            ci.exported = False
        End If
        If mainWindow.items.Count = _newAppt.recordNumber Then
            mainWindow.items.Add(ci)
        Else
            mainWindow.items(_newAppt.recordNumber) = ci
        End If

        ' Only linked rows are pushed, and only when the row's EventApp matches the configured
        ' export target. A failed push, an EventApp that matches neither case, or a mismatched
        ' target all leave changedButNotPushed True.
        If Not String.IsNullOrWhiteSpace(ci.EventId) Then
            Dim p As New PushPullArgs With {
                .loggedInUser = mainWindow.loggedUser,
                .colorsFile = mainWindow.ColorsFile,
                .product = mainWindow.settings.ExportCal,
                .groupApptColor = mainWindow.settings.GroupAppointmentColor,
                .googleCalendarId = mainWindow.settings.PreferredGoogleCalendar}
            Dim PushAppt As New PushPull(p, ci)
            Dim pushed As Boolean
            If ci.EventApp = mainWindow.settings.ExportCal Then
                Select Case ci.EventApp
                    Case CType(CYApp.OutlookApp, Integer)
                        pushed = PushAppt.UpdateOutlookAppt(ci)
                    Case CType(CYApp.GoogleApp, Integer)
                        pushed = PushAppt.UpdateGoogleAppt(ci)
                End Select
                ci.changedButNotPushed = Not pushed
            Else
                ci.changedButNotPushed = True
            End If
        End If
        ' Persisted after the push, so the changedButNotPushed result is saved with the row; ci is
        ' the same object now held in items.
        mainWindow.SaveRecord(iRecordNumber)

    End Sub

    ''' <summary>
    ''' For daily series it steps dateToAdd back one day before building the list and drops that
    ''' extra first entry, so the start date itself is kept only if its weekday is in weekDays;
    ''' Nothing is returned when no date remains. Example: a Tuesday start with weekDays 10 (Monday
    ''' and Wednesday bits) yields the following Wednesday first. dateToAdd ends at the first
    ''' returned date; other types behave like the two-argument overload.
    ''' </summary>
    Public Function CreateRecurList(ByRef oldAppt As CalendarItem, ByRef dateToAdd As Date, InitRun As Boolean) As List(Of Date)
        'this function returns a list only, the caller must read dateToAdd to add to its collection
        'if day occurance, return on first run with dateadd at end
        If oldAppt.recurrenceType = "D" Then
            dateToAdd = dateToAdd.AddDays(-1)
            Dim templist As List(Of Date) = GetRecurList(oldAppt, dateToAdd)
            If templist.Count > 0 Then
                templist.RemoveAt(0)
                If templist.Count < 1 Then Return Nothing
                dateToAdd = templist(0)
            End If
            Return templist
        Else
            Dim templist As List(Of Date) = GetRecurList(oldAppt, dateToAdd)
            If templist.Count > 0 Then dateToAdd = templist(0)
            Return templist
        End If

    End Function
    ''' <summary>
    ''' Builds the occurrence list from dateToAdd, then resets the ByRef dateToAdd to the first
    ''' entry, because GetRecurList leaves that argument at the last candidate it tried.
    ''' </summary>
    Public Function CreateRecurList(ByRef oldAppt As CalendarItem, ByRef dateToAdd As Date) As List(Of Date)
        'this function returns a list only, the caller must read dateToAdd to add to its collection
        'if day occurence, return on first run with dateadd at end

        Dim templist As List(Of Date) = GetRecurList(oldAppt, dateToAdd)
        If templist.Count > 0 Then dateToAdd = templist(0)
        Return templist

    End Function
    ''' <summary>
    ''' Generates occurrence dates from dateToAdd up to and including the calendar day of
    ''' oldAppt.recurrenceEnd. D walks day by day filtered by the weekDays bit mask, W steps 7 days,
    ''' and M steps a month to either the same day number or a given weekday of a given week. Dates
    ''' past the end day are never added, and unrecognised types return just the start.
    ''' </summary>
    Private Function GetRecurList(ByRef oldAppt As CalendarItem, ByRef dateToAdd As Date) As List(Of Date)
        'this function returns a list only, the caller must read dateToAdd to add to its collection
        'if day occurence, return on first run with dateadd at end
        Dim templist As New List(Of Date)
        ' firstDayOfWeek is the start's weekday and mmDate its day number; both stay fixed, so
        ' monthly steps keep aiming at the original weekday or day even after a short month.
        Dim tempDay As Date = CType(dateToAdd, Date)
        Dim firstDayOfWeek As DayOfWeek = tempDay.DayOfWeek
        Dim mmDate As Integer = tempDay.Day
        ' Marks the first pass of the monthly weekday cases, which may land in the start's own
        ' month.
        Dim ModMonth As Boolean = True

        'Add the new record anyway
        templist.Add(dateToAdd)
        ' Comparing values converted through ToShortDateString drops the time of day, so a start
        ' on the end day, at any hour, yields only itself.
        If CType(dateToAdd.ToShortDateString, Date) = CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then
            Return templist
        End If
        ' always add one more date, because if max added, the last one will not save and get recorded
        Select Case oldAppt.recurrenceType
            Case "D"
                ' The loop bound lets the end day through; the inner date-only check stops at the
                ' first candidate beyond it.
                While dateToAdd < oldAppt.recurrenceEnd.AddDays(1)
                    dateToAdd = dateToAdd.AddDays(1)
                    If CType(dateToAdd.ToShortDateString, Date) > CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then Exit While
                    ' Each weekday owns bit 2^DayOfWeek (Sunday 1, Monday 2 up to Saturday 64),
                    ' and a day is added when its bit is set in weekDays. Example: weekDays 42 = 2
                    ' + 8 + 32 selects Monday, Wednesday and Friday.
                    Dim wd As Int64 = 2 ^ dateToAdd.DayOfWeek
                    If (wd And oldAppt.weekDays) = wd Then
                        templist.Add(dateToAdd)

                    End If

                End While
            Case "W"
                While dateToAdd < oldAppt.recurrenceEnd.AddDays(1)
                    dateToAdd = dateToAdd.AddDays(7)
                    If CType(dateToAdd.ToShortDateString, Date) > CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then Exit While
                    templist.Add(dateToAdd)
                End While
            Case "M"
                ' For weekday-of-month patterns the start is removed because the first occurrence
                ' is computed below.
                If oldAppt.weekOfMonth > 0 Then
                    templist.Remove(dateToAdd)
                End If
                While dateToAdd < oldAppt.recurrenceEnd.AddDays(1)
                    ' weekOfMonth 1 to 4 picks that numbered weekday, 5 the last such weekday, and
                    ' any other value repeats the start's day number.
                    Select Case oldAppt.weekOfMonth
                        ' Week 1 always moves to the next month first, so with the start removed
                        ' above the first occurrence falls in the following month.
                        Case 1
                            dateToAdd = dateToAdd.AddMonths(1)
                            If CType(dateToAdd.ToShortDateString, Date) > CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then Exit While
                            dateToAdd = FindDay(dateToAdd, firstDayOfWeek, oldAppt.weekOfMonth)
                            templist.Add(dateToAdd)
                        Case 2, 3, 4

                            ' On the first pass the Nth weekday of the start's own month is used
                            ' if it is not before the start, otherwise the next month is taken;
                            ' FindDay then settles on the Nth firstDayOfWeek of whichever month
                            ' was reached.
                            If ModMonth Then
                                Dim dateTest As Date = GetNthDayOfNthWeek(dateToAdd, dateToAdd.DayOfWeek, oldAppt.weekOfMonth)
                                If dateTest < dateToAdd Then
                                    dateToAdd = dateToAdd.AddMonths(1)
                                Else
                                    dateToAdd = dateTest
                                End If
                                ModMonth = False

                            Else
                                dateToAdd = dateToAdd.AddMonths(1)
                            End If

                            ' FindDay raises an exception when a month lacks the requested
                            ' occurrence; every month has at least four of each weekday, so weeks
                            ' 1 to 4 always resolve.
                            dateToAdd = FindDay(dateToAdd, firstDayOfWeek, oldAppt.weekOfMonth)
                            If CType(dateToAdd.ToShortDateString, Date) > CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then Exit While
                            templist.Add(dateToAdd)
                        Case 5 'weekOfMonth
                            ' On the first pass the last such weekday of the start's month
                            ' (GetNthDayOfNthWeek with week 5) is used, unless the start already
                            ' is that day, in which case the next month is taken.
                            If ModMonth Then
                                Dim DT5 As Date = GetNthDayOfNthWeek(dateToAdd, dateToAdd.DayOfWeek, oldAppt.weekOfMonth)
                                If dateToAdd = DT5 Then
                                    dateToAdd = dateToAdd.AddMonths(1)
                                Else
                                    dateToAdd = DT5
                                End If
                                ModMonth = False
                            Else
                                dateToAdd = dateToAdd.AddMonths(1)

                            End If
                            ' The month's last day walked back to firstDayOfWeek gives its last
                            ' such weekday. Example: a month ending on a Sunday with a Tuesday
                            ' pattern lands five days earlier.
                            Dim MonthDate As Date = GetLastDayOfMonth(dateToAdd.Month, dateToAdd.Year, dateToAdd)
                            dateToAdd = MakeCorrectDayOfMonth(MonthDate, firstDayOfWeek, oldAppt.weekOfMonth, True)
                            If CType(dateToAdd.ToShortDateString, Date) > CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then Exit While
                            templist.Add(dateToAdd)
                        Case Else 'weekOfMonth
                            ' Snaps to the start's day number, or to the month's last day when the
                            ' month is shorter. Example: a start on the 31st gives the 30th in a
                            ' 30-day month, the 28th or 29th in February, and the 31st again in
                            ' later long months because mmDate keeps the start's day.
                            dateToAdd = dateToAdd.AddMonths(1)
                            For i As Integer = 0 To mmDate - 1
                                If dateToAdd.AddDays(-(dateToAdd.Day - 1)).AddDays(i).Month = dateToAdd.Month Then
                                    dateToAdd = dateToAdd.AddDays(-(dateToAdd.Day - 1))
                                    dateToAdd = dateToAdd.AddDays(i)
                                End If
                            Next
                            If CType(dateToAdd.ToShortDateString, Date) > CType(oldAppt.recurrenceEnd.ToShortDateString, Date) Then Exit While

                            ' Keeps hour and minute and zeroes the seconds.
                            dateToAdd = New Date(dateToAdd.Year, dateToAdd.Month, dateToAdd.Day, dateToAdd.Hour, dateToAdd.Minute, 0)
                            templist.Add(dateToAdd)
                    End Select
                End While
        End Select
        Return templist
    End Function
    ''' <summary>
    ''' Returns the WhichWeek-th occurrence of weekday DayofWeek (0 = Sunday) in dt's month,
    ''' carrying dt's time. Stepping back DayofWeek+1 days from the 1st and subtracting that date's
    ''' weekday from 6 gives the offset to the first occurrence. Example: the 1st a Thursday,
    ''' Tuesday wanted: three days back is a Monday (1), 6 - 1 = 5, so the 6th; week 5 gives the
    ''' 34th, which leaves the month, so seven days back gives the 27th, the last Tuesday.
    ''' </summary>
    Public Function GetNthDayOfNthWeek(ByVal dt As Date, ByVal DayofWeek As Integer, ByVal WhichWeek As Integer) As Date
        Dim fd As Date = DateSerial(dt.Year, dt.Month, 1)
        Dim ret As Date = fd.AddDays(6 - fd.AddDays(-(DayofWeek + 1)).DayOfWeek)
        ret = ret.AddDays(((WhichWeek - 1) * 7))
        If ret >= fd.AddMonths(1) Then ret = ret.AddDays(-7) 'keep in the right month

        ' Joins the found date and dt's time as text and parses the result back with the current
        ' culture.
        ret = CType(ret.ToShortDateString + " " + dt.ToLongTimeString, Date)
        Return ret
    End Function
    ''' <summary>
    ''' Day 0 of the following month is the last day of iMonth, and DateSerial rolls month 13 into
    ''' January of the next year, so December works. Example: February of a non-leap year gives the
    ''' 28th. The time of sInDate is attached through a string round trip.
    ''' </summary>
    Public Function GetLastDayOfMonth(ByVal iMonth As Integer, ByVal iYear As Integer,
                                      ByVal sInDate As Date) As Date
        Return CType(DateSerial(iYear, iMonth + 1, 0).ToShortDateString + " " + sInDate.ToLongTimeString, Date)
    End Function
    ''' <summary>
    ''' Moves CheckDate to weekday theDay (0 = Sunday), returning it unchanged when it already
    ''' matches. With bLastDay, the only way this class calls it, it walks back day by day, so from
    ''' a month's last day it yields that month's last such weekday. Without bLastDay it walks
    ''' forward, rewinds a week when it leaves the month, then shifts by whole weeks so the day
    ''' falls in week weekOfMonth, counted as Day \ 7 + 1.
    ''' </summary>
    Private Function MakeCorrectDayOfMonth(CheckDate As Date, theDay As Integer,
                                           weekOfMonth As Integer, bLastDay As Boolean) As Date
        Dim TestDate As Date
        Dim wm As Int64 = 0
        Dim FirstDate As Date = CheckDate
        Dim testMonth As Integer
        If CheckDate.DayOfWeek = theDay Then Return CheckDate
        testMonth = FirstDate.Month
        If bLastDay Then
            Dim notFound As Boolean = True
            While notFound
                CheckDate = CheckDate.AddDays(-1)
                If CheckDate.DayOfWeek = theDay Then
                    TestDate = CheckDate
                    notFound = False
                End If

            End While
        Else
            Dim notFound As Boolean = True
            While notFound
                CheckDate = CheckDate.AddDays(1)
                If CheckDate.Month > testMonth Then

                    CheckDate = FirstDate.AddDays(-(7)) 'keep in the right month
                End If
                If CheckDate.DayOfWeek = theDay Then notFound = False
            End While
            wm = Math.Floor(CheckDate.Day / 7) + 1
            If wm = weekOfMonth Then
                TestDate = CheckDate
            ElseIf wm > weekOfMonth Then
                CheckDate = CheckDate.AddDays(-(7 * (wm - weekOfMonth)))
                If CheckDate.Month < testMonth Then

                    CheckDate = CheckDate.AddDays((7)) 'keep in the right month
                End If
                TestDate = CheckDate
            Else
                CheckDate = CheckDate.AddDays(7)
                TestDate = CheckDate
            End If
        End If
        Return TestDate
    End Function

    ''' <summary>
    ''' Returns the weekOfMonth-th occurrence of weekday theDay in CheckDate's month, at CheckDate's
    ''' hour and minute; diff is the number of days from the 1st to the first such weekday. Example:
    ''' the 1st a Wednesday (3) and Friday (5) wanted: diff 2, so the 3rd, and week 2 gives the
    ''' 10th. An occurrence of 0 or above 5, or a fifth occurrence the month lacks (the 31st in a
    ''' 30-day month), raises an exception.
    ''' </summary>
    Private Function FindDay(ByVal CheckDate As Date, ByVal theDay As Integer, ByVal weekOfMonth As Integer) As Date
        Dim FindY As Integer = CheckDate.Year
        Dim FindM As Integer = CheckDate.Month
        Dim FindDOW As DayOfWeek = CType(theDay, DayOfWeek)
        Dim FindOccur As Integer = weekOfMonth
        Dim retDate As Date
        If FindOccur = 0 OrElse FindOccur > 5 Then
            Throw New Exception("Occurance is invalid")
        End If

        Dim dtFind As New Date(FindY, FindM, 1) 'first day of the month of Date dt
        Dim diff As Integer = FindDOW - dtFind.DayOfWeek 'how many days past since the 1st of the month till the 1st day of the week dt is looking for?
        If diff < 0 Then diff += 7 ' *** This is how many days we'll need to add to the 1st
        Dim DayInMonth As Integer = diff + 1 + (7 * (FindOccur - 1)) ' *** The total is how many days we'll add to the 1st of the month of dt
        If DayInMonth > (dtFind.AddMonths(1) - dtFind).Days Then
            Throw New Exception(String.Format("No {0} occurance of {1} in the required month", FindOccur, FindDOW.ToString))
        End If

        retDate = New Date(FindY, FindM, DayInMonth, CheckDate.Hour, CheckDate.Minute, 0)
        Return retDate
    End Function

    ''' <summary>
    ''' Decides whether the save is a group from the loaded appointment and the preparer selection,
    ''' setting groupFlag, groupGUID, checkGroupGUID and NoLongerGroup, and returns True only when
    ''' more than one preparer is selected. An existing group GUID is kept so the rewrite lands in
    ''' the same group, otherwise a new one is made. oldAppt must be set, since its groupGUID is
    ''' read without a check.
    ''' </summary>
    Public Function SetGroupGUID() As Boolean
        Dim ret As Boolean = False
        Dim CheckGroupCount As Integer = 0
        If Not IsNothing(_oldAppt.groupGUID) Then
            'This function also sets CheckGroupGUID if needed.
            If _oldAppt.groupFlag = True Then
                groupFlag = _oldAppt.groupFlag
                _checkGroupGUID = _oldAppt.groupGUID
            End If
        Else
            _checkGroupGUID = ""
        End If
        NoLongerGroup = False
        If groupFlag = True And _checkGroupGUID <> "" Then

            ' The old GUID counts as a group only if some row in items, deleted or not, still
            ' carries it; with none, the appointment is treated as ungrouped.
            For Each CheckAppt As CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = _checkGroupGUID)
                CheckGroupCount += 1
            Next
            If CheckGroupCount < 1 Then
                groupFlag = False
                _checkGroupGUID = ""
            End If

        End If

        ' Several preparers selected: keep the old non-blank GUID, otherwise create a fresh one.
        If PrepsLB.SelectedItems.Count > 1 Then
            tempGroupFlag = True
            If IsNothing(_oldAppt.groupGUID) Then
                tempGroupGUID = Guid.NewGuid.ToString
            Else
                If _oldAppt.groupGUID.Trim <> "" Then
                    tempGroupGUID = _oldAppt.groupGUID
                Else
                    tempGroupGUID = Guid.NewGuid.ToString
                End If
            End If
            groupFlag = True
            groupGUID = tempGroupGUID
            ret = True
        Else


            ' One preparer selected out of a group that had more than one row: NoLongerGroup is
            ' set and the old GUID stays in groupGUID so the old rows can still be found; a group
            ' of one, or no group, is cleared. CheckGroupCount is 0 unless the group check above
            ' ran.
            If CheckGroupCount > 1 Then
                NoLongerGroup = True
                groupGUID = _checkGroupGUID
            Else
                groupFlag = False
                groupGUID = ""
                ret = False
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Copies oldAppt's recurrence pattern into the matching properties and returns True when its
    ''' recurrence GUID is non-blank; a new appointment returns False and leaves these properties as
    ''' the caller set them.
    ''' </summary>
    Public Function SetRecurrenceGUID() As Boolean
        Dim ret As Boolean = False
        If Not IsNothing(_oldAppt) Then
            _recurrenceEnd = _oldAppt.recurrenceEnd
            _recurrenceType = _oldAppt.recurrenceType
            _recurrenceGUID = _oldAppt.recurrenceGUID
            _weekDays = _oldAppt.weekDays
            _weekOfMonth = _oldAppt.weekOfMonth

            If String.IsNullOrWhiteSpace(_recurrenceGUID) Then
                ret = False
            Else
                If _recurrenceGUID Is Nothing Then
                    ret = False
                ElseIf _recurrenceGUID.Trim("") <> "" Then
                    ret = True
                End If
            End If
        Else
            ret = False
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Carries batch, imported and exported over from the loaded appointment (all False for a new
    ''' one) and always resets showedUp; the return value is always False.
    ''' </summary>
    Public Function SetOtherFlags() As Boolean
        Dim ret As Boolean = False
        'add new false
        If Not IsNothing(_oldAppt) Then
            _batch = _oldAppt.batch
            _imported = _oldAppt.imported
            _exported = _oldAppt.exported
            _showedUp = False
        Else
            _batch = False
            _imported = False
            _exported = False
            _showedUp = False
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Asks whether a delete or save of a recurring appointment applies to this occurrence or to
    ''' all future ones, through a two-radio custom dialog. OK with the first radio gives DeleteOne
    ''' or SaveOne and sets ChangAllRecur False; with the second it gives DeleteALL or SaveAll and
    ''' sets it True. Cancel, any other button, or any other Message returns Cancel and leaves
    ''' ChangAllRecur unchanged.
    ''' </summary>
    Public Function RecurMessage(ByVal Message As ShowMessage) As ShowMessage
        Dim RetValue As ShowMessage = ShowMessage.Cancel
        Select Case Message
            Case ShowMessage.Delete


                Dim msgTitle = "Recurring Appointment."
                Dim msgText = "This is a recurring appointment, please choose if you want to delete this " +
                    vbCrLf + "one recurring Appointment, or all of the future occurrences of this appointment?"

                Dim sButtons() As String = {"OK", "Cancel"}
                Dim msgPrep As New MsgBoxCustom(msgText, msgTitle, MessageBoxIcon.Information)
                msgPrep.SetButtons(sButtons)
                msgPrep.SetRadio1("Delete this appointment only.", True)
                msgPrep.SetRadio2("Delete this and all future occurrences of this appointment.", False)
                msgPrep.ShrinkClientSize = 0
                msgPrep.SetMinSize(200, 150)
                msgPrep.ShowDialog(apptWindow)
                Dim result As DialogBoxResult = msgPrep.DialogBoxResult
                Dim RadioResult As DialogRadioResult = msgPrep.DialogRadioResult

                Select Case result

                    Case DialogBoxResult.Button1

                        Select Case RadioResult
                            Case DialogRadioResult.RadioButton1
                                _ChangAllRecur = False
                                RetValue = ShowMessage.DeleteOne
                            Case DialogRadioResult.RadioButton2
                                _ChangAllRecur = True
                                RetValue = ShowMessage.DeleteALL
                        End Select
                    Case DialogBoxResult.Button2
                        RetValue = ShowMessage.Cancel
                    Case DialogBoxResult.Button3

                End Select

            Case ShowMessage.Save
                Dim msgTitle = "Recurring Appointment."
                Dim msgText = "This is a recurring appointment. Please choose if you want to change this one  " +
                    vbCrLf + "recurring appointment, or all of the future appointments."

                Dim sButtons() As String = {"OK", "Cancel"}
                Dim msgPrep As New MsgBoxCustom(msgText, msgTitle, MessageBoxIcon.Information)
                msgPrep.SetButtons(sButtons)
                ' Unlike the delete prompt, the save prompt preselects all future occurrences.
                msgPrep.SetRadio1("Change this appointment only.", False)
                msgPrep.SetRadio2("Change this and all future occurrences of this appointment.", True)
                msgPrep.SetMinSize(200, 150)
                msgPrep.ShowDialog(apptWindow)
                Dim result As DialogBoxResult = msgPrep.DialogBoxResult
                Dim RadioResult As DialogRadioResult = msgPrep.DialogRadioResult

                Select Case result

                    Case DialogBoxResult.Button1

                        Select Case RadioResult
                            Case DialogRadioResult.RadioButton1
                                _ChangAllRecur = False
                                RetValue = ShowMessage.SaveOne
                            Case DialogRadioResult.RadioButton2
                                _ChangAllRecur = True
                                RetValue = ShowMessage.SaveAll
                        End Select
                    Case DialogBoxResult.Button2
                        RetValue = ShowMessage.Cancel
                    Case DialogBoxResult.Button3

                End Select

        End Select


        Return RetValue

    End Function
    ''' <summary>
    ''' Yes/No prompt for a group appointment: Yes maps to DeleteALL or SaveAll and No to Cancel,
    ''' while any other Message value returns Cancel.
    ''' </summary>
    Public Function GroupMessage(ByVal Message As ShowMessage, ByRef PrepNameReturn As String) As ShowMessage
        Dim RetValue As ShowMessage = ShowMessage.Cancel
        Select Case Message
            Case ShowMessage.Delete
                Dim DelMess As New StringBuilder

                DelMess.Append("Do you want to delete this group meeting?")
                Select Case MessageBox.Show(DelMess.ToString,
                                     "Delete Group Appointment",
                         MessageBoxButtons.YesNo,
                 MessageBoxIcon.Question)
                    Case DialogResult.No
                        RetValue = ShowMessage.Cancel
                    Case DialogResult.Yes
                        RetValue = ShowMessage.DeleteALL
                End Select
            Case ShowMessage.Save
                Dim SaveMess As New StringBuilder
                SaveMess.Append(DirtyMessagePrefix)
                SaveMess.Append("Do you want to save this group meeting?")
                Select Case MessageBox.Show(SaveMess.ToString,
                                     "Save Group Appointment",
                         MessageBoxButtons.YesNo,
                 MessageBoxIcon.Question)
                    Case DialogResult.No
                        RetValue = ShowMessage.Cancel
                    Case DialogResult.Yes
                        RetValue = ShowMessage.SaveAll
                End Select

        End Select
        Return RetValue
    End Function
    ''' <summary>
    ''' Three-way prompt for an appointment that is both recurring and grouped. It returns the old
    ''' preparer's name through PrepNameReturn and offers a per-attendee choice only when that
    ''' preparer is still selected and, with several selected, the group's row count at startDate
    ''' equals the selection count. OK maps the radios to the group occurrence, the attendee, or all
    ''' future occurrences; anything else returns Cancel.
    ''' </summary>
    Public Function RecurGroupMessage(ByVal Message As ShowMessage,
                                      ByRef PrepNameReturn As String) As ShowMessage
        Dim RetValue As ShowMessage = ShowMessage.Cancel
        PrepNameReturn = _oldAppt.preparer
        '         Get if this preparer is checked in preplist box
        Dim CheckBox As Boolean = False
        For Each check As String In PrepsLB.SelectedItems
            If check.ToLower = PrepNameReturn.ToLower Then
                CheckBox = True
            End If
        Next
        Dim ManyPrep As Boolean = False
        If PrepsLB.SelectedItems.Count > 1 Then ManyPrep = True
        'find the groupguid for this oldAppt
        Dim GroupCount As Integer = 0
        ' Counts rows of this group at the edited start, deleted ones included; with groupFlag
        ' False the count stays 0.
        If _groupFlag = True Then
            For Each find As CalendarItem In mainWindow.items.FindAll(Function(x) x.groupGUID = _groupGUID And
                                                                                  x.StartDate = startDate)
                GroupCount += 1

            Next
        End If


        ' Example: the old group had rows for A and B at this start and the user now selects A, B
        ' and C; 2 differs from 3, so the attendee choice is hidden.
        If PrepsLB.SelectedItems.Count > 1 Then
            If GroupCount <> PrepsLB.SelectedItems.Count Then 'not same as oldappt
                CheckBox = False
            End If
        End If
        Dim msgTitle As String
        Dim sButtons() As String
        Dim msgText As String
        Dim result As DialogBoxResult
        Dim RadioResult As DialogRadioResult
        Select Case Message
            Case ShowMessage.Delete

                msgTitle = "Group Appointment"
                msgText = "This is a recurring and group appointment, please select one of the following choices. "

                sButtons = {"OK", "Cancel"}
                Dim msgPrep As New MsgBoxCustom(msgText, msgTitle, MessageBoxIcon.Information)
                msgPrep.SetButtons(sButtons)
                If CheckBox Then
                    msgPrep.SetRadio1("Delete this appointment only (this group meeting).", True)
                    msgPrep.SetRadio2("Delete this attendee:" + PrepNameReturn + ".", False)
                    msgPrep.SetRadio3("Delete this and all future occurrences of this appointment.", False)
                Else
                    msgPrep.SetRadio1("Delete this appointment only (this group meeting).", True)
                    msgPrep.SetRadio3("Delete this and all future occurrences of this appointment.", False)
                End If

                msgPrep.SetMinSize(200, 150)
                msgPrep.ShowDialog(apptWindow)
                result = msgPrep.DialogBoxResult
                RadioResult = msgPrep.DialogRadioResult

                Select Case result

                    Case DialogBoxResult.Button1

                        Select Case RadioResult
                            Case DialogRadioResult.RadioButton1
                                RetValue = ShowMessage.DeleteGroupAppointment
                            Case DialogRadioResult.RadioButton2
                                RetValue = ShowMessage.DeleteAttendee
                            Case DialogRadioResult.RadioButton3
                                RetValue = ShowMessage.DeleteALL

                        End Select
                    Case DialogBoxResult.Button2
                        RetValue = ShowMessage.Cancel
                    Case DialogBoxResult.Button3

                End Select

            Case ShowMessage.Save
                msgTitle = "Group Appointment"
                msgText = "This is a recurring and group appointment, please select one of the following choices. "

                sButtons = {"OK", "Cancel"}
                Dim msgPrep As New MsgBoxCustom(msgText, msgTitle, MessageBoxIcon.Information)
                msgPrep.SetButtons(sButtons)
                If CheckBox Then
                    msgPrep.SetRadio1("Change this appointment only (this group meeting).", True)
                    msgPrep.SetRadio2("Change for this attendee: " + PrepNameReturn + " only.", False)
                    msgPrep.SetRadio3("Change this and all future occurrences of this appointment.", False)
                Else
                    msgPrep.SetRadio1("Change this appointment only (this group meeting).", True)
                    msgPrep.SetRadio3("Change this and all future occurrences of this appointment.", False)
                End If

                msgPrep.SetMinSize(200, 150)
                msgPrep.ShowDialog(apptWindow)
                result = msgPrep.DialogBoxResult
                RadioResult = msgPrep.DialogRadioResult

                Select Case result

                    Case DialogBoxResult.Button1

                        Select Case RadioResult
                            Case DialogRadioResult.RadioButton1
                                RetValue = ShowMessage.SaveGroupAppointment
                            Case DialogRadioResult.RadioButton2
                                RetValue = ShowMessage.SaveAttendee
                            Case DialogRadioResult.RadioButton3
                                RetValue = ShowMessage.SaveAll

                        End Select
                    Case DialogBoxResult.Button2
                        RetValue = ShowMessage.Cancel
                    Case DialogBoxResult.Button3

                End Select
        End Select
        Return RetValue
    End Function
    ''' <summary>
    ''' Save-only prompt for a recurring group cut down to one preparer: the first radio returns
    ''' SaveGroupAppointment and the second SaveAll, while a Delete request or any other button
    ''' returns Cancel. oldAppt must be set because its preparer is read first.
    ''' </summary>
    Public Function NoLongerRecurGroupMessage(ByVal Message As ShowMessage,
                                     ByRef PrepNameReturn As String) As ShowMessage
        'at this point, they were group and recur due to someone deselecting all but one preparer
        'but now if one preparer selected, they are no longer recur or group
        'if more than one selected (lbpreps) do not call this
        Dim RetValue As ShowMessage = ShowMessage.Cancel
        PrepNameReturn = _oldAppt.preparer

        Select Case Message
            Case ShowMessage.Save

                Dim msgTitle = "This is a recurring and group event."
                Dim msgText = "This will no longer be a recurring and group event because only one preparer " +
                    vbCrLf + "is selected, please select one of the following choices. "

                Dim sButtons() As String = {"OK", "Cancel"}
                Dim msgPrep As New MsgBoxCustom(msgText, msgTitle, MessageBoxIcon.Information)
                msgPrep.SetButtons(sButtons)
                msgPrep.SetRadio1("Change this appointment only (status will become a single appointment).", True)
                msgPrep.SetRadio2("Change this and all future occurrences of this appointment.", False)
                msgPrep.SetMinSize(200, 150)
                msgPrep.ShowDialog(apptWindow)
                Dim result As DialogBoxResult = msgPrep.DialogBoxResult
                Dim RadioResult As DialogRadioResult = msgPrep.DialogRadioResult

                Select Case result

                    Case DialogBoxResult.Button1

                        Select Case RadioResult
                            Case DialogRadioResult.RadioButton1
                                RetValue = ShowMessage.SaveGroupAppointment
                            Case DialogRadioResult.RadioButton2
                                RetValue = ShowMessage.SaveAll
                        End Select
                    Case DialogBoxResult.Button2
                        RetValue = ShowMessage.Cancel
                    Case DialogBoxResult.Button3

                End Select


        End Select
        Return RetValue
    End Function
    ''' <summary>
    ''' Confirms deleting a single appointment by showing its start and name; returns True only on
    ''' Yes.
    ''' </summary>
    Public Function DeleteNormal(ByVal StartTime As Date, ByVal Name As String) As Boolean
        Dim DelMess As New StringBuilder
        Dim RetValue As Boolean = True
        DelMess.Append("Are you sure that you want to delete this item, ")
        DelMess.Append(vbCrLf)
        DelMess.Append("Appointment Time: " + StartTime.ToString + " and ")
        DelMess.Append(vbCrLf)
        DelMess.Append("Name: " + Name + "?")
        Select Case MessageBox.Show(DelMess.ToString,
                                             "GalnoLin",
                                 MessageBoxButtons.YesNo,
                         MessageBoxIcon.Question)
            Case DialogResult.Cancel
                RetValue = False
            Case DialogResult.No
                RetValue = False
            Case DialogResult.Yes
                RetValue = True

        End Select

        Return RetValue
    End Function
    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Public Function UpdateNormal() As Boolean
        Dim RetValue As Boolean = True

        Return RetValue
    End Function
    ''' <summary>
    ''' Classifies an appointment and maps it to the Delete or Update form for Message. With
    ''' bSetPrior the item given to SetUpdatetype is classified and returned as is; otherwise
    ''' oldAppt is classified and then compared with the load-time type to report a transition. A
    ''' missing item returns UpdateNormal at once, and a Message other than Delete or Save starts
    ''' the transition step from UpdateNormal.
    ''' </summary>
    Public Function GetUpdateType(ByVal Message As ShowMessage, ByVal bSetPrior As Boolean) As UpdateType

        Dim RetValue As UpdateType = UpdateType.Normal
        Dim DeleteValue As UpdateType = UpdateType.UpdateNormal
        Dim checkItem As CalendarItem
        If bSetPrior Then
            checkItem = _originalCalendarItem
        Else
            checkItem = _oldAppt
        End If
        If IsNothing(checkItem) Then
            Return UpdateType.UpdateNormal
        End If
        'all actions can change groupguid, recur and grup and ungroup
        If checkItem.recurrenceGUID IsNot Nothing Then
            If checkItem.recurrenceGUID.Trim <> "" Then

                RetValue = UpdateType.RecurOnly
            Else
                RetValue = UpdateType.Normal
            End If
        Else
            RetValue = UpdateType.Normal
        End If


        If checkItem.groupGUID IsNot Nothing Then

            If checkItem.groupFlag Then

                If checkItem.groupGUID.Trim <> "" Then
                    If RetValue = UpdateType.RecurOnly Then
                        RetValue = UpdateType.RecurGroup
                    Else
                        RetValue = UpdateType.GroupOnly
                    End If
                Else
                    If RetValue <> UpdateType.RecurOnly Then
                        RetValue = UpdateType.Normal
                    End If
                End If
            End If
        Else
            If RetValue <> UpdateType.RecurOnly Then
                RetValue = UpdateType.Normal
            End If
        End If
        ' NoLongerGroup comes from SetGroupGUID. A non-recurring grouped item becomes
        ' NoLongerGroup; when that branch fails because the item recurs, the second branch gives
        ' NoLongerGroupRecur.
        If checkItem.groupFlag And NoLongerGroup = True And (RetValue <> UpdateType.RecurOnly And RetValue <> UpdateType.RecurGroup) Then
            RetValue = UpdateType.NoLongerGroup
        ElseIf checkItem.groupFlag And NoLongerGroup = True And (RetValue <> UpdateType.RecurOnly Or RetValue <> UpdateType.RecurGroup) Then
            RetValue = UpdateType.NoLongerGroupRecur
        End If
        Select Case Message
            Case ShowMessage.Delete
                Select Case RetValue
                    Case UpdateType.Normal
                        DeleteValue = UpdateType.DeleteNormal

                    Case UpdateType.RecurOnly
                        DeleteValue = UpdateType.DeleteRecurOnly
                    Case UpdateType.GroupOnly
                        DeleteValue = UpdateType.DeleteGroupOnly
                    Case UpdateType.RecurGroup
                        DeleteValue = UpdateType.DeleteRecurGroup
                    Case UpdateType.NoLongerGroup
                        DeleteValue = UpdateType.DeleteNoLongerGroup
                    Case UpdateType.NoLongerGroupRecur
                        DeleteValue = UpdateType.DeleteNoLongerGroupRecur
                End Select

            Case ShowMessage.Save
                Select Case RetValue
                    Case UpdateType.Normal
                        DeleteValue = UpdateType.UpdateNormal
                    Case UpdateType.RecurOnly
                        DeleteValue = UpdateType.UpdateRecurOnly
                    Case UpdateType.GroupOnly
                        DeleteValue = UpdateType.UpdateGroupOnly
                    Case UpdateType.RecurGroup
                        DeleteValue = UpdateType.UpdateRecurGroup
                    Case UpdateType.NoLongerGroup
                        DeleteValue = UpdateType.UpdateNoLongerGroup
                    Case UpdateType.NoLongerGroupRecur
                        DeleteValue = UpdateType.UpdateNoLongerGroupRecur
                End Select
        End Select
        ' Compares the load-time type with the current one. Example: loaded as a plain group
        ' (UpdateGroupOnly) and now carrying a recurrence GUID (UpdateRecurGroup) gives
        ' GroupAddingRecurGroup; loaded recurring only and now plain gives RecurSetToNone. Pairs
        ' not listed keep the plain Update or Delete value.
        If bSetPrior = False Then
            If _priorUpdateType = UpdateType.UpdateGroupOnly And DeleteValue = UpdateType.UpdateRecurGroup Then
                DeleteValue = UpdateType.GroupAddingRecurGroup
            ElseIf _priorUpdateType = UpdateType.UpdateRecurGroup And DeleteValue = UpdateType.UpdateNormal Then
                DeleteValue = UpdateType.RecurGroupRemovingRecur
            ElseIf _priorUpdateType = UpdateType.UpdateNormal And DeleteValue = UpdateType.UpdateRecurOnly Then
                DeleteValue = UpdateType.NewRecurOnly
            ElseIf _priorUpdateType = UpdateType.UpdateRecurOnly And DeleteValue = UpdateType.UpdateNormal Then
                DeleteValue = UpdateType.RecurSetToNone
            ElseIf _priorUpdateType = UpdateType.UpdateRecurGroup And DeleteValue = UpdateType.UpdateGroupOnly Then
                DeleteValue = UpdateType.RecurGroupSetToNone
            End If
        End If
        Return DeleteValue

    End Function
    ''' <summary>
    ''' Points recordNumber, newApptNumber and preparer at prep's non-deleted row that starts at
    ''' GroupStartDate and shares the group GUID of the row at index recordNumber. When several
    ''' match the last one wins, and when none match the three properties are left unchanged;
    ''' recordNumber must read through Val as a valid index.
    ''' </summary>
    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal GroupStartDate As Date)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.StartDate = GroupStartDate _
                                                                   And s.groupGUID = mainWindow.items(Val(_recordNumber)).groupGUID _
                                                                   And s.preparer.ToLower = prep.ToLower And Not s.deleted)
            _recordNumber = CheckItem.recordNumber
            _newApptNumber = CheckItem.recordNumber
            _preparer = prep
        Next
    End Sub
    ''' <summary>
    ''' Same search without the start-date filter, so across all occurrences the last matching row
    ''' in list order wins.
    ''' </summary>
    Public Sub FindSetPrepGroupItem(ByVal prep As String)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) _
                                                                       s.groupGUID = mainWindow.items(Val(_recordNumber)).groupGUID _
                                                                   And s.preparer.ToLower = prep.ToLower And Not s.deleted)
            _recordNumber = CheckItem.recordNumber
            _newApptNumber = CheckItem.recordNumber
            _preparer = prep
        Next
    End Sub
    ''' <summary>
    ''' Uses an explicit group GUID instead of the current row's, across all start dates.
    ''' </summary>
    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal sGUID As String)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGUID _
                                                                   And s.preparer.ToLower = prep.ToLower And Not s.deleted)
            _recordNumber = CheckItem.recordNumber
            _newApptNumber = CheckItem.recordNumber
            _preparer = prep
        Next
    End Sub
    ''' <summary>
    ''' Explicit GUID and start date together; the next overload applies the same filter with its
    ''' parameters in a different order.
    ''' </summary>
    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal sGUID As String, ByVal GroupStartDate As Date)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGUID _
                                                                   And s.preparer.ToLower = prep.ToLower _
                                                                   And s.StartDate = GroupStartDate And Not s.deleted)
            _recordNumber = CheckItem.recordNumber
            _newApptNumber = CheckItem.recordNumber
            _preparer = prep
        Next
    End Sub
    Public Sub FindSetPrepGroupItem(ByVal prep As String, ByVal GroupStartDate As Date, ByVal sGroupGUID As String)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.StartDate = GroupStartDate _
                                                                   And s.groupGUID = sGroupGUID _
                                                                   And s.preparer.ToLower = prep.ToLower And Not s.deleted)
            _recordNumber = CheckItem.recordNumber
            _newApptNumber = CheckItem.recordNumber
            _preparer = prep
        Next
    End Sub

    ''' <summary>
    ''' Soft-deletes every row of a group: deleted is set, group fields are cleared and each row is
    ''' persisted, while the rows stay in items at their index. A blank or Nothing GUID returns at
    ''' once, which keeps the search from matching every ungrouped row whose groupGUID is empty.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal sGroupGUID As String)
        If sGroupGUID Is Nothing Then
            Return

        ElseIf sGroupGUID.Trim = "" Then
            Return
        End If
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGroupGUID)
            CheckItem.deleted = True
            CheckItem.groupFlag = False
            CheckItem.groupGUID = ""
            mainWindow.SaveRecord(CheckItem.recordNumber)

        Next
    End Sub
    ''' <summary>
    ''' Soft-deletes the row numbered iRecordNumber, and only if it still carries sGroupGUID.
    ''' </summary>
    Public Sub DeleteAppointment(ByVal sGroupGUID As String, ByVal iRecordNumber As Integer)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGroupGUID _
                                                                       And s.recordNumber = iRecordNumber)
            CheckItem.deleted = True
            CheckItem.groupFlag = False
            CheckItem.groupGUID = ""
            mainWindow.SaveRecord(CheckItem.recordNumber)

        Next

    End Sub
    ''' <summary>
    ''' Soft-deletes occurrences of a series that start strictly after RecurStartDate, so the given
    ''' occurrence itself is kept. Rows already exported are also removed from the external calendar
    ''' chosen by settings.ExportCal and unlinked; the PushPull is built around the field ci, the
    ''' last row SaveRow built. A blank or Nothing GUID returns without changes.
    ''' </summary>
    Public Sub DeleteAppointmentRecur(ByVal sRecurGUID As String, ByVal RecurStartDate As Date)
        Dim pp As New PushPullArgs With {
            .product = mainWindow.settings.ExportCal,
            .loggedInUser = mainWindow.loggedUser}
        Dim del As New PushPull(pp, ci) With {
            .PreferredGoogleCalendar = mainWindow.settings.PreferredGoogleCalendar,
            .groupApptColor = mainWindow.settings.GroupAppointmentColor}

        If sRecurGUID Is Nothing Then
            Return

        ElseIf sRecurGUID.Trim = "" Then
            Return
        End If
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(x) x.recurrenceGUID = sRecurGUID)
            If CheckItem.StartDate > RecurStartDate Then
                CheckItem.deleted = True
                ' Which external calendar is cleared follows the current setting, not the row's
                ' EventApp; with a setting matching neither case the row keeps its link.
                If CheckItem.exported Then
                    Select Case mainWindow.settings.ExportCal
                        Case CYApp.GoogleApp
                            del.DeleteGoogleAppt(CheckItem.EventId)
                            CheckItem.EventApp = String.Empty
                            CheckItem.EventId = String.Empty
                            CheckItem.googlecolorid = String.Empty
                        Case CYApp.OutlookApp
                            del.DeleteOutlookAppt(CheckItem.EventId)
                            CheckItem.EventApp = String.Empty
                            CheckItem.EventId = String.Empty
                    End Select
                End If
                mainWindow.SaveRecord(CheckItem.recordNumber)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rewrites one occurrence of a group, at sStartDate, to the current preparer selection under
    ''' newGroupGUID. Rows of still-selected preparers are rewritten in place with their own event
    ''' link, newly selected preparers get appended unlinked rows, and deselected ones are
    ''' soft-deleted. All other details, the end time included, come from the current properties
    ''' through SaveSingleRow; nothing happens when the occurrence has no rows or no preparer is
    ''' selected.
    ''' </summary>
    Public Sub SaveOneGroupAppointment(ByVal sGroupGUID As String, ByVal sStartDate As Date, ByVal newGroupGUID As String)
        'this will only change the GROUPGUID to the new GROUPGUID for one instance of a group
        'not the recurrencedate only the groupdate because one group can have multiple recurrences
        'since this call is always the old data but only with different SELECTED prep for name, the startdate 
        'will be the same as the group startdate, only the PrepsLB will have different items, so added and 
        'deleted preps are handled here
        Dim AllPreps As New List(Of OneGroupApponiment)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGroupGUID _
                                                                   And s.StartDate = sStartDate)
            Dim OGA As New OneGroupApponiment
            OGA.GroupGUID = CheckItem.groupGUID
            OGA.RecordNumber = CheckItem.recordNumber
            OGA.Prep = CheckItem.preparer
            OGA.StartDate = CheckItem.StartDate
            OGA.SaveRecord = False
            OGA.AddedPrep = False
            OGA.EventId = CheckItem.EventId
            OGA.EventApp = CheckItem.EventApp
            AllPreps.Add(OGA)
        Next
        If AllPreps.Count < 1 Then Return
        If PrepsLB.SelectedItems.Count < 1 Then Return
        ' Matching is case-insensitive; a selected preparer with several rows at this start marks
        ' all of them kept.
        For Each prep As String In PrepsLB.SelectedItems
            Dim PrepFound As Boolean = False
            For Each OGA As OneGroupApponiment In AllPreps
                If OGA.Prep.ToLower = prep.ToLower Then
                    PrepFound = True
                    OGA.SaveRecord = True
                End If
            Next
            If Not PrepFound Then
                Dim OGA As New OneGroupApponiment
                OGA.GroupGUID = sGroupGUID
                OGA.RecordNumber = ""
                OGA.Prep = prep
                OGA.StartDate = sStartDate
                OGA.SaveRecord = True
                OGA.AddedPrep = True
                AllPreps.Add(OGA)
            End If
        Next
        ' Row kinds: kept (SaveRecord True, AddedPrep False), added (both True) and removed (both
        ' False).
        For Each OGA As OneGroupApponiment In AllPreps
            If OGA.SaveRecord = True And OGA.AddedPrep = False Then
                _recordNumber = OGA.RecordNumber
                _newApptNumber = CType(OGA.RecordNumber, Integer)
                _preparer = OGA.Prep
                _tempStartDate = OGA.StartDate
                _groupGUID = newGroupGUID
                _EventId = OGA.EventId
                _EventApp = OGA.EventApp
                SaveSingleRow()
            ElseIf OGA.SaveRecord = True And OGA.AddedPrep = True Then
                Dim newapptcount As Integer
                newapptcount = mainWindow.items.Count
                ' recordNumber is kept in step, as text, with the appended index.
                _recordNumber = CType(newapptcount, String)
                _newApptNumber = newapptcount
                _preparer = OGA.Prep
                _tempStartDate = OGA.StartDate
                _groupGUID = newGroupGUID
                _EventId = String.Empty
                _EventApp = String.Empty
                _exported = False
                SaveSingleRow()
            ElseIf OGA.SaveRecord = False And OGA.AddedPrep = False Then 'deleted preps from group list
                'sGroupGUID parameter is original groupguid
                DeleteAppointment(OGA.GroupGUID, CType(OGA.RecordNumber, Integer))
            End If
        Next
        ' With one preparer left, non-deleted rows at this start that still hold sGroupGUID are
        ' ungrouped; kept rows were just rewritten under newGroupGUID, so this matches them only
        ' when newGroupGUID equals sGroupGUID.
        If PrepsLB.SelectedItems.Count = 1 Then 'no longer one group appointent
            For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = _
                                                                           sGroupGUID And s.startdate = sStartDate And Not s.deleted)
                CheckItem.deleted = False
                CheckItem.groupFlag = False
                CheckItem.groupGUID = ""
                mainWindow.SaveRecord(CheckItem.recordNumber)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Variant that also moves the occurrence: kept rows are rewritten from sNewStartDate to
    ''' sEndStartDate with recurrenceGUID cleared, detaching them from their series, while newly
    ''' selected preparers are created at the old sStartDate. Selection handling, soft deletes and
    ''' the single-preparer cleanup match the overload above.
    ''' </summary>
    Public Sub SaveOneGroupAppointment(ByVal sGroupGUID As String, ByVal sStartDate As Date,
                                       ByVal newGroupGUID As String, ByVal sNewStartDate As Date, ByVal sEndStartDate As Date)
        'this will only change the GROUPGUID to the new GROUPGUID for one instance of a group
        'not the recurrencedate only the groupdate because one group can have multiple recurrences
        'since this call is always the old data but only with different SELECTED prep for name, the startdate 
        'will be the same as the group startdate, only the PrepsLB will have different items, so added and 
        'deleted preps are handled here
        Dim AllPreps As New List(Of OneGroupApponiment)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGroupGUID _
                                                                   And s.StartDate = sStartDate)
            Dim OGA As New OneGroupApponiment
            OGA.GroupGUID = CheckItem.groupGUID
            OGA.RecordNumber = CheckItem.recordNumber
            OGA.Prep = CheckItem.preparer
            OGA.StartDate = CheckItem.StartDate
            OGA.SaveRecord = False
            OGA.AddedPrep = False
            OGA.Exported = CheckItem.exported
            OGA.EventId = CheckItem.EventId
            AllPreps.Add(OGA)
        Next
        If AllPreps.Count < 1 Then Return
        If PrepsLB.SelectedItems.Count < 1 Then Return
        For Each prep As String In PrepsLB.SelectedItems
            Dim PrepFound As Boolean = False
            For Each OGA As OneGroupApponiment In AllPreps
                If OGA.Prep.ToLower = prep.ToLower Then
                    PrepFound = True
                    OGA.SaveRecord = True
                End If
            Next
            If Not PrepFound Then
                Dim OGA As New OneGroupApponiment
                OGA.GroupGUID = sGroupGUID
                OGA.RecordNumber = ""
                OGA.Prep = prep
                OGA.StartDate = sStartDate
                OGA.SaveRecord = True
                OGA.AddedPrep = True
                AllPreps.Add(OGA)
            End If
        Next
        For Each OGA As OneGroupApponiment In AllPreps
            If OGA.SaveRecord = True And OGA.AddedPrep = False Then
                _recordNumber = OGA.RecordNumber
                _newApptNumber = CType(OGA.RecordNumber, Integer)
                _preparer = OGA.Prep
                _tempStartDate = sNewStartDate
                _tempEndDate = sEndStartDate
                _recurrenceGUID = ""
                _groupGUID = newGroupGUID
                SaveSingleRow()
            ElseIf OGA.SaveRecord = True And OGA.AddedPrep = True Then
                Dim newapptcount As Integer
                newapptcount = mainWindow.items.Count
                _recordNumber = CType(newapptcount, String)
                _newApptNumber = newapptcount
                _preparer = OGA.Prep
                _tempStartDate = OGA.StartDate
                _groupGUID = newGroupGUID
                _EventId = String.Empty
                _EventApp = String.Empty
                _exported = False
                SaveSingleRow()
            ElseIf OGA.SaveRecord = False And OGA.AddedPrep = False Then 'deleted preps from group list
                'sGroupGUID parameter is original groupguid
                DeleteAppointment(OGA.GroupGUID, CType(OGA.RecordNumber, Integer))
            End If
        Next
        If PrepsLB.SelectedItems.Count = 1 Then 'no longer one group appointent
            For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = _
                                                                           sGroupGUID And s.startdate = sStartDate And Not s.deleted)
                CheckItem.deleted = False
                CheckItem.groupFlag = False
                CheckItem.groupGUID = ""
                mainWindow.SaveRecord(CheckItem.recordNumber)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Applies the current preparer selection to every occurrence of a group from sStartDate on.
    ''' Kept rows are rewritten at their own start and end with the current details and groupGUID; a
    ''' newly selected preparer gets one appended row at sStartDate; rows of deselected preparers
    ''' are soft-deleted. When only one preparer is selected, sPrep's remaining rows are ungrouped
    ''' and lose their recurrence settings.
    ''' </summary>
    Public Sub SaveAllGroupAppointment(ByVal sGroupGUID As String, ByVal sStartDate As Date, ByVal sPrep As String)
        Dim AllPreps As New List(Of OneGroupApponiment)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGroupGUID _
                                                                           And s.StartDate >= sStartDate)
            Dim OGA As New OneGroupApponiment
            OGA.GroupGUID = CheckItem.groupGUID
            OGA.RecordNumber = CheckItem.recordNumber
            OGA.Prep = CheckItem.preparer
            OGA.StartDate = CheckItem.StartDate
            OGA.EndDate = CheckItem.EndDate
            OGA.SaveRecord = False
            OGA.AddedPrep = False
            OGA.EventId = CheckItem.EventId
            OGA.EventApp = CheckItem.EventApp
            AllPreps.Add(OGA)
        Next
        If AllPreps.Count < 1 Then Return
        If PrepsLB.SelectedItems.Count < 1 Then Return
        For Each prep As String In PrepsLB.SelectedItems
            Dim PrepFound As Boolean = False
            For Each OGA As OneGroupApponiment In AllPreps
                If OGA.Prep.ToLower = prep.ToLower Then
                    PrepFound = True
                    OGA.SaveRecord = True
                End If
            Next
            If Not PrepFound Then
                Dim OGA As New OneGroupApponiment
                OGA.GroupGUID = sGroupGUID
                OGA.RecordNumber = ""
                OGA.Prep = prep
                OGA.StartDate = sStartDate
                OGA.SaveRecord = True
                OGA.AddedPrep = True
                AllPreps.Add(OGA)
            End If
        Next
        For Each OGA As OneGroupApponiment In AllPreps
            If OGA.SaveRecord = True And OGA.AddedPrep = False Then
                _recordNumber = OGA.RecordNumber
                _newApptNumber = CType(OGA.RecordNumber, Integer)
                _preparer = OGA.Prep
                _tempStartDate = OGA.StartDate
                _tempEndDate = OGA.EndDate
                _EventId = OGA.EventId
                _EventApp = OGA.EventApp
                SaveSingleRow()
            ElseIf OGA.SaveRecord = True And OGA.AddedPrep = True Then
                Dim newapptcount As Integer
                newapptcount = mainWindow.items.Count
                _recordNumber = CType(newapptcount, String)
                _newApptNumber = newapptcount
                _preparer = OGA.Prep
                _tempStartDate = OGA.StartDate
                ' The length is copied from the first found row; for example a 10:00 to 11:30 row
                ' gives the new row 90 minutes.
                _tempEndDate = OGA.StartDate.Add(AllPreps(0).EndDate - AllPreps(0).StartDate)
                _EventId = String.Empty
                _EventApp = String.Empty
                SaveSingleRow()
            ElseIf OGA.SaveRecord = False And OGA.AddedPrep = False Then 'deleted preps from group list
                'sGroupGUID parameter is original groupguid
                DeleteAppointment(OGA.GroupGUID, CType(OGA.RecordNumber, Integer))
            End If
        Next
        If PrepsLB.SelectedItems.Count = 1 Then 'save all supposed to be group appointment
            For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = _
                                                                           sGroupGUID And s.startdate >= sStartDate _
                                                                           And s.preparer.ToLower = sPrep.ToLower And Not s.deleted)
                CheckItem.deleted = False
                CheckItem.groupFlag = False
                CheckItem.groupGUID = ""
                CheckItem.recurrenceGUID = ""
                CheckItem.recurrenceEnd = Nothing
                CheckItem.weekDays = 0
                CheckItem.weekOfMonth = 0
                mainWindow.SaveRecord(CheckItem.recordNumber)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Stamps one series GUID on every non-deleted row of a group and persists each.
    ''' </summary>
    Public Sub saveRecurGUIDToExistGroupRows(ByVal sGroupGUID As String, ByVal sRecurGUID As String)
        For Each CheckItem As CalendarItem In mainWindow.items.FindAll(Function(s) s.groupGUID = sGroupGUID _
                                                                           And Not s.deleted)
            CheckItem.recurrenceGUID = sRecurGUID
            mainWindow.SaveRecord(CheckItem.recordNumber)
        Next

    End Sub

    'personal to each preparer
    Public Function CheckForConflicts(ByVal sRecordNumber As String, ByVal sStartTime As Date, ByVal sEndTime As String) As Boolean

        ' For each selected preparer, shows any conflicting appointments and asks whether to save
        ' anyway. Returns True when at least one preparer is clear or accepted; declined preparers
        ' are deselected only when several are selected. Example: A and B selected, A conflicts
        ' and the user answers No while B is clear, so the result is True and A is deselected;
        ' with A alone the result is False.
        Dim RetValue As Boolean = False
        Dim clearTheList As Boolean = False
        Dim removeNames As New List(Of String)
        Dim str As String
        Dim CheckApp As String
        Dim sRec As String

        sRec = sRecordNumber
        For Each st As String In PrepsLB.SelectedItems
            CheckApp = st
            str = CheckIfPreparerHasConflictingAppt(sStartTime, sEndTime, CheckApp, sRec)
            If str.Trim <> "" Then
                clearTheList = True
                If MsgBoxResult.No = MsgBox(str, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "MibeRex") Then
                    removeNames.Add(st)
                Else
                    RetValue = True
                End If
            Else
                RetValue = True

            End If
        Next
        If RetValue = True Then
            If clearTheList Then
                If PrepsLB.SelectedItems.Count > 1 Then
                    If removeNames.Count > 0 Then
                        For Each remove As String In removeNames
                            ' Selecting the name and then removing it from SelectedItems leaves it
                            ' deselected.
                            PrepsLB.SelectedItem = remove
                            PrepsLB.SelectedItems.Remove(remove)
                        Next

                    End If
                End If
            End If
        End If
        Return RetValue
    End Function
    'personal to each preparer
    Public Function CheckForConflictsPriorGroup(ByVal sRecordNumber As String, ByVal sStartTime As Date, ByVal sEndTime As String) As Boolean

        ' Same prompts, but rows of oldAppt's own group are not counted as conflicts, and the
        ' check runs only when oldAppt is grouped. An ungrouped oldAppt, or an empty selection,
        ' returns True without asking; declined preparers are deselected whenever several are
        ' selected, regardless of the result. oldAppt must be set.
        Dim RetValue As Boolean = False
        Dim clearTheList As Boolean = False
        Dim foundClearList As Boolean = False
        Dim foundPrepGroup As Boolean = False
        Dim removeNames As New List(Of String)
        Dim str As String
        Dim CheckApp As String
        Dim sRec As String

        sRec = sRecordNumber
        Dim removenames2 As New List(Of String)
        If oldAppt.groupFlag Then
            For Each st As String In PrepsLB.SelectedItems
                foundPrepGroup = True
                CheckApp = st
                Dim CheckGroup As String = oldAppt.groupGUID
                str = CheckIfPreparerHasConflictingAppt(sStartTime, sEndTime, CheckApp, sRec, CheckGroup)
                If str.Trim <> "" Then
                    clearTheList = True
                    If MsgBoxResult.No = MsgBox(str, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "MibeRex") Then
                        removeNames.Add(st)
                    Else
                        RetValue = True
                    End If
                Else
                    RetValue = True

                End If
            Next
            If foundPrepGroup = False Then
                'remove entire group add new group
                Return True

            End If
            If clearTheList Then
                If PrepsLB.SelectedItems.Count > 1 Then
                    If removeNames.Count > 0 Then
                        For Each remove As String In removeNames
                            PrepsLB.SelectedItem = remove
                            PrepsLB.SelectedItems.Remove(remove)
                        Next

                    End If
                End If
            End If
        Else
            RetValue = True
        End If ' old recur and group pero pref
        Return RetValue
    End Function
    ''' <summary>
    ''' Builds a message listing up to three non-deleted appointments of sPrep that overlap the
    ''' given span, skipping the row numbered sSendRecNum (blank skips none, non-numeric text throws
    ''' in Convert.ToInt32), and returns an empty string when none overlap. Touching spans do not
    ''' conflict: with an existing 10:00 to 11:00, a new 11:00 to 12:00 meets none of the tests
    ''' while 10:30 to 11:30 meets the first; an equal start or an equal end always counts.
    ''' </summary>
    Public Function CheckIfPreparerHasConflictingAppt(ByVal sStartDate As Date, ByVal sEndDate As Date,
    ByVal sPrep As String, ByVal sSendRecNum As String) As String
        Dim nextName As String = ""
        Dim storenext As New StringBuilder
        Dim total As Integer = 0
        Dim sendRecNum As Integer = -1
        If sSendRecNum.Trim <> "" Then
            sendRecNum = Convert.ToInt32(sSendRecNum)
        End If
        storenext.Append("")
        For Each conflictAppt As CalendarItem In mainWindow.items.FindAll(Function(s) s.preparer.ToLower = sPrep.ToLower _
                                And ((sStartDate > s.StartDate And sStartDate < s.EndDate) Or
                                        (sEndDate > s.StartDate And sEndDate < s.EndDate) Or
                                        (sStartDate = s.StartDate) Or
                                        (sEndDate = s.EndDate) Or
                                        (sStartDate < s.StartDate And sEndDate > s.EndDate) Or
                                        (sStartDate > s.StartDate And sEndDate < s.EndDate)) _
                                        And Not s.recordNumber = sendRecNum And Not s.deleted)
            ' Blank lines separate each listed conflict from the one before.
            If total >= 1 Then
                storenext.Append(System.Environment.NewLine)
                storenext.Append(System.Environment.NewLine)
            End If

            storenext.Append("This appointment conflicts with another.")
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Preparer: " + sPrep)
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("With: " + conflictAppt.firstName + " " + conflictAppt.lastName + " " + conflictAppt.companyName)
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Date: " + conflictAppt.StartDate.ToShortDateString)
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Time: " + conflictAppt.StartDate.ToShortTimeString)
            total += 1
            ' At most three conflicts are listed; any further ones are not mentioned.
            If total >= 3 Then
                Exit For
            End If
        Next
        If total > 0 Then
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Do you wish to save this appointment anyway?")
        End If

        Return storenext.ToString
    End Function

    ''' <summary>
    ''' Same as the overload above, but rows belonging to group sGroupGUID are ignored, so members
    ''' of the group being edited do not conflict with each other.
    ''' </summary>
    Public Function CheckIfPreparerHasConflictingAppt(ByVal sStartDate As Date, ByVal sEndDate As Date,
    ByVal sPrep As String, ByVal sSendRecNum As String, ByVal sGroupGUID As String) As String
        Dim nextName As String = ""
        Dim storenext As New StringBuilder
        Dim total As Integer = 0
        Dim sendRecNum As Integer = -1
        If sSendRecNum.Trim <> "" Then
            sendRecNum = Convert.ToInt32(sSendRecNum)
        End If
        storenext.Append("")
        For Each conflictAppt As CalendarItem In mainWindow.items.FindAll(Function(s) s.preparer.ToLower = sPrep.ToLower _
                                And ((sStartDate > s.StartDate And sStartDate < s.EndDate) Or
                                        (sEndDate > s.StartDate And sEndDate < s.EndDate) Or
                                        (sStartDate = s.StartDate) Or
                                        (sEndDate = s.EndDate) Or
                                        (sStartDate < s.StartDate And sEndDate > s.EndDate) _
                                         Or (sStartDate > s.StartDate And sEndDate < s.EndDate)) _
                                        And Not s.recordNumber = sendRecNum And Not s.deleted _
                                        And sGroupGUID <> s.groupGUID)
            If total >= 1 Then
                storenext.Append(System.Environment.NewLine)
                storenext.Append(System.Environment.NewLine)
            End If

            storenext.Append("This appointment conflicts with another.")
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Preparer: " + sPrep)
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("With: " + conflictAppt.firstName + " " + conflictAppt.lastName + " " + conflictAppt.companyName)
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Date: " + conflictAppt.StartDate.ToShortDateString)
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Time: " + conflictAppt.StartDate.ToShortTimeString)
            total += 1
            If total >= 3 Then
                Exit For
            End If
        Next
        If total > 0 Then
            storenext.Append(System.Environment.NewLine)
            storenext.Append(System.Environment.NewLine)
            storenext.Append("Do you wish to save this appointment anyway?")
        End If

        Return storenext.ToString
    End Function
    ''' <summary>
    ''' Records the loaded item, or Nothing for a new one, and its recurrence settings, then
    ''' classifies it as a Save through GetUpdateType with bSetPrior True to fix the prior type used
    ''' for transitions. A new appointment gets UpdateNormal, and the current NoLongerGroup value
    ''' also affects the result.
    ''' </summary>
    Public Sub SetUpdatetype(ByVal calendarItem As CalendarItem)
        'This procedure must be called every time the screen is loaded with an old appointment

        'call with nothing for New record
        _originalCalendarItem = calendarItem
        If IsNothing(calendarItem) Then
            ' A new appointment has no prior recurrence: empty type and GUID and zero weekday and
            ' week masks.
            _priorRecurrenceEnd = "01/01/0001 00:00:00"
            _priorRecurrenceType = ""
            _priorRecurrenceGUID = ""
            _priorWeekDays = 0
            _priorWeekOfMonth = 0
        Else
            _priorRecurrenceEnd = calendarItem.recurrenceEnd
            _priorRecurrenceType = calendarItem.recurrenceType
            _priorRecurrenceGUID = calendarItem.recurrenceGUID
            _priorWeekDays = calendarItem.weekDays
            _priorWeekOfMonth = calendarItem.weekOfMonth
        End If
        _priorUpdateType = GetUpdateType(SaveAppointment.ShowMessage.Save, True)

    End Sub
    ''' <summary>
    ''' Returns the load-time type stored by SetUpdatetype without classifying anything.
    ''' </summary>
    Public Function GetUpdateType() As UpdateType
        Return _priorUpdateType
    End Function
End Class

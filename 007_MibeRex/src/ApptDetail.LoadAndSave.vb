Imports System.Windows.Forms.Calendar

''' <summary>
''' The appointment dialog's constructors and load, and its toolbar: save, delete, find next,
''' recurrence, data entry and exit.
''' </summary>
Partial Public Class ApptDetail
    Inherits System.Windows.Forms.Form

#Region "Constructors and load"
    ''' <summary>A new appointment at startDate for the main window's preparer.</summary>
    Public Sub New(ByVal startDate As Date, ByVal pHnd As IntPtr)
        Me.New(startDate, Nothing, pHnd)
    End Sub

    ''' <summary>A new appointment at startDate for prep.</summary>
    Public Sub New(ByVal startDate As Date, ByVal prep As String, ByVal pHnd As IntPtr)
        InitializeComponent()
        ' Init must run before LoadNew because it sets mainWindow, fills PrepsLB and creates
        ' oSaveAppointment, and LoadNew uses all three.
        Init(pHnd)
        LoadNew(New CalendarItem(mainWindow.Calendar1) With {.StartDate = startDate, .EndDate = startDate}, prep)
        ' bOnLoad stays True from Init until here, so IDTXT_TextChanged ignores the text that
        ' loading puts into the fields.
        bOnLoad = False
    End Sub

    ''' <summary>An existing appointment.</summary>
    Public Sub New(ByVal item As CalendarItem, ByVal pHnd As IntPtr)
        InitializeComponent()
        Init(pHnd)
        ' Tag keeps the saved item, and SaveFromFields and the delete handler read it back later.
        LoadExisting(item)
        bOnLoad = False
    End Sub

    ''' <summary>A new appointment over a blank item of the calendar (its slots and preparer column).</summary>
    Public Sub New(ByVal item As CalendarItem, ByVal pHnd As IntPtr, ByVal fromCalendar As Integer)
        InitializeComponent()
        Init(pHnd)
        ' The blank slot's own dates and preparer column are used. If its end is not after its
        ' start, LoadNew gives it the default duration.
        LoadNew(item, item.preparer)
        bOnLoad = False
    End Sub

    ''' <summary>
    ''' A new appointment for the client with ID ssn (a start with a client ID), filled from that
    ''' client's latest appointment; placed at location when another dialog was open.
    ''' </summary>
    Public Sub New(ByVal startDate As Date, ByVal prep As String, ByVal ssn As String, ByVal pHnd As IntPtr, ByVal bCalendarStarted As Boolean, ByVal location As Point)
        ' This chained constructor clears bOnLoad when it finishes, so it is set again below
        ' before the ID field is filled.
        Me.New(startDate, prep, pHnd)
        If bCalendarStarted Then
            StartPosition = FormStartPosition.Manual
            Me.Location = location
        End If
        ' This stops IDTXT_TextChanged from firing a second fill. FillClientFromAppointments is
        ' called directly instead, whatever the ID's length.
        bOnLoad = True
        IDTXT.Text = ssn
        FillClientFromAppointments(ssn)
        bOnLoad = False
    End Sub

    Private Sub Init(ByVal pHnd As IntPtr)
        bOnLoad = True
        ' The main window is found from the handle. If the handle is not a Form1, the
        ' application's stored Form1 is used instead.
        mainWindow = TryCast(Control.FromHandle(pHnd), Form1)
        If mainWindow Is Nothing Then mainWindow = ApplicationState.Form1
        ' Only the preparer names are copied as strings, so selecting here does not change the
        ' main window's list.
        For Each p In mainWindow.PrepsLB.Items
            PrepsLB.Items.Add(p.ToString)
        Next
        Dim clientStatus As New EnumComboBox(cboClientType, GetType(clientStat))
        clientStatus.setEnumValues()
        Dim appointType As New EnumComboBox(cboAppointType, GetType(apptType))
        appointType.setEnumValues()
        FillComboBoxDefaults(0)
        ' One SaveAppointment serves the whole dialog. Save, delete and the recurrence dialog all
        ' read or set its fields.
        oSaveAppointment = New SaveAppointment With {.mainWindow = mainWindow, .apptWindow = Me, .PrepsLB = PrepsLB}
    End Sub

    Private Sub LoadNew(ByVal item As CalendarItem, ByVal prep As String)
        ' Tag holds the item being edited, as it does for an existing appointment.
        Tag = item
        Dim start As Date = item.StartDate
        Dim finish As Date = item.EndDate
        ' A missing end gets the default duration, with the setting clamped to a valid index of
        ' ApptDurationMinutes. For example, a setting of 9 with a four-entry table uses index 3,
        ' and a negative setting uses index 0.
        If finish <= start Then finish = start.AddMinutes(Form1.ApptDurationMinutes(Math.Max(0, Math.Min(mainWindow.settings.ApptDuration, Form1.ApptDurationMinutes.Length - 1))))
        SetTimes(start, finish)
        ' The times are read back from the pickers, so they are the values the pickers actually
        ' hold.
        NewStartDate = StartTimeDTP.Value
        NewEnddate = EndTimeDTP.Value
        ' The preparer is chosen in this order: the given name, then the main window's selected
        ' preparer, then the logged user unless that user is "admin". If none applies, nothing is
        ' selected.
        If String.IsNullOrWhiteSpace(prep) Then prep = mainWindow.SelectedPrepCMB.Text
        If String.IsNullOrWhiteSpace(prep) AndAlso mainWindow.loggedUser <> "admin" Then prep = mainWindow.loggedUser
        SelectPreparer(prep)
        ReminderCHK.Checked = mainWindow.settings.RemindersOnOff
        PrivateCHK.Checked = mainWindow.settings.PrivateDefault
        Dim clientStatus As New EnumComboBox(cboClientType, GetType(clientStat))
        ' These are the same codes LoadExisting falls back to when a saved item has none.
        clientStatus.SetComboSelected("X")
        Dim appointType As New EnumComboBox(cboAppointType, GetType(apptType))
        appointType.SetComboSelected("I")
        CrtByName.Text = mainWindow.loggedUser
        ' Both helpers receive Nothing here, where LoadExisting passes the saved item.
        saveRecurFields(Nothing)
        oSaveAppointment.SetUpdatetype(Nothing)
    End Sub

    Private Sub LoadExisting(ByVal item As CalendarItem)
        Tag = item
        FirstNameTXT.Text = item.firstName
        LastNameTXT.Text = item.lastName
        CompanyNameTXT.Text = item.companyName
        ' If(x, "") turns a Nothing field into "" so that Trim and FormatPhone get a string. Name,
        ' comment and address fields are assigned as they are.
        IDTXT.Text = If(item.SSN, "").Trim
        PhoneDayTXT.Text = FormatPhone(If(item.phoneDay, "").Trim)
        ExtDayTXT.Text = If(item.EXTDay, "").Trim
        PhoneEveTXT.Text = FormatPhone(If(item.phoneEve, "").Trim)
        ExtEveTXT.Text = If(item.EXTEve, "").Trim
        PhoneCellTXT.Text = FormatPhone(If(item.phoneCell, "").Trim)
        CommentTXT.Text = item.comment
        StreetTXT.Text = item.street
        CityTXT.Text = item.city
        STTXT.Text = item.st
        ZipTXT.Text = item.ZIP
        EmailTXT.Text = item.email
        ReminderCHK.Checked = item.reminder
        PrivateCHK.Checked = item.privateFlag
        Dim clientStatus As New EnumComboBox(cboClientType, GetType(clientStat))
        ' A blank code falls back to the new-appointment default. Otherwise the trimmed code is
        ' selected.
        clientStatus.SetComboSelected(If(String.IsNullOrWhiteSpace(item.clientStat), "X", item.clientStat.Trim))
        Dim appointType As New EnumComboBox(cboAppointType, GetType(apptType))
        appointType.SetComboSelected(If(String.IsNullOrWhiteSpace(item.apptType), "I", item.apptType.Trim))
        GetSchColorSelection(item)
        CrtByName.Text = item.crtByName
        RecordNumberTXT.Text = item.recordNumber.ToString
        SetTimes(item.StartDate, item.EndDate)
        ' For a group, every member with the same group GUID and the same start that is not
        ' deleted has its preparer selected, so the list shows all attendees.
        If item.groupFlag AndAlso Not String.IsNullOrWhiteSpace(item.groupGUID) Then
            For Each member In mainWindow.items.FindAll(Function(a) a.groupGUID = item.groupGUID AndAlso a.StartDate = item.StartDate AndAlso Not a.deleted)
                SelectPreparer(member.preparer)
            Next
        End If
        ' The item's own preparer is selected last. SelectPreparer adds it to the list if it is
        ' missing.
        SelectPreparer(item.preparer)
        saveRecurFields(item)
        oSaveAppointment.SetUpdatetype(item)
    End Sub

    Private Sub SetTimes(ByVal start As Date, ByVal finish As Date)
        ' The date picker keeps only the date. SaveFromFields later joins that date with each time
        ' picker's time of day.
        ApptDateDTP.Value = start.Date
        StartTimeDTP.Value = start
        EndTimeDTP.Value = finish
        setDuration(start, finish)
    End Sub

    Private Sub SelectPreparer(ByVal prep As String)
        If String.IsNullOrWhiteSpace(prep) Then Exit Sub
        Dim index As Integer = -1
        ' Names are compared trimmed and without regard to case. When several entries match, the
        ' last one wins.
        For i As Integer = 0 To PrepsLB.Items.Count - 1
            If PrepsLB.Items(i).ToString.ToLower = prep.Trim.ToLower Then index = i
        Next
        ' A name not in the list is added in lower case so it can still be selected. Add returns
        ' the new index.
        If index < 0 Then index = PrepsLB.Items.Add(prep.Trim.ToLower)
        ' SetSelected adds to the current selection without clearing it, so repeated calls build
        ' up a multi-preparer selection.
        PrepsLB.SetSelected(index, True)
    End Sub

    ''' <summary>New when it is no saved appointment: record 0 with neither name (a blank calendar item).</summary>
    Private Shared Function IsNewItem(ByVal item As CalendarItem) As Boolean
        ' A blank calendar slot also has record 0, so the name check is what separates it from the
        ' first saved record.
        Return item Is Nothing OrElse (item.recordNumber = 0 AndAlso IsNothing(item.firstName) AndAlso IsNothing(item.lastName))
    End Function

    ''' <summary>Fills the client's name, phones, address and e-mail from their latest appointment.</summary>
    Private Sub FillClientFromAppointments(ByVal ssn As String)
        If String.IsNullOrWhiteSpace(ssn) Then Exit Sub
        ' Only non-deleted items with the same trimmed ID are considered. Sorting by start and
        ' taking the last gives the latest appointment, or Nothing if there is none.
        Dim last = mainWindow.items.Where(Function(a) Not a.deleted AndAlso If(a.SSN, "").Trim = ssn.Trim).OrderBy(Function(a) a.StartDate).LastOrDefault
        If last Is Nothing Then Exit Sub
        ' These fields are overwritten unconditionally. Extensions and the comment are left as
        ' they are.
        FirstNameTXT.Text = last.firstName
        LastNameTXT.Text = last.lastName
        CompanyNameTXT.Text = last.companyName
        PhoneDayTXT.Text = FormatPhone(If(last.phoneDay, "").Trim)
        PhoneEveTXT.Text = FormatPhone(If(last.phoneEve, "").Trim)
        PhoneCellTXT.Text = FormatPhone(If(last.phoneCell, "").Trim)
        StreetTXT.Text = last.street
        CityTXT.Text = last.city
        STTXT.Text = last.st
        ZipTXT.Text = last.ZIP
        EmailTXT.Text = last.email
    End Sub

    ''' <summary>A complete nine-digit ID of a known client fills the empty client fields.</summary>
    Private Sub IDTXT_TextChanged(sender As Object, e As EventArgs) Handles IDTXT.TextChanged
        ' Nothing happens during loading or until exactly nine characters are present, so partial
        ' typing does not trigger a lookup.
        If bOnLoad OrElse IDTXT.TextLength <> 9 Then Exit Sub
        ' The fill runs only when all three name fields are empty, so names the user typed are
        ' never overwritten.
        If FirstNameTXT.Text.Trim = "" AndAlso LastNameTXT.Text.Trim = "" AndAlso CompanyNameTXT.Text.Trim = "" Then FillClientFromAppointments(IDTXT.Text)
    End Sub
#End Region

#Region "Save and delete"
    Private Sub TBSaveAppt_Click(sender As Object, e As EventArgs) Handles TBSaveAppt.Click
        If SaveFromFields() Then
            ' bOnSave is set before Close here, as on every path that closes after a save or
            ' delete.
            bOnSave = True
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the dialog's appointment in place in the appointment file: one row, one row per
    ''' preparer of a group, or one row per occurrence of a recurrence. False when a check fails or
    ''' the user cancels.
    ''' </summary>
    Private Function SaveFromFields() As Boolean
        ' The phones are checked in turn. Focus moves to the first invalid one and nothing is
        ' saved.
        For Each phone In {PhoneDayTXT, PhoneEveTXT, PhoneCellTXT}
            If Not ValidatePhoneOnSave(phone.Text) Then
                MsgBox("Invalid Phone! Please enter 7 or 10 digits", MsgBoxStyle.Exclamation, "MibeRex")
                phone.Focus()
                Return False
            End If
        Next
        If PrepsLB.SelectedItems.Count = 0 Then
            MsgBox("Please select a preparer.", MsgBoxStyle.Exclamation, "MibeRex")
            Return False
        End If
        ' The date comes from the date picker and the times from the time pickers. For example,
        ' 3/10 with a start of 9:00 and an end of 8:30 gives finish <= start, so the save is
        ' refused.
        Dim start As Date = ApptDateDTP.Value.Date.Add(StartTimeDTP.Value.TimeOfDay)
        Dim finish As Date = ApptDateDTP.Value.Date.Add(EndTimeDTP.Value.TimeOfDay)
        If finish <= start Then
            MsgBox("The end time must be later than the start time.", MsgBoxStyle.Exclamation, "MibeRex")
            Return False
        End If

        Dim item As CalendarItem = CType(Tag, CalendarItem)
        Dim isNew As Boolean = IsNewItem(item)
        ' The form's values are copied onto the shared SaveAppointment. The recurrence fields are
        ' not set here, so whatever is already on the object is kept.
        Dim sa As SaveAppointment = oSaveAppointment
        sa.oldAppt = item
        sa.startDate = start
        sa.endDate = finish
        sa.tempStartDate = start
        sa.tempEndDate = finish
        sa.tempDurration = finish - start
        sa.firstName = FirstNameTXT.Text.Trim
        sa.lastName = LastNameTXT.Text.Trim
        sa.companyName = CompanyNameTXT.Text.Trim
        sa.ssn = IDTXT.Text.Trim
        ' Phones are stored unformatted, and every load formats them again with FormatPhone.
        sa.phoneDay = UnFormatPhone(PhoneDayTXT.Text)
        sa.extDay = ExtDayTXT.Text.Trim
        sa.phoneEve = UnFormatPhone(PhoneEveTXT.Text)
        sa.extEve = ExtEveTXT.Text.Trim
        sa.phoneCell = UnFormatPhone(PhoneCellTXT.Text)
        sa.comment = CommentTXT.Text
        sa.street = StreetTXT.Text.Trim
        sa.city = CityTXT.Text.Trim
        sa.st = STTXT.Text.Trim.ToUpper
        sa.zip = ZipTXT.Text.Trim
        sa.email = EmailTXT.Text.Trim
        sa.reminder = ReminderCHK.Checked
        sa.privateFlag = PrivateCHK.Checked
        sa.clientStat = New EnumComboBox(cboClientType, GetType(clientStat)).GetComboSelected()
        sa.apptType = New EnumComboBox(cboAppointType, GetType(apptType)).GetComboSelected()
        Dim colorItem = TryCast(cboColor.SelectedItem, ImageComboItem)
        ' If no color is chosen, 0 is stored. Otherwise the color's ARGB value is stored.
        sa.appointmentColor = If(colorItem Is Nothing, 0, colorItem.AppointmentColor.ToArgb)
        Dim selectedPrep As String = PrepsLB.SelectedItems(0).ToString.ToLower
        ' An existing item keeps its own preparer on the main row if that preparer is still
        ' selected. For example, an item of "ann" with "bob" and "ann" selected stays "ann", not
        ' "bob".
        If Not isNew AndAlso PrepsLB.SelectedItems.Cast(Of Object).Any(Function(p) p.ToString.ToLower = item.preparer.ToLower) Then selectedPrep = item.preparer.ToLower
        sa.preparer = selectedPrep
        ' A new item gets the current count of items as its record number, which is the next list
        ' index. SaveRecord uses that same number to find the file slot.
        sa.newApptNumber = If(isNew, mainWindow.items.Count, item.recordNumber)
        sa.recordNumber = sa.newApptNumber.ToString
        ' The creator of an existing item is kept unless it is blank.
        sa.crtByName = If(isNew OrElse String.IsNullOrWhiteSpace(item.crtByName), mainWindow.loggedUser, item.crtByName)
        ' New appointments start with no external event link. Existing ones keep their link and
        ' their pending-push flag.
        sa.EventId = If(isNew, "", item.EventId)
        sa.EventApp = If(isNew, "", item.EventApp)
        sa.GoogleColorId = If(isNew, "", item.googlecolorid)
        sa.changedButNotPushed = Not isNew AndAlso item.changedButNotPushed
        ' Group fields are cleared first. IsGroup and IsRecur then come from the calls below,
        ' which run only after every field has been set.
        sa.groupFlag = False
        sa.groupGUID = ""
        sa.SetOtherFlags()
        sa.IsGroup = sa.SetGroupGUID()
        sa.IsRecur = sa.SetRecurrenceGUID()

        ' Each selected preparer is checked for overlapping appointments, with the item's own
        ' record number passed in and, for a group, its GUID. A No answer to any conflict cancels
        ' the whole save.
        For Each prep In PrepsLB.SelectedItems.Cast(Of Object).Select(Function(p) p.ToString)
            Dim own As String = If(isNew, "", item.recordNumber.ToString)
            Dim conflict As String = If(sa.IsGroup, sa.CheckIfPreparerHasConflictingAppt(start, finish, prep, own, sa.groupGUID),
                                        sa.CheckIfPreparerHasConflictingAppt(start, finish, prep, own))
            ' A blank message means no conflict, so nothing is asked.
            If conflict.Trim <> "" AndAlso MsgBox(conflict, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "MibeRex") = MsgBoxResult.No Then Return False
        Next

        ' The update type is taken before the prompt below can clear IsRecur or IsGroup, and it is
        ' then passed to SaveGroupRows.
        Dim check As SaveAppointment.UpdateType = sa.GetUpdateType(SaveAppointment.ShowMessage.Save, False)
        ' The user is asked only when the edited item already belonged to a series and is still
        ' recurring.
        If sa.IsRecur AndAlso Not isNew AndAlso Not String.IsNullOrWhiteSpace(_priorRecurrenceGUID) Then
            Dim prepName As String = ""
            Dim answer As SaveAppointment.ShowMessage = If(sa.IsGroup, sa.RecurGroupMessage(SaveAppointment.ShowMessage.Save, prepName),
                                                            sa.RecurMessage(SaveAppointment.ShowMessage.Save))
            Select Case answer
                Case SaveAppointment.ShowMessage.Cancel
                    Return False
                Case SaveAppointment.ShowMessage.SaveAll
                ' SaveAll keeps every recurrence field, so the rows of the series are rewritten
                ' too.
                Case Else
                    ' This occurrence only: it leaves the series.
                    sa.recurrenceGUID = ""
                    ' These recurrence fields are cleared along with the GUID, so the saved row
                    ' carries no series data.
                    sa.recurrenceType = ""
                    sa.weekDays = 0
                    sa.weekOfMonth = 0
                    sa.recurrenceEnd = Nothing
                    sa.IsRecur = False
                    ' SaveAttendee also takes this row out of the group, so only this preparer's
                    ' row is written.
                    If answer = SaveAppointment.ShowMessage.SaveAttendee Then sa.IsGroup = False
            End Select
        End If

        ' iAmSaving is raised for all the writes and is cleared in Finally even if a save throws.
        mainWindow.iAmSaving = True
        Try
            ' The main row is written first. Its MainApptItem then becomes the old item for the
            ' recurrence and group rows.
            sa.SaveSingleRow()
            If sa.IsRecur Then
                sa.oldAppt = sa.MainApptItem
                sa.SaveRecurRows()
                If sa.IsGroup Then sa.SaveGroupRows(check)
            ElseIf sa.IsGroup OrElse check = SaveAppointment.UpdateType.UpdateNoLongerGroup Then
                sa.oldAppt = sa.MainApptItem
                sa.SaveGroupRows(check)
            End If
        Finally
            mainWindow.iAmSaving = False
        End Try
        ' Tag now points at the saved item, so a later save or delete in the same dialog works on
        ' it.
        Tag = sa.MainApptItem
        mainWindow.PlaceItems()
        Return True
    End Function

    ''' <summary>Deletes the appointment, or, as the user chooses, its group meeting, one attendee or the rest of its series.</summary>
    Private Sub TBDeleteAppt_Click(sender As Object, e As EventArgs) Handles TBDeleteAppt.Click
        Dim item As CalendarItem = CType(Tag, CalendarItem)
        ' A never-saved item has nothing to delete, so the dialog simply closes.
        If IsNewItem(item) Then
            bOnSave = True
            Close()
            Exit Sub
        End If
        Dim sa As SaveAppointment = oSaveAppointment
        sa.oldAppt = item
        sa.startDate = item.StartDate
        Dim recNum As Long = item.recordNumber
        Dim done As Boolean = False
        Dim prepName As String = ""
        mainWindow.iAmSaving = True
        Try
            ' The update type picks the prompt. Any answer not handled below leaves done False, so
            ' the dialog stays open.
            Select Case sa.GetUpdateType(SaveAppointment.ShowMessage.Delete, False)
                Case SaveAppointment.UpdateType.DeleteRecurOnly, SaveAppointment.UpdateType.DeleteNoLongerGroupRecur
                    Select Case sa.RecurMessage(SaveAppointment.ShowMessage.Delete)
                        Case SaveAppointment.ShowMessage.DeleteOne
                            mainWindow.DeleteAppointment(recNum)
                            done = True
                        Case SaveAppointment.ShowMessage.DeleteALL
                            ' The (record, date) overload flags this item and every series member
                            ' starting on or after its start. Earlier occurrences are kept.
                            mainWindow.DeleteAppointment(recNum, item.StartDate)
                            done = True
                    End Select
                Case SaveAppointment.UpdateType.DeleteGroupOnly
                    If sa.GroupMessage(SaveAppointment.ShowMessage.Delete, prepName) = SaveAppointment.ShowMessage.DeleteALL Then
                        ' The 1L selects the overload that flags every item sharing this group
                        ' GUID as deleted.
                        mainWindow.DeleteAppointment(recNum, 1L)
                        done = True
                    End If
                Case SaveAppointment.UpdateType.DeleteRecurGroup
                    Select Case sa.RecurGroupMessage(SaveAppointment.ShowMessage.Delete, prepName)
                        Case SaveAppointment.ShowMessage.DeleteGroupAppointment
                            Dim guid As String = item.groupGUID
                            ' Only the members of this one occurrence are deleted, matched by GUID
                            ' and start, and then the calendar is redrawn.
                            For Each member In mainWindow.items.FindAll(Function(a) a.groupGUID = guid AndAlso a.StartDate = item.StartDate)
                                sa.DeleteAppointment(guid, member.recordNumber)
                            Next
                            mainWindow.PlaceItems()
                            done = True
                        Case SaveAppointment.ShowMessage.DeleteAttendee
                            ' This overload deletes only the entries with this preparer whose
                            ' group start equals this date.
                            mainWindow.DeleteAppointment(recNum, item.StartDate, item.preparer)
                            done = True
                        Case SaveAppointment.ShowMessage.DeleteALL
                            mainWindow.DeleteAppointment(recNum, item.StartDate)
                            done = True
                    End Select
                Case Else
                    ' The prompt uses the joined and trimmed name. For example, "Ann" and "Lee"
                    ' with no company give "Ann Lee".
                    Dim name As String = (item.firstName & " " & item.lastName & " " & item.companyName).Trim
                    If sa.DeleteNormal(item.StartDate, name) Then
                        mainWindow.DeleteAppointment(recNum)
                        done = True
                    End If
            End Select
        Finally
            mainWindow.iAmSaving = False
        End Try
        ' The dialog closes only after a delete. Cancelling any prompt leaves it open.
        If done Then
            bOnSave = True
            Close()
        End If
    End Sub

    ''' <summary>On closing with unsaved changes: save them, drop them, or stay open.</summary>
    Private Sub CheckIfDirty(sender As Object, e As FormClosingEventArgs)
        ' Without changes there is nothing to ask, and the dialog closes.
        If Not CheckIfChanged() Then Exit Sub
        Select Case MessageBox.Show("Do you want to save the changes to this appointment?", "MibeRex", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                bOnLoad = False
                If SaveFromFields() Then
                    bOnSave = True
                Else
                    ' A failed or refused save cancels the close, so the user can correct the
                    ' fields.
                    e.Cancel = True
                End If
            Case DialogResult.Cancel
                ' Cancel keeps the dialog open. No lets it close without saving.
                e.Cancel = True
                bOnLoad = False
        End Select
    End Sub

    Private Sub TBExit_Click(sender As Object, e As EventArgs) Handles TBExit.Click
        Close()
    End Sub
#End Region

#Region "Find next, recurrence, data entry"
    ''' <summary>
    ''' Lists the selected preparers' free slots of the next 30 days from the appointment's date
    ''' (their schedule files), and takes the one chosen.
    ''' </summary>
    Private Sub TBFindNextAppt_Click(sender As Object, e As EventArgs) Handles TBFindNextAppt.Click
        findNext.mainWindow = mainWindow
        findNext.apptWindow = Me
        ' The search uses the first selected preparer, or the logged user if none is selected.
        Dim prep As String = If(PrepsLB.SelectedItems.Count > 0, PrepsLB.SelectedItems(0).ToString, mainWindow.loggedUser)
        ' The search never starts before today.
        Dim fromDate As Date = If(ApptDateDTP.Value.Date < Date.Today, Date.Today, ApptDateDTP.Value.Date)
        ' The window runs from fromDate to 30 days later. An empty result ends here without
        ' showing the finder.
        Dim slots As List(Of PreparerTimeSlots) = findNextAppt(True, True, False, fromDate, fromDate.AddDays(30), CDate("01/01/2014 00:00:01"), CDate("01/01/2014 23:59:59"), 0, prep, Nothing)
        If slots.Count = 0 Then Exit Sub
        Dim finder As New FrmFindAvailableAppt
        ' The finder returns the ItemCount of the chosen slot. A 0 or a number with no matching
        ' slot leaves the form unchanged.
        Dim chosen As Integer = CInt(finder.ShowDialog(slots, prep, mainWindow.Handle, PrepsLB))
        Dim slot = slots.Find(Function(s) s.ItemCount = chosen)
        If chosen = 0 OrElse slot Is Nothing Then Exit Sub
        ' The preparer selection is replaced by the chosen slot's preparer alone.
        PrepsLB.ClearSelected()
        SelectPreparer(slot.Preparer)
        SetTimes(slot.StartTime, slot.Endtime)
    End Sub

    ''' <summary>Sets, changes or removes the appointment's recurrence, with a preview of its dates.</summary>
    Private Sub RecurrenceBTN_Click(sender As Object, e As EventArgs) Handles RecurrenceBTN.Click
        Dim item As CalendarItem = CType(Tag, CalendarItem)
        Dim start As Date = ApptDateDTP.Value.Date.Add(StartTimeDTP.Value.TimeOfDay)
        Dim prep As String = If(PrepsLB.SelectedItems.Count > 0, PrepsLB.SelectedItems(0).ToString, mainWindow.loggedUser)
        Using pattern As New RecurrencePattern
            ' Using disposes the pattern dialog. Any result other than OK leaves the button color
            ' unchanged.
            If pattern.ShowDialog(item, start, prep, oSaveAppointment) <> DialogResult.OK Then Exit Sub
        End Using
        ' The button turns green while the item carries a recurrence GUID and black when it has
        ' none.
        RecurrenceBTN.ForeColor = If(String.IsNullOrWhiteSpace(item.recurrenceGUID), Color.Black, Color.Green)
    End Sub

    Private Sub TBDataEntry_Click(sender As Object, e As EventArgs) Handles TBDataEntry.Click
        ' Data entry needs an ID of exactly nine characters.
        If IDTXT.TextLength = 9 Then
            ' Double quotes are stripped from the ID and login so they cannot break the quoted
            ' arguments built below.
            Dim clientId As String = IDTXT.Text.Replace("""", "")
            Dim loginUser As String = mainWindow.loggedUser.Trim.Replace("""", "")
            ' The program path is relative to the working directory and includes the tax year. Its
            ' two arguments are each quoted, the login ends with "|", and the process is kept in
            ' mainWindow.globalP.
            mainWindow.globalP = Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), """" & "DataEntry=" & clientId & """ """ & "LOGIN=" & loginUser & "|" & """")
        Else
            MsgBox("Enter a valid ID number into the ID field.", MsgBoxStyle.Exclamation, "ID Number")
        End If
    End Sub
#End Region

End Class

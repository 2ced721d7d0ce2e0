' Event handlers and helpers for the appointment detail form. CheckIfChanged decides whether the
' form differs from its starting state. For a new appointment it compares against defaults;
' otherwise it compares against the CalendarItem held in Tag and the recurrence snapshot taken by
' saveRecurFields. FormClosing uses that check through CheckIfDirty, unless a save is running. It
' then refreshes the main window and clears its iAmSaving flag. The bOnLoad flag is shared with
' ValidatePhone so that phone reformatting is suppressed while the form loads or closes, and
' keyboard shortcuts route to the same toolbar handlers the buttons use.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Calendar
Imports MibeRex.SendFileTo
Imports System.Net.Mail
Imports FileHelpers 'reads/writes files this uses open source

Partial Public Class ApptDetail
    Inherits Form

    ''' <summary>
    ''' Returns True as soon as one field differs, so later fields are not examined. An item counts
    ''' as new when Tag is Nothing, or when the tagged item has record number 0 and both names are
    ''' Nothing. New items are compared with blank text, the NewStartDate/NewEnddate times, client
    ''' status "x", appointment type "i" and the reminder/private defaults from settings. Existing
    ''' items are compared field by field with the tagged item. The tagged item is also normalised
    ''' in place along the way.
    ''' </summary>
    Private Function CheckIfChanged() As Boolean
        'We want to see if the user made ANY changes

        Dim calendarItem As CalendarItem = Nothing
        Dim IsNew As Boolean = False

        If Not IsNothing(Tag) Then
            'First get existing item info

            calendarItem = CType(Tag, CalendarItem)
            ' And, not AndAlso, so all three tests are evaluated; a record number of 0 alone is
            ' not enough to be treated as new.
            If calendarItem.recordNumber = 0 And IsNothing(calendarItem.firstName) And IsNothing(calendarItem.lastName) Then
                IsNew = True
            End If

            ' A blank status on the stored item is rewritten to "X" in place, so an untouched
            ' combo does not register as a change against it.
            If calendarItem.clientStat = " " Then
                calendarItem.clientStat = "X"
            End If

        Else
            IsNew = True
        End If


        'Code basic function to load current field
        'convert fields to CYAppointment
        Dim CurrentFields As New CYAppointment
        CurrentFields.start = StartTimeDTP.Value
        CurrentFields.end = EndTimeDTP.Value
        CurrentFields.firstName = FirstNameTXT.Text
        CurrentFields.lastName = LastNameTXT.Text
        CurrentFields.companyName = CompanyNameTXT.Text
        CurrentFields.ssn = IDTXT.Text
        ' Phone boxes hold formatted text such as "(123)456-7890", so only digits are kept
        ' ("1234567890") to match the unformatted values stored on the item.
        CurrentFields.phoneDay = Regex.Replace(PhoneDayTXT.Text, "[^0-9]", "")
        CurrentFields.extDay = ExtDayTXT.Text.Trim
        CurrentFields.phoneEve = Regex.Replace(PhoneEveTXT.Text, "[^0-9]", "")
        CurrentFields.extEve = ExtEveTXT.Text
        CurrentFields.phoneCell = Regex.Replace(PhoneCellTXT.Text, "[^0-9]", "")
        CurrentFields.comment = CommentTXT.Text
        CurrentFields.street = StreetTXT.Text
        CurrentFields.city = CityTXT.Text
        CurrentFields.st = STTXT.Text
        CurrentFields.zip = ZipTXT.Text
        CurrentFields.email = EmailTXT.Text
        CurrentFields.reminder = ReminderCHK.Checked
        CurrentFields.privateFlag = PrivateCHK.Checked
        ' The combo is read through EnumComboBox for the given enum type; the returned string code
        ' is what the default checks ("x", "i") and the stored item are compared with.
        Dim clientStatus As New EnumComboBox(cboClientType, GetType(clientStat))
        CurrentFields.clientStat = clientStatus.GetComboSelected()
        Dim apptTypeD As New EnumComboBox(cboAppointType, GetType(apptType))
        CurrentFields.apptType = apptTypeD.GetComboSelected()


        ' Any selected preparer beyond the first, a moved start or end time, or any non-blank text
        ' field makes a new appointment count as changed.
        If IsNew Then
            'If statement checks here.
            If PrepsLB.SelectedItems.Count > 1 Then Return True
            'Compare the fields on the form to the defaults.
            If CurrentFields.start <> NewStartDate Then Return True
            If CurrentFields.end <> NewEnddate Then Return True
            If CurrentFields.firstName.Trim <> "" Then Return True
            If CurrentFields.lastName.Trim <> "" Then Return True
            If CurrentFields.companyName.Trim <> "" Then Return True
            If CurrentFields.ssn.Trim <> "" Then Return True
            If CurrentFields.phoneDay.Trim <> "" Then Return True
            If CurrentFields.extDay.Trim <> "" Then Return True
            If CurrentFields.phoneEve.Trim <> "" Then Return True
            If CurrentFields.extEve.Trim <> "" Then Return True
            If CurrentFields.phoneCell.Trim <> "" Then Return True
            If CurrentFields.comment.Trim <> "" Then Return True
            If CurrentFields.street.Trim <> "" Then Return True
            If CurrentFields.city.Trim <> "" Then Return True
            If CurrentFields.st.Trim <> "" Then Return True
            If CurrentFields.zip.Trim <> "" Then Return True
            If CurrentFields.email.Trim <> "" Then Return True
            ' Case-insensitive and trimmed, so "X" and " x" both match the default status.
            If CurrentFields.clientStat.Trim.ToLower <> "x" Then Return True
            If CurrentFields.apptType.Trim.ToLower <> "i" Then Return True
            ' The reminder default follows the RemindersOnOff setting; a checkbox that differs
            ' from that default is a user change.
            If mainWindow.settings.RemindersOnOff Then
                If Not CurrentFields.reminder Then Return True
            Else
                If CurrentFields.reminder Then Return True
            End If

            ' Same rule for the private flag against the PrivateDefault setting.
            If mainWindow.settings.PrivateDefault Then
                If Not CurrentFields.privateFlag Then Return True
            Else
                If CurrentFields.privateFlag Then Return True
            End If

        Else
            'Compare these values to existing record.
            Dim preparers As New List(Of String)

            'First get preparers
            If calendarItem.groupFlag Then
                ' A group appointment is stored as several items sharing a groupGUID. The distinct
                ' preparers of those items are collected from the main window's item list.
                For Each appt In mainWindow.items.FindAll(Function(a As CalendarItem) a.groupGUID = calendarItem.groupGUID)
                    If Not preparers.Contains(appt.preparer) Then preparers.Add(appt.preparer)
                Next
                ' Only the number of preparers is compared, not their names. Swapping one preparer
                ' for another with the same count is not detected here.
                If preparers.Count <> PrepsLB.SelectedItems.Count Then Return True
            Else
                ' A non-group item has at most one preparer; an empty preparer leaves the list
                ' empty.
                If Not String.IsNullOrEmpty(calendarItem.preparer) Then preparers.Add(calendarItem.preparer)
                If PrepsLB.SelectedItems.Count > 1 Then Return True
                ' Selecting a preparer when the stored item had none, or a different one (compared
                ' trimmed and case-insensitively), counts as a change.
                If PrepsLB.SelectedItems.Count = 1 AndAlso (preparers.Count = 0 OrElse PrepsLB.SelectedItems(0).ToString.ToLower <> preparers(0).Trim.ToLower) Then Return True
            End If

            ' Nothing is turned into "" and stored values are trimmed, written back into the item,
            ' so the digit-only form values compare equal and ToUpper below cannot fail on
            ' Nothing.
            If IsNothing(calendarItem.phoneDay) Then calendarItem.phoneDay = "" Else calendarItem.phoneDay = calendarItem.phoneDay.Trim
            If IsNothing(calendarItem.phoneEve) Then calendarItem.phoneEve = "" Else calendarItem.phoneEve = calendarItem.phoneEve.Trim
            If IsNothing(calendarItem.phoneCell) Then calendarItem.phoneCell = "" Else calendarItem.phoneCell = calendarItem.phoneCell.Trim
            If IsNothing(calendarItem.st) Then calendarItem.st = ""
            If IsNothing(calendarItem.city) Then calendarItem.city = ""

            ' From here the comparison is exact, so differences of case or spacing count as
            ' changes. City and state are the exceptions, compared upper-cased, and the day
            ' extension, compared trimmed.
            If CurrentFields.start <> calendarItem.StartDate Then Return True
            If CurrentFields.end <> calendarItem.EndDate Then Return True
            If CurrentFields.firstName <> calendarItem.firstName Then Return True
            If CurrentFields.lastName <> calendarItem.lastName Then Return True
            If CurrentFields.companyName <> calendarItem.companyName Then Return True
            If CurrentFields.ssn <> calendarItem.SSN Then Return True
            If CurrentFields.phoneDay <> calendarItem.phoneDay Then Return True
            If CurrentFields.extDay.Trim <> calendarItem.EXTDay.Trim Then Return True
            If CurrentFields.phoneEve <> calendarItem.phoneEve Then Return True
            If CurrentFields.extEve <> calendarItem.EXTEve Then Return True
            If CurrentFields.phoneCell <> calendarItem.phoneCell Then Return True
            If CurrentFields.comment <> calendarItem.comment Then Return True
            If CurrentFields.street <> calendarItem.street Then Return True
            If CurrentFields.city.ToUpper <> calendarItem.city.ToUpper Then Return True
            If CurrentFields.st.ToUpper <> calendarItem.st.ToUpper Then Return True
            If CurrentFields.zip <> calendarItem.ZIP Then Return True
            If CurrentFields.email <> calendarItem.email Then Return True
            If CurrentFields.clientStat <> calendarItem.clientStat Then Return True
            If CurrentFields.apptType <> calendarItem.apptType Then Return True
            If CurrentFields.reminder <> calendarItem.reminder Then Return True
            If CurrentFields.privateFlag <> calendarItem.privateFlag Then Return True
            ' The recurrence fields on the item are compared against the snapshot saveRecurFields
            ' took. Any change made to them after that snapshot counts as a change to the
            ' appointment.
            If calendarItem.recurrenceEnd <> _priorRecurrenceEnd Then Return True
            If calendarItem.recurrenceType <> _priorRecurrenceType Then Return True
            If calendarItem.recurrenceGUID <> _priorRecurrenceGUID Then Return True
            If calendarItem.weekDays <> _priorWeekDays Then Return True
            If calendarItem.weekOfMonth <> _priorWeekOfMonth Then Return True
        End If
        ' No field differed from the defaults or the stored item.
        Return False
    End Function

    ''' <summary>
    ''' Setting bOnLoad first keeps handlers such as ValidatePhone from reacting while controls lose
    ''' focus during closing. The dirty check is skipped when the close comes from a save.
    ''' </summary>
    Private Sub ApptDetail_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        bOnLoad = True 'Stop controls from auto firing
        If bOnSave = False Then CheckIfDirty(sender, e)

        'Force a refresh
        mainWindow.PlaceItems()

        'Make this the on reason that the PlaceItems sub can restart
        mainWindow.iAmSaving = False

    End Sub

    ''' <summary>
    ''' Ctrl+F, S, Delete, L, D, O and P call the matching toolbar handlers. Escape and F1 are
    ''' checked without regard to modifier keys.
    ''' </summary>
    Private Sub ApptDetail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control = True Then
            Select Case e.KeyCode
                Case Keys.F
                    TBFindNextAppt_Click(sender, e)
                Case Keys.S
                    TBSaveAppt_Click(sender, e)
                Case Keys.Delete
                    TBDeleteAppt_Click(sender, e)
                Case Keys.L
                    TBFindClient_Click(sender, e)
                Case Keys.D
                    TBDataEntry_Click(sender, e)
                Case Keys.O
                    TBOrganizer_Click(sender, e)
                Case Keys.P
                    TBProforma_Click(sender, e)
            End Select
        End If
        If e.Alt = True Then
        End If
        Select Case e.KeyCode
            Case Keys.Escape
                TBExit_Click(sender, e)
            Case Keys.F1
                TBHelp_Click(sender, e)
        End Select

    End Sub

    ''' <summary>
    ''' Opens the client list modally for the main window. Afterwards it copies the chosen client's
    ''' ID and email, and either a split name or a company name, into the form.
    ''' </summary>
    Private Sub TBFindClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBFindClient.Click
        Dim Form As New FrmClientList(mainWindow.Handle)
        Form.ShowDialog()
        ' The ID is taken only when a client was chosen, so closing the list keeps the typed ID.

        If Not String.IsNullOrEmpty(Form.SelectedSSN) Then
            IDTXT.Text = Form.SelectedSSN
            EmailTXT.Text = Form.selectedEmail
            EmailTXT.Text = EmailTXT.Text.Trim 'remove any spaces

            ' Return types "I" and "X" are treated as a person named "Last, First". Any other
            ' return type puts the whole name into the company field.
            If Not IsNothing(Form.selectedRetType) Then
                If Form.selectedRetType.ToUpper = "I" Or Form.selectedRetType.ToUpper = "X" Then
                    If Form.SelectedName.Contains(", ") Then
                        Dim iCommaLoc As Long
                        iCommaLoc = Form.SelectedName.IndexOf(", ") 'Now we know were the comma is
                        FirstNameTXT.Text = Form.SelectedName.Substring(iCommaLoc + 2, Form.SelectedName.Length - (iCommaLoc + 2))
                        FirstNameTXT.Text = FirstNameTXT.Text.Trim
                        LastNameTXT.Text = Form.SelectedName.Substring(0, iCommaLoc)
                        LastNameTXT.Text = LastNameTXT.Text.Trim
                        If FirstNameTXT.Text.Contains("&") Then FirstNameTXT.Text = FirstNameTXT.Text.Substring(0, FirstNameTXT.Text.IndexOf("&")).Trim
                    End If
                Else
                    CompanyNameTXT.Text = Form.SelectedName
                End If
            End If

            ' The client type combo is set to index 1 whenever a client is chosen.
            cboClientType.SelectedIndex = 1
            ' The appointment type combo is refilled from the enum before the client's return type
            ' is selected in it.
            Dim appointTypeCombo As New EnumComboBox(cboAppointType, GetType(apptType))
            appointTypeCombo.setEnumValues()
            appointTypeCombo.SetComboSelected(Form.selectedRetType)

        End If

    End Sub

    ''' <summary>
    ''' Runs only when the ID box holds exactly 9 characters. Double quotes are stripped from the ID
    ''' and the login name so they cannot break the quoted arguments. It launches the program in the
    ''' relative FT folder whose file name ends with ApplicationState.TaxYearSet, keeping the
    ''' process on the main window.
    ''' </summary>
    Private Sub TBOrganizer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBOrganizer.Click
        If IDTXT.TextLength = 9 Then
            Dim CoLine As String = ""
            Dim appCount As Long
            Dim clientId As String = IDTXT.Text.Replace("""", "")
            Dim loginUser As String = mainWindow.loggedUser.Trim.Replace("""", "")
            appCount = 1
            If appCount = 1 Then        'There is only 1 appt use parameters.
                ' Produces two quoted arguments, for example "Organizer=123456789" "LOGIN=user1|",
                ' where CoLine (empty here) follows the bar.
                mainWindow.globalP = Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), """" & "Organizer=" & clientId & """ """ & "LOGIN=" & loginUser & "|" & CoLine & """")
            Else
                mainWindow.globalP = Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), """" & "Organizer=" & clientId & """")
            End If
        Else
            MsgBox("Enter a valid ID number into the ID field.", MsgBoxStyle.Exclamation, "ID Number")
        End If
    End Sub

    ''' <summary>
    ''' Same launch as the organizer button, but with the Proforma= key: an exactly 9-character ID
    ''' is required and quotes are stripped from the arguments.
    ''' </summary>
    Private Sub TBProforma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBProforma.Click
        If IDTXT.TextLength = 9 Then
            Dim CoLine As String = ""
            Dim appCount As Long
            Dim clientId As String = IDTXT.Text.Replace("""", "")
            Dim loginUser As String = mainWindow.loggedUser.Trim.Replace("""", "")
            appCount = 1
            If appCount = 1 Then        'There is only 1 appt use parameters.
                mainWindow.globalP = Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), """" & "Proforma=" & clientId & """ """ & "LOGIN=" & loginUser & "|" & CoLine & """")
            Else
                mainWindow.globalP = Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), """" & "Proforma=" & clientId & """")
            End If
        Else
            MsgBox("Enter a valid ID number into the ID field.", MsgBoxStyle.Exclamation, "ID Number")
        End If
    End Sub

    ''' <summary>
    ''' Passes a fixed help topic and this form's window handle to GetHelp; the returned value is
    ''' not used.
    ''' </summary>
    Private Sub TBHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBHelp.Click
        Dim nResult As Integer
        Dim nHwnd As UInteger
        Dim nTopic As Integer = 11419
        nHwnd = CType(Me.Handle, UInteger)
        nResult = GetHelp(nTopic, nHwnd)
    End Sub

    ''' <summary>
    ''' Fires on every keystroke but only looks up the ZIP when it is exactly 5 characters long and
    ''' automatic ZIP lookup is on. After ZIPSEARCH, the variable is read as "city|state", for
    ''' example "Springfield | IL" gives city "Springfield" and state "IL". A blank result, a
    ''' leading space or a missing bar leaves city and state unchanged.
    ''' </summary>
    Private Sub ZipTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZipTXT.TextChanged
        If ZipTXT.Text.Length = 5 And mainWindow.settings.ZipCodeAuto Then 'We do not check to see if the zip is good here since the range function will validate that.
            Dim ZipCode As String
            ZipCode = ZipTXT.Text
            ZIPSEARCH(ZipCode)
            If Not ZipCode.Trim = "" Then
                If ZipCode(0) <> " " Then
                    If InStr(ZipCode, "|") > 0 Then
                        Dim CSZ() As String = ZipCode.Split("|")
                        CityTXT.Text = CSZ(0).Trim
                        STTXT.Text = CSZ(1).Trim
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an appointment email from the form. The appointment date comes from ApptDateDTP and
    ''' the time of day from StartTimeDTP.
    ''' </summary>
    Private Sub EmailNowBTN_Click(sender As Object, e As EventArgs) Handles EmailNowBTN.Click
        'First part of the email template is the header.
        'The fields of the dialog are joined together and inserted into the email template.

        Dim dateTime As Date = ApptDateDTP.Value.Date
        dateTime = dateTime.Add(StartTimeDTP.Value.TimeOfDay)
        Dim preparer As String = ""
        Try
            'Here we need to object together the necessary fields for the template.
            If PrepsLB.SelectedItems.Count > 0 Then
                ' Only the first selected preparer goes into the letter; with none selected the
                ' field is empty.
                preparer = PrepsLB.SelectedItems(0)
            End If

            ' Twelve bar-separated fields in a fixed order: first name, last name, ID, street,
            ' city, state, zip, day phone, date-time, sender name, company, preparer.
            ' GETEMAILLETTER receives them in that order, so inserting or reordering fields shifts
            ' every later one.
            Dim TempStr As String = FirstNameTXT.Text + "|"
            TempStr = TempStr + LastNameTXT.Text + "|"
            TempStr = TempStr + IDTXT.Text + "|"
            TempStr = TempStr + StreetTXT.Text + "|"
            TempStr = TempStr + CityTXT.Text + "|"
            TempStr = TempStr + STTXT.Text + "|"
            TempStr = TempStr + ZipTXT.Text + "|"
            TempStr = TempStr + PhoneDayTXT.Text + "|"
            ' Two-digit month and day with 24-hour time, so an afternoon appointment shows as
            ' 14:05:00 rather than 2:05.
            TempStr = TempStr + dateTime.ToString("MM/dd/yyyy HH:mm:ss") + "|"
            TempStr = TempStr + ApplicationState.Form1.settings.EmailFromName + "|"
            TempStr = TempStr + CompanyNameTXT.Text + "|"
            TempStr = TempStr + preparer


            ' A return of 0 ends the handler without sending; otherwise TempStr is used afterwards
            ' as the filled letter.
            Dim ReturnStatus As Long = GETEMAILLETTER(TempStr) 'TempStr will contain the data to fill the template
            If ReturnStatus = 0 Then Exit Sub 'did not get email letter.

            ' SMTP path: EmailControl receives the address and letter, and its dialog is shown
            ' only when SendEmailShowNoScreen is False.
            If mainWindow.settings.EmailUseSMTP = True Then
                Dim EmailConf As New EmailControl(EmailTXT.Text, TempStr)
                If ApplicationState.Form1.settings.SendEmailShowNoScreen = False Then
                    EmailConf.ShowDialog()
                End If
            Else
                'Lets convert TempStr to a text file.
                Dim rtbEmail As New RichTextBox
                ' The letter is loaded as RTF into an off-screen RichTextBox and read back as
                ' plain text for the MAPI message body.
                rtbEmail.Rtf = TempStr
                TempStr = rtbEmail.Text

                Dim eMail As New SendFileTo.MAPI(Handle)
                ' A blank email box adds no recipient before the popup opens.
                If EmailTXT.Text.Trim <> "" Then eMail.AddRecipientTo(EmailTXT.Text) 'Add recipient

                Dim Subj As String = ""
                ' A missing or blank subject in settings falls back to the fixed notification
                ' subject.
                If Not mainWindow.settings.EmailSubject Is Nothing Then
                    If Not mainWindow.settings.EmailSubject.Trim = "" Then
                        Subj = mainWindow.settings.EmailSubject
                    Else
                        Subj = "Appointment notification from your preparer"
                    End If
                Else
                    Subj = "Appointment notification from your preparer"
                End If

                eMail.SendMailPopup(Subj, TempStr)
            End If

            ' Restores the process current directory to the program folder, so relative paths such
            ' as the ..\FT launch paths resolve from there.
            FileIO.FileSystem.CurrentDirectory = ApplicationState.Form1.exeDir   'reset current directory'
        Catch ex As Exception
            ' Collects whichever of message, inner message and stack trace exist into one message
            ' box instead of letting the exception escape the click handler.
            Dim Msg As String = ""
            If Not IsNothing(ex.Message) Then Msg = Msg & "Something happened - message = " & ex.Message & " - "
            If Not IsNothing(ex.InnerException) Then Msg = Msg & " inner message = " & ex.InnerException.Message
            If Not IsNothing(ex.StackTrace) Then Msg = Msg & " stack trace message = " & ex.StackTrace
            MsgBox(Msg)
        End Try
    End Sub

    ''' <summary>
    ''' Snapshots the recurrence and group fields of the item being edited, so CheckIfChanged can
    ''' tell whether they changed afterwards. Passing Nothing resets the snapshot to empty values.
    ''' </summary>
    Private Sub saveRecurFields(ByVal calendarItem As CalendarItem)
        'Need to save fields so we can compare after we have made changes..
        'If the calendarItem are nothing then we want to set priorvalues to nothing.
        If IsNothing(calendarItem) Then
            ' This is the lowest DateTime, the same as a default Date.
            _priorRecurrenceEnd = CDate("01/01/0001 00:00:00")
            _priorRecurrenceType = ""
            _priorRecurrenceGUID = ""
            _priorWeekDays = 0
            _priorWeekOfMonth = 0
            _groupFlag = False
            _groupGUID = ""
            RecurrenceBTN.ForeColor = Color.Black
        Else
            _priorRecurrenceEnd = calendarItem.recurrenceEnd
            _priorRecurrenceType = calendarItem.recurrenceType
            _priorRecurrenceGUID = calendarItem.recurrenceGUID
            _priorWeekDays = calendarItem.weekDays
            _priorWeekOfMonth = calendarItem.weekOfMonth
            _groupFlag = calendarItem.groupFlag
            _groupGUID = calendarItem.groupGUID

            'Set color of recurrence Button
            If Not _priorRecurrenceGUID Is Nothing Then
                If Not _priorRecurrenceGUID.Trim = "" Then
                    RecurrenceBTN.ForeColor = Color.Green
                Else
                    RecurrenceBTN.ForeColor = Color.Black
                End If
            Else
                RecurrenceBTN.ForeColor = Color.Black
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets through backspace (code 8) and the digits 0–9 (codes 48–57) and swallows every other
    ''' typed character. Pasted text does not raise KeyPress, so later code still strips non-digits.
    ''' </summary>
    Private Sub PhoneCellTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PhoneCellTXT.KeyPress
        If Not Asc(e.KeyChar) = 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reformats or warns when the cell phone box loses focus.
    ''' </summary>
    Private Sub PhoneCellTXT_LostFocus(sender As Object, e As EventArgs) Handles PhoneCellTXT.LostFocus
        ValidatePhone(sender)
    End Sub

    ''' <summary>
    ''' The same digit-only filter also serves the ID box.
    ''' </summary>
    Private Sub PhoneDayTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PhoneDayTXT.KeyPress, IDTXT.KeyPress
        If Not Asc(e.KeyChar) = 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reformats or warns when the day phone box loses focus.
    ''' </summary>
    Private Sub PhoneDayTXT_LostFocus(sender As Object, e As EventArgs) Handles PhoneDayTXT.LostFocus
        ValidatePhone(sender)
    End Sub

    ''' <summary>
    ''' Digit-only filter for the evening phone, same rule as the day phone.
    ''' </summary>
    Private Sub PhoneEveTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PhoneEveTXT.KeyPress
        If Not Asc(e.KeyChar) = 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reformats or warns when the evening phone box loses focus.
    ''' </summary>
    Private Sub PhoneEveTXT_LostFocus(sender As Object, e As EventArgs) Handles PhoneEveTXT.LostFocus
        ValidatePhone(sender)
    End Sub

    ''' <summary>
    ''' Does nothing while bOnLoad is set or when the box has no digits. Ten digits become
    ''' "(123)456-7890" and seven become "456-7890". Any other count shows a warning and leaves the
    ''' text as typed, so saving must check again with ValidatePhoneOnSave.
    ''' </summary>
    Private Sub ValidatePhone(sender As Object)
        If bOnLoad = True Then Exit Sub
        Dim sOut As String = Regex.Replace(CType(sender, TextBox).Text, "[^0-9]", "")
        If sOut.Length = 0 Then Exit Sub
        Dim tempPhone As String
        Dim prefix As String
        Dim suffix As String
        If sOut.Length = 10 Then
            prefix = sOut.Substring(0, 3)
            tempPhone = sOut.Substring(3, 3)
            suffix = sOut.Substring(6, 4)
            CType(sender, TextBox).Text = "(" & prefix & ")" & tempPhone & "-" & suffix
        ElseIf sOut.Length = 7 Then
            prefix = sOut.Substring(0, 3)
            suffix = sOut.Substring(3, 4)
            CType(sender, TextBox).Text = prefix & "-" & suffix
        Else
            MsgBox("Invalid Phone! Please enter 7 or 10 digits", MsgBoxStyle.Exclamation, "MibeRex")
        End If

    End Sub

    ''' <summary>
    ''' Counts digits only, so punctuation does not matter. 0 (empty phone), 7 and 10 digits are
    ''' accepted, and anything else fails.
    ''' </summary>
    Private Function ValidatePhoneOnSave(sPhoneNumber As String) As Boolean
        'Do full check on save.
        Dim bl As Boolean = False
        sPhoneNumber = Regex.Replace(sPhoneNumber, "[^0-9]", "")
        Dim sOut As String = sPhoneNumber
        Select Case sOut.Length
            Case 10
                bl = True
            Case 7
                bl = True
            Case 0
                bl = True
            Case Else
                bl = False
        End Select

        Return bl

    End Function

    ''' <summary>
    ''' Uses the same layout as ValidatePhone but expects digits only; other lengths come back
    ''' trimmed and unchanged. It has no As clause, so its return type is Object.
    ''' </summary>
    Private Function FormatPhone(sPhone As String)
        Dim strFormattedPhone As String = ""

        Dim Prefix As String
        Dim Suffix As String

        If sPhone.Length = 10 Then
            Prefix = sPhone.Substring(0, 3)
            Dim ThreeDigits As String = sPhone.Substring(3, 3)
            Dim LastFour As String = sPhone.Substring(6, 4)
            strFormattedPhone = "(" & Prefix & ")" & ThreeDigits & "-" & LastFour
        ElseIf sPhone.Length = 7 Then
            Prefix = sPhone.Substring(0, 3)
            Suffix = sPhone.Substring(3, 4)
            strFormattedPhone = Prefix & "-" & Suffix
        Else
            strFormattedPhone = sPhone.Trim
        End If
        Return strFormattedPhone
    End Function

    ''' <summary>
    ''' Removes parentheses and dashes and pads on the right to 10 characters. "456-7890" becomes
    ''' "4567890" followed by three spaces; longer input is not cut.
    ''' </summary>
    Private Function UnFormatPhone(sPhone As String)
        Dim strIn As String = ""

        sPhone = sPhone.Replace("(", "")
        sPhone = sPhone.Replace(")", "")
        sPhone = sPhone.Replace("-", "")

        strIn = sPhone.PadRight(10, " ")

        Return strIn
    End Function

    ''' <summary>
    ''' Extensions accept only digits and backspace.
    ''' </summary>
    Private Sub ExtDayTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ExtDayTXT.KeyPress
        If Not Asc(e.KeyChar) = 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same digit-only filter for the evening extension.
    ''' </summary>
    Private Sub ExtEveTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ExtEveTXT.KeyPress
        If Not Asc(e.KeyChar) = 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Indices 1 to 5 label the name field "Company"; index 0 and no selection (-1) label it
    ''' "Desc".
    ''' </summary>
    Private Sub cboAppointType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAppointType.SelectedIndexChanged
        Select Case cboAppointType.SelectedIndex
            Case 1, 2, 3, 4, 5
                CompanyNameLBL.Text = "Company"
            Case Else
                CompanyNameLBL.Text = "Desc"
        End Select
    End Sub

    ''' <summary>
    ''' When the user leaves the street for an empty city and state with automatic ZIP lookup on,
    ''' focus skips to the ZIP box so the lookup can fill them.
    ''' </summary>
    Private Sub StreetTXT_Leave(sender As Object, e As EventArgs) Handles StreetTXT.LostFocus
        If CityTXT.Focused = True And mainWindow.settings.ZipCodeAuto = True Then
            If CityTXT.Text.Trim = "" Then
                If STTXT.Text.Trim = "" Then
                    ZipTXT.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps start, end and duration consistent on validation. Changing the start moves the end so
    ''' the stored duration is kept: a 9:00 start with _duration 3600 sets the end to 10:00.
    ''' Changing the end recomputes _duration from the appointment date combined with both times.
    ''' </summary>
    Private Sub StartTimeEndTimeValidating(sender As Object, e As ComponentModel.CancelEventArgs) Handles StartTimeDTP.Validating, EndTimeDTP.Validating
        Dim dateTime As Date = ApptDateDTP.Value.Date
        dateTime = dateTime.Add(StartTimeDTP.Value.TimeOfDay)
        Dim dateTimeEnd As Date = ApptDateDTP.Value.Date
        dateTimeEnd = dateTimeEnd.Add(EndTimeDTP.Value.TimeOfDay)

        Select Case CType(sender, DateTimePicker).Name
            Case "StartTimeDTP"
                EndTimeDTP.Value = StartTimeDTP.Value.AddSeconds(_duration)
            Case "EndTimeDTP"
                setDuration(dateTime, dateTimeEnd)
        End Select
    End Sub

    ''' <summary>
    ''' Whole seconds from start to end; an end earlier than the start gives a negative duration.
    ''' </summary>
    Private Sub setDuration(DateStart As DateTime, DateEnd As DateTime)
        'I want to set the duration of the appointment.
        _duration = DateDiff(DateInterval.Second, DateStart, DateEnd)
    End Sub

    Private Sub TBSaveAppt_DisplayStyleChanged(sender As Object, e As EventArgs) Handles TBSaveAppt.DisplayStyleChanged
    End Sub

    ''' <summary>
    ''' Sets the form icon from the project resources when the form loads.
    ''' </summary>
    Private Sub ApptDetail_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = My.Resources.Scheduler_24x24

    End Sub

    ''' <summary>
    ''' Reads the colors file with FileHelpers on every call. If the combo does not hold
    ''' NumberOfColors items, the file entries are appended and the method returns without selecting
    ''' anything. Otherwise the list is rebuilt and index (default -1, meaning no selection) is
    ''' selected.
    ''' </summary>
    Private Sub FillComboBoxDefaults(Optional ByVal index As Integer = -1)
        Dim engine As New FileHelperEngine(Of SchedulerColors)
        Dim schedulerColors() As SchedulerColors
        schedulerColors = engine.ReadFile(ApplicationState.Form1.ColorsFile.FullName)

        If cboColor.Items.Count <> NumberOfColors Then
            For Each Colors As SchedulerColors In schedulerColors
                cboColor.Items.Add(New ImageComboItem( _
                    Colors.appointmentColor, Colors.imageIndex, Colors.imageRgb))
            Next
            Exit Sub
        End If

        cboColor.Items.Clear()

        For Each Colors As SchedulerColors In schedulerColors
            cboColor.Items.Add(New ImageComboItem( _
                Colors.appointmentColor, Colors.imageIndex, Colors.imageRgb))
        Next

        cboColor.SelectedIndex = index

    End Sub

    ''' <summary>
    ''' Selects the combo entry whose ARGB matches the item's color. When several match, the last
    ''' one wins. A color with ARGB 0 (for example an empty color) selects index 0 instead.
    ''' </summary>
    Private Sub GetSchColorSelection(ByVal calendarItem As CalendarItem)
        For Each appColor As ImageComboItem In cboColor.Items
            If appColor.AppointmentColor.ToArgb = calendarItem.appointmentColor.ToArgb Then
                cboColor.SelectedItem = appColor
            Else
                'See if there is a blank entry and highlight it.
                If calendarItem.appointmentColor.ToArgb = 0 Then
                    cboColor.SelectedIndex = 0
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' After the status editor closes, the color list is reloaded from the file and the previous
    ''' selection index is kept.
    ''' </summary>
    Private Sub btnEditStatus_Click(sender As Object, e As EventArgs) Handles btnEditStatus.Click
        Dim secondForm As New FrmEditStatus(Me.Handle)
        secondForm.ShowDialog()

        FillComboBoxDefaults(cboColor.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Index 0 hides the edit-status button; every other index, including -1, shows it.
    ''' </summary>
    Private Sub cboColor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboColor.SelectedIndexChanged
        Select Case cboColor.SelectedIndex
            Case 0
                btnEditStatus.Visible = False
            Case Else
                btnEditStatus.Visible = True
        End Select
    End Sub


End Class

Imports System.Windows.Forms.Calendar

''' <summary>
''' The recurrence of an appointment: every chosen weekday (D), every week (W) or every month
''' (M: the same day number, or the first to fourth or last of its weekday), until an end date.
''' OK writes the rule into the appointment's item; Preview lists the dates it gives.
''' </summary>
Public Class RecurrencePattern
    Inherits Form

    ''' <summary>
    ''' The three radio buttons share one panel, so checking one unchecks the others; Daily stays
    ''' checked unless ShowDialog finds a stored weekly or monthly rule.
    ''' </summary>
    Friend ReadOnly DailyRB As New RadioButton With {.Text = "Daily, on the chosen days", .AutoSize = True, .Checked = True}
    Friend ReadOnly WeeklyRB As New RadioButton With {.Text = "Weekly", .AutoSize = True}
    Friend ReadOnly MonthlyRB As New RadioButton With {.Text = "Monthly", .AutoSize = True}
    ''' <summary>
    ''' Index d is the DayOfWeek value, 0 for Sunday to 6 for Saturday, and also the bit number in
    ''' weekDays; each box shows the first three letters, e.g. "Sun".
    ''' </summary>
    Friend ReadOnly DayCHKs As CheckBox() = Enumerable.Range(0, 7).Select(Function(d) New CheckBox With {.Text = CType(d, DayOfWeek).ToString.Substring(0, 3), .AutoSize = True}).ToArray
    ''' <summary>
    ''' ShowDialog adds six entries: index 0 is the same day number, 1 to 4 the first to fourth
    ''' weekday, 5 the last; the index is stored as weekOfMonth.
    ''' </summary>
    Friend ReadOnly MonthlyCMB As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 240}
    Friend ReadOnly EndDTP As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 120}
    Friend WithEvents PreviewBTN As New Button With {.Text = "&Preview", .AutoSize = True}
    Friend WithEvents OKBTN As New Button With {.Text = "OK", .AutoSize = True}
    Friend WithEvents RemoveBTN As New Button With {.Text = "&Remove recurrence", .AutoSize = True}
    ''' <summary>
    ''' Needs no Click handler: its DialogResult closes the modal dialog with Cancel, and as
    ''' CancelButton it also answers Esc.
    ''' </summary>
    Friend ReadOnly CancelBTN As New Button With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Set by the ShowDialog overload below and read by every button handler, so the dialog has to
    ''' be opened through that overload.
    ''' </summary>
    Private item As CalendarItem
    Private start As Date
    Private prep As String
    Private saver As SaveAppointment

    Public Sub New()
        Text = "Recurrence"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Padding = New Padding(10)
        Dim flow As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .WrapContents = False}
        Dim days As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        days.Controls.AddRange(DayCHKs)
        Dim endRow As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        endRow.Controls.Add(New Label With {.Text = "End by", .AutoSize = True, .Anchor = AnchorStyles.Left})
        endRow.Controls.Add(EndDTP)
        Dim buttons As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        buttons.Controls.AddRange({OKBTN, PreviewBTN, RemoveBTN, CancelBTN})
        flow.Controls.AddRange({DailyRB, days, WeeklyRB, MonthlyRB, MonthlyCMB, endRow, buttons})
        Controls.Add(flow)
        AcceptButton = OKBTN
        CancelButton = CancelBTN
    End Sub

    Public Overloads Function ShowDialog(ByVal calendarItem As CalendarItem, ByVal startDate As Date, ByVal preparer As String, ByVal saveAppointment As SaveAppointment) As DialogResult
        item = calendarItem
        start = startDate
        prep = preparer
        saver = saveAppointment
        Dim nth = {"First", "Second", "Third", "Fourth", "Last"}
        ' For a start on Tuesday the 14th the entries read "Day 14 of every month", then "First
        ' Tuesday of every month" through "Last Tuesday of every month".
        MonthlyCMB.Items.Add("Day " & start.Day & " of every month")
        For i As Integer = 0 To 4
            MonthlyCMB.Items.Add(nth(i) & " " & start.DayOfWeek.ToString & " of every month")
        Next
        MonthlyCMB.SelectedIndex = 0
        ' A new rule ends three months after the start date, e.g. 15 January gives 15 April.
        EndDTP.Value = start.Date.AddMonths(3)
        ' A non-blank GUID marks an existing rule; type "D" keeps the Daily default.
        If Not String.IsNullOrWhiteSpace(item.recurrenceGUID) Then
            Select Case item.recurrenceType
                Case "W"
                    WeeklyRB.Checked = True
                Case "M"
                    MonthlyRB.Checked = True
                    ' Clamped to 0..5 so any stored value selects an existing entry, e.g. 7
                    ' selects 5, Last.
                    MonthlyCMB.SelectedIndex = Math.Max(0, Math.Min(5, item.weekOfMonth))
            End Select
            ' A stored end at or before the start is ignored and the three-month default stays.
            If item.recurrenceEnd > start Then EndDTP.Value = item.recurrenceEnd.Date
        End If
        For d As Integer = 0 To 6
            ' A new or non-daily rule ticks only the start's weekday; a daily rule ticks day d
            ' when bit 2^d of weekDays is set, e.g. 42 = 2+8+32 ticks Mon, Wed and Fri.
            DayCHKs(d).Checked = If(String.IsNullOrWhiteSpace(item.recurrenceGUID) OrElse item.recurrenceType <> "D", d = start.DayOfWeek, (item.weekDays And CInt(2 ^ d)) <> 0)
        Next
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>Writes the chosen rule into target (type, weekday bits 2^DayOfWeek, week of month, end).</summary>
    Private Sub ApplyRule(ByVal target As CalendarItem)
        target.recurrenceType = If(DailyRB.Checked, "D", If(WeeklyRB.Checked, "W", "M"))
        Dim bits As Integer = 0
        For d As Integer = 0 To 6
            If DayCHKs(d).Checked Then bits += CInt(2 ^ d)
        Next
        ' Only a daily rule keeps the weekday bits, e.g. Mon and Thu give 2+16 = 18; weekly and
        ' monthly store 0.
        target.weekDays = If(DailyRB.Checked, bits, 0)
        target.weekOfMonth = If(MonthlyRB.Checked, MonthlyCMB.SelectedIndex, 0)
        ' The end date takes the appointment's time of day, e.g. end 30 June with a 09:30 start
        ' gives 30 June 09:30.
        target.recurrenceEnd = EndDTP.Value.Date.Add(start.TimeOfDay)
    End Sub

    Private Function RuleIsValid() As Boolean
        If DailyRB.Checked AndAlso Not DayCHKs.Any(Function(c) c.Checked) Then
            MsgBox("Please choose the days of the week.", MsgBoxStyle.Exclamation, "MibeRex")
            Return False
        End If
        If EndDTP.Value.Date < start.Date Then
            MsgBox("The end date must not be before the appointment.", MsgBoxStyle.Exclamation, "MibeRex")
            Return False
        End If
        Return True
    End Function

    Private Sub PreviewBTN_Click(sender As Object, e As EventArgs) Handles PreviewBTN.Click
        If Not RuleIsValid() Then Exit Sub
        ' A throwaway item on the same calendar takes the rule, so previewing never changes the
        ' real appointment.
        Dim preview As New CalendarItem(item.Calendar) With {.StartDate = start, .EndDate = start, .preparer = prep}
        ApplyRule(preview)
        Dim seed As Date = start
        Dim dates As List(Of Date) = saver.CreateRecurList(preview, seed)
        Using verify As New RecurrenceScreenVerify
            verify.ShowDialog(preview, prep, seed, True, dates)
        End Using
    End Sub

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        If Not RuleIsValid() Then Exit Sub
        ApplyRule(item)
        ' A GUID is made only when none exists, so editing a rule keeps the GUID that PushRecur
        ' selects its occurrences by.
        If String.IsNullOrWhiteSpace(item.recurrenceGUID) Then item.recurrenceGUID = Guid.NewGuid.ToString
        DialogResult = DialogResult.OK
    End Sub

    Private Sub RemoveBTN_Click(sender As Object, e As EventArgs) Handles RemoveBTN.Click
        ' A blank GUID and zeroed fields are what ShowDialog reads as no recurrence; the dialog
        ' still closes with OK, unlike Cancel.
        item.recurrenceGUID = ""
        item.recurrenceType = ""
        item.weekDays = 0
        item.weekOfMonth = 0
        item.recurrenceEnd = Nothing
        DialogResult = DialogResult.OK
    End Sub
End Class

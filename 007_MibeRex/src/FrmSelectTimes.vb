''' <summary>
''' Modal dialog that lets the user pick a start and an end time of day from two drop-downs and
''' returns them through ByRef arguments. ShowDialog resolves the owner form from a window handle
''' before showing itself, because the Load handler reads that form's settings to choose the slot
''' spacing and the default start entry. The OK handler puts each choice on one fixed day, so only
''' the times are compared. It closes with OK only when start is earlier than end, and StartTime and
''' EndTime carry the result back to ShowDialog.
''' </summary>
Public Class FrmSelectTimes
    Dim mainWindow As Form1

    ''' <summary>
    ''' Any base result other than OK, such as closing the window, is returned as Cancel and leaves
    ''' both ByRef arguments unchanged.
    ''' </summary>
    Public Shadows Function ShowDialog(ByRef StartTimeOut As Date, ByRef EndTimeOut As Date, pHnd As IntPtr) As Windows.Forms.DialogResult
        ' This must run before MyBase.ShowDialog, because the Load handler raised by it
        ' dereferences mainWindow.settings.
        mainWindow = CType(Control.FromHandle(pHnd), Form1)

        If MyBase.ShowDialog() = Windows.Forms.DialogResult.OK Then
            StartTimeOut = StartTime
            EndTimeOut = EndTime
            Return Windows.Forms.DialogResult.OK
        Else
            Return Windows.Forms.DialogResult.Cancel
        End If
    End Function

    Private Sub CancelBTN_Click(sender As System.Object, e As System.EventArgs) Handles CancelBTN.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OkBTN_Click(sender As System.Object, e As System.EventArgs) Handles OkBTN.Click
        If cbStartTime.SelectedItem IsNot Nothing Then
            ' "Current Time" is matched case-insensitively and replaced by the present time in
            ' short format, so seconds are dropped.
            If cbStartTime.SelectedItem.ToString.ToLower = "current time" Then
                StartTime = CDate("01/01/2014 " & Now.ToShortTimeString)
            Else
                ' The entry's text is appended to a fixed date, e.g. "9:30 AM" becomes 01/01/2014
                ' 9:30 AM.
                StartTime = CDate("01/01/2014 " + cbStartTime.SelectedItem)
            End If
        Else
            MsgBox("Please select a 'Starting Time'.", MsgBoxStyle.Information, "Office Scheduler")
            Return
        End If

        If cbEndTime.SelectedItem IsNot Nothing Then
            If cbEndTime.SelectedItem.ToString.ToLower = "current time" Then
                EndTime = CDate("01/01/2014 " & Now.ToShortTimeString)
            Else
                EndTime = CDate("01/01/2014 " + cbEndTime.SelectedItem)
            End If
        Else
            MsgBox("Please select a 'Ending Time'.", MsgBoxStyle.Information, "Office Scheduler")
            Return
        End If

        ' Equal times are rejected too, and each early Return leaves DialogResult unset, so the
        ' dialog stays open.
        If StartTime >= EndTime Then
            MsgBox("Please select a 'Ending Time' that is greater than the 'Starting Time'.", MsgBoxStyle.Information, "Office Scheduler")
            Return
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only the display list is loaded into the combo boxes.
    ''' </summary>
    Private mTimeIntervals As New List(Of String)
    Private mTimeIntervalsDisplay As New List(Of String)
    Public StartTime As Date
    Public EndTime As Date

    Private Sub FrmSelectTimes_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' 3/11/2015 - added to load all times from the start of the day to the end of the day limited by time increments.
        Dim mEarlyDate As Date = New DateTime(1900, 1, 1, 0, 0, 0)
        Dim mLateDate As Date = New DateTime(1900, 1, 1, 23, 45, 0)
        Dim mIntervalDate As Date = mEarlyDate

        ' Index 0 is "Current Time", and index n from 1 up is hour n-1; CalendarScroll indexes
        ' this array.
        Dim mTimeScrolling As String() = New String() {"Current Time", "12:00 AM", "1:00 AM", "2:00 AM", "3:00 AM", "4:00 AM", "5:00 AM", "6:00 AM", "7:00 AM", "8:00 AM", "9:00 AM", "10:00 AM", "11:00 AM", "12:00 PM", "1:00 PM", "2:00 PM", "3:00 PM", "4:00 PM", "5:00 PM", "6:00 PM", "7:00 PM", "8:00 PM", "9:00 PM", "10:00 PM", "11:00 PM"}
        Dim mIncrements As Integer() = New Integer() {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}                 ' selectable time increments
        Dim mScheduleIncrements As Integer() = New Integer() {15, 30, 60}                                                    ' available time intervals

        mTimeIntervals.Add("Current Time")
        mTimeIntervalsDisplay.Add("Current Time")

        While mIntervalDate <= mLateDate
            mTimeIntervals.Add(mIntervalDate.ToString("HH:mm"))
            mTimeIntervalsDisplay.Add(mIntervalDate.ToString("t"))
            ' SchedulerIncrements picks the step from {15, 30, 60}, e.g. index 1 gives 30 minutes
            ' and 48 slots from 12:00 AM to 11:30 PM after "Current Time".
            mIntervalDate = mIntervalDate.AddMinutes(mScheduleIncrements.ElementAt(mainWindow.settings.SchedulerIncrements))
        End While

        cbStartTime.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbEndTime.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        ' CalendarScroll 0 selects "Current Time"; otherwise, e.g. 9 gives "8:00 AM", parsed
        ' invariantly and reformatted with "t" so it matches the combo text.
        Dim mDefaultScrollTimeString As String = If(mainWindow.settings.CalendarScroll = 0, mTimeScrolling(0), Date.Parse(mTimeScrolling(mainWindow.settings.CalendarScroll), Globalization.CultureInfo.InvariantCulture).ToString("t"))

        Dim mDefaultScrollTimeIndex As Integer = 0
        ' Counts items up to the first one whose text equals the default string.
        For Each item As Object In cbStartTime.Items
            If mDefaultScrollTimeString = item.ToString Then
                Exit For
            End If
            mDefaultScrollTimeIndex += 1
        Next

        cbStartTime.SelectedIndex = mDefaultScrollTimeIndex
        ' The end time defaults to the last, latest slot of the day.
        cbEndTime.SelectedIndex = cbEndTime.Items.Count - 1

        Me.CenterToScreen()
    End Sub
End Class

Imports System.Windows.Forms.Calendar

''' <summary>
''' Pull: takes the events of the external calendar chosen in Setup from a date on into the
''' logged-in preparer's schedule. An event not linked to an appointment becomes a new, imported
''' one (its subject as the description); a linked appointment takes the event's times.
''' </summary>
Public Class PullAppts
    ''' <summary>
    ''' The main window whose items, settings and logged-in user Pull reads and changes.
    ''' </summary>
    Private mainWindow As Form1

    Public Sub New(ByVal pHnd As IntPtr)
        InitializeComponent()
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        FromDTP.Value = Date.Today
    End Sub

    ''' <summary>Pulls the events from fromDate on; returns how many appointments were added or changed.</summary>
    Public Function Pull(ByVal fromDate As Date) As Integer
        ' The ExportCal setting as text: PullAppts is asked for events with it, and each new
        ' appointment stores it as eventApp.
        Dim app As String = mainWindow.settings.ExportCal.ToString
        Dim pp As New PushPull(mainWindow.PushPullArguments(), Nothing)
        Dim count As Integer = 0
        ' Held True for the whole loop and reset in Finally, so an exception from PullAppts or
        ' SaveRecord cannot leave it set.
        mainWindow.iAmSaving = True
        Try
            ' Only the date parts are compared, so an event at 08:00 on fromDate is taken, while
            ' one at 23:00 the day before is not.
            For Each ev In pp.PullAppts(app).Where(Function(x) x.StartDate.Date >= fromDate.Date)
                ' The link is the first non-deleted item whose trimmed EventId equals the event's
                ' id exactly; a Nothing EventId counts as empty.
                Dim linked As CalendarItem = mainWindow.items.FirstOrDefault(Function(ci) Not ci.deleted AndAlso If(ci.EventId, "").Trim = ev.eventId)
                If linked Is Nothing Then
                    Dim appt As New CYAppointment
                    ' Each public String field starts as an empty string, so the fields not set
                    ' below hold "" rather than Nothing.
                    For Each f In GetType(CYAppointment).GetFields()
                        If f.FieldType Is GetType(String) Then f.SetValue(appt, "")
                    Next
                    appt.preparer = mainWindow.loggedUser
                    appt.apptType = apptType.O.ToString
                    appt.clientStat = clientStat.X.ToString
                    appt.companyName = ev.companyName
                    appt.start = ev.StartDate
                    appt.end = ev.EndDate
                    appt.imported = True
                    appt.exported = True
                    appt.eventId = ev.eventId
                    appt.eventApp = app
                    ' The item count before Add, so with 12 items the new appointment gets record
                    ' number 12.
                    appt.recordNumber = mainWindow.items.Count
                    appt.crtByName = mainWindow.loggedUser
                    mainWindow.items.Add(New CalendarItem(mainWindow.Calendar1, appt))
                    mainWindow.SaveRecord(appt.recordNumber)
                    count += 1
                ElseIf linked.StartDate <> ev.StartDate OrElse linked.EndDate <> ev.EndDate Then
                    linked.StartDate = ev.StartDate
                    linked.EndDate = ev.EndDate
                    mainWindow.SaveRecord(linked.recordNumber)
                    count += 1
                End If
            Next
        Finally
            mainWindow.iAmSaving = False
        End Try
        Return count
    End Function

    Private Sub PullBTN_Click(sender As Object, e As EventArgs) Handles PullBTN.Click
        ' With no external calendar chosen (ExportCal 0), Pull is not run and the dialog stays
        ' open.
        If mainWindow.settings.ExportCal = 0 Then
            MsgBox("Choose Outlook or Google as the external calendar in Setup first.", MsgBoxStyle.Exclamation, "MibeRex")
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Dim n As Integer = Pull(FromDTP.Value)
        Cursor = Cursors.Default
        MsgBox(n & " appointment(s) were added or updated from the external calendar.", MsgBoxStyle.Information, "MibeRex")
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class

Imports System.Windows.Forms.Calendar

''' <summary>
''' Finds appointments by client (part of a name, company or client ID) and by date range, lists
''' them by start date, and opens the chosen one in the appointment dialog.
''' </summary>
Public Class AppointmentSearch
    Private mainWindow As Form1
    Private found As New List(Of CalendarItem)

    Public Sub New(ByVal pHnd As IntPtr)
        InitializeComponent()
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        FromDTP.Value = Date.Today
        ToDTP.Value = Date.Today.AddMonths(1)
    End Sub

    ''' <summary>
    ''' The appointments (not deleted) whose client text holds clientText and whose start lies in
    ''' the checked date bounds, ordered by start.
    ''' </summary>
    Public Function FindAppointments(ByVal clientText As String, ByVal fromDate As Date?, ByVal toDate As Date?) As List(Of CalendarItem)
        Dim t As String = clientText.Trim.ToLower
        Return mainWindow.items.Where(Function(ci) Not ci.deleted AndAlso
                (t = "" OrElse (If(ci.AllNames, "") & " " & If(ci.SSN, "")).ToLower.Contains(t)) AndAlso
                (Not fromDate.HasValue OrElse ci.StartDate.Date >= fromDate.Value.Date) AndAlso
                (Not toDate.HasValue OrElse ci.StartDate.Date <= toDate.Value.Date)).OrderBy(Function(ci) ci.StartDate).ToList
    End Function

    Private Sub SearchBTN_Click(sender As Object, e As EventArgs) Handles SearchBTN.Click
        found = FindAppointments(ClientTXT.Text,
                                 If(FromDTP.Checked, FromDTP.Value, CType(Nothing, Date?)),
                                 If(ToDTP.Checked, ToDTP.Value, CType(Nothing, Date?)))
        ResultsLV.Items.Clear()
        For Each ci In found
            ' Another preparer's private appointment shows no client.
            Dim hidden As Boolean = ci.privateFlag AndAlso ci.preparer.ToLower <> mainWindow.loggedUser.ToLower
            ResultsLV.Items.Add(New ListViewItem({ci.StartDate.ToString("g"), ci.EndDate.ToShortTimeString,
                                                  If(hidden, "Private Appointment", ci.AllNames), ci.preparer, If(hidden, "", ci.phoneDay)}))
        Next
        StatusLBL.Text = found.Count & " appointment(s) found."
    End Sub

    Private Sub OpenBTN_Click(sender As Object, e As EventArgs) Handles OpenBTN.Click, ResultsLV.DoubleClick
        If ResultsLV.SelectedIndices.Count = 0 Then Exit Sub
        Dim ci As CalendarItem = found(ResultsLV.SelectedIndices(0))
        If ci.privateFlag AndAlso mainWindow.loggedUser.ToLower <> ci.preparer.ToLower Then
            MsgBox("Only the preparers assigned to a Private appointment can view or modify the details.", MsgBoxStyle.OkOnly, "MibeRex")
            Exit Sub
        End If
        mainWindow.ActivateTimerUpdates(False)
        Dim detail As New ApptDetail(ci, mainWindow.Handle)
        detail.ShowDialog()
        detail.Dispose()
        mainWindow.ActivateTimerUpdates(True)
        mainWindow.PlaceItems()
        SearchBTN_Click(sender, e)
    End Sub

    Private Sub CloseBTN_Click(sender As Object, e As EventArgs) Handles CloseBTN.Click
        Close()
    End Sub
End Class

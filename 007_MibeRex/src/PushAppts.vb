Imports System.Windows.Forms.Calendar

''' <summary>
''' Push: sends the logged-in preparer's appointments from a date on (not deleted, not imported)
''' to the external calendar chosen in Setup (Outlook or Google), linking each to its event.
''' PushRecur sends the occurrences of one recurring appointment the same way.
''' </summary>
Public Class PushAppts
    Private mainWindow As Form1

    Public Sub New(ByVal pHnd As IntPtr)
        InitializeComponent()
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        FromDTP.Value = Date.Today
    End Sub

    Private Sub PushAppts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InfoLBL.Text = "Send your appointments to " & CalendarName(mainWindow.settings.ExportCal) & "."
    End Sub

    Private Shared Function CalendarName(ByVal app As Integer) As String
        Select Case app
            Case CYApp.OutlookApp
                Return "Outlook"
            Case CYApp.GoogleApp
                Return "Google"
            Case Else
                Return "(no external calendar chosen in Setup)"
        End Select
    End Function

    ''' <summary>The appointments Push sends: the logged-in preparer's own, from fromDate on.</summary>
    Public Function ApptsToPush(ByVal fromDate As Date) As List(Of CalendarItem)
        Return mainWindow.items.Where(Function(ci) Not ci.deleted AndAlso Not ci.imported AndAlso ci.StartDate.Date >= fromDate.Date AndAlso
                                          If(ci.preparer, "").Trim.ToLower = mainWindow.loggedUser.ToLower).ToList
    End Function

    ''' <summary>Sends each item to the chosen calendar and saves it; returns how many went.</summary>
    Public Function Push(ByVal list As List(Of CalendarItem)) As Integer
        Dim count As Integer = 0
        mainWindow.iAmSaving = True
        Try
            For Each ci In list
                If mainWindow.PushToExternal(ci) Then count += 1
            Next
        Finally
            mainWindow.iAmSaving = False
        End Try
        Return count
    End Function

    Public Sub PushRecur(ByVal recurrenceGUID As String)
        If String.IsNullOrWhiteSpace(recurrenceGUID) OrElse mainWindow.settings.ExportCal = 0 Then Exit Sub
        Push(ApptsToPush(Date.MinValue).Where(Function(ci) ci.recurrenceGUID = recurrenceGUID).ToList)
    End Sub

    Private Sub PushBTN_Click(sender As Object, e As EventArgs) Handles PushBTN.Click
        If mainWindow.settings.ExportCal = 0 Then
            MsgBox("Choose Outlook or Google as the external calendar in Setup first.", MsgBoxStyle.Exclamation, "MibeRex")
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Dim list = ApptsToPush(FromDTP.Value)
        Dim sent As Integer = Push(list)
        Cursor = Cursors.Default
        MsgBox(sent & " of " & list.Count & " appointment(s) were sent to " & CalendarName(mainWindow.settings.ExportCal) & ".", MsgBoxStyle.Information, "MibeRex")
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class

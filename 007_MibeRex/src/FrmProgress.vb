' Shows a progress form while a batch rescheduling of appointments runs on a background worker,
' then closes it and reports the outcome. The ShowDialog overload stores the caller's window and
' path before showing the form, and the Shown event then starts the worker. DoWork fills a
' ScheduleBatchAppointments object from the batch schedule form and the main window, then runs it.
' On success it opens the HTML report and reloads the main window's schedule. The result goes into
' iReturn, which the overload returns once RunWorkerCompleted closes the form.
Imports FileHelpers
Imports System.ComponentModel
Imports System.IO

Public Class FrmProgress

#Region "variables"
    Dim startTime As DateTime = DateTime.Now    'start time of application
    Public mainWindow As Form1

    Private bBatchHasRun As Boolean
    Dim sDirectoryName As String

    'DLL work
    Dim sPassStringToDLL As String ' string to pass to the dll
    Dim sPathSend As String
    ''' <summary>
    ''' Starts at 0 and becomes 1 only when the batch runs and finds appointments.
    ''' </summary>
    Dim iReturn As Integer = 0

#End Region

#Region "Declare DLL "

    ''' <summary>
    ''' Strings are marshaled as ANSI and passed by reference, and the library is located by a
    ''' relative path.
    ''' </summary>
    Private Declare Ansi Function RunBatch14 Lib "..\ft\schbatch.dll" Alias "RunBatch" (ByRef passedString As String, ByRef RunPath As String, ByVal lBatchUndo As Integer) As Integer

#End Region

#Region "Custom Call"

   

#Region "Legal"

#Region "Show Dialog"

''' <summary>
''' The fields must be set before the base ShowDialog, because Shown starts the worker at once and
''' DoWork reads mainWindow and sPathSend. Both branches return iReturn, so 1 comes back as
''' DialogResult.OK and 0 as DialogResult.None.
''' </summary>
Public Overloads Function ShowDialog(ByVal pHnd As IntPtr, ByVal sPassStringToDLLIn As String, ByVal sPathSendIn As String) As DialogResult

        mainWindow = FromHandle(pHnd)
        sPassStringToDLL = sPassStringToDLLIn
        sPathSend = sPathSendIn

        If MyBase.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return CType(iReturn, DialogResult)
        Else
            Return CType(iReturn, DialogResult)
        End If
    End Function
#End Region

#End Region

#End Region

#Region "New Form"

 
#End Region

    Private Sub lblClose_LinkClicked(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Hiding the form does not stop the background worker.
        Me.Tag = "Cancelled"
        Me.Hide()
    End Sub

#Region "Background Worker"

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim b As Boolean = False
        Dim s As String
        Try
            ' The main window's iAmSaving flag stays raised for the whole batch run.
            mainWindow.iAmSaving = True

            ' load the parameter object
            Dim RunTheBatch As New SchedulerBatchUpdate.ScheduleBatchAppointments

            RunTheBatch.mainWindow = mainWindow
            RunTheBatch.FrmBatchSchedule = ApplicationState.FrmBatchSchedule

            getControlSettings(RunTheBatch)

            ' RunBatch returning False leads to the date-range message rather than an exception.
            b = RunTheBatch.RunBatch

            If b Then

                ' The file name is appended with no separator, so sPathSend must end in one. For
                ' example, "C:\Sched\ " trims to "C:\Sched\" and gives "C:\Sched\SchBatch.html".
                s = sPathSend.Trim + "SchBatch.html"

                ObroLin.Desktop.OpenDocument(s)

                ' The flag is held true while the items file refreshes and is cleared before
                ' LoadSCH reloads the schedule.
                mainWindow.iAmSaving = True

                mainWindow.ItemsFile.Refresh()
                mainWindow.iAmSaving = False

                mainWindow.LoadSCH()

                iReturn = 1


            Else

                Dim sMsg As String = ""

                ' The dates are formatted with the current culture's short date pattern.
                Dim sBegin As String = RunTheBatch.BeginDate.ToShortDateString
                Dim sEnd As String = RunTheBatch.EndDate.ToShortDateString

                sMsg = "No appointments were found within " + sBegin + " and " + sEnd + " " & vbCrLf
                sMsg += "date range. Review the dates selected and try again."

                MsgBox(sMsg, MsgBoxStyle.Exclamation, "MibeRex")
                iReturn = 0

            End If


        Catch ex As Exception
            ' A failure is reported here and the worker still ends normally, so RunWorkerCompleted
            ' still closes the form.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MibeRex")
            iReturn = 0

        Finally
            ' Runs on every exit, including a caught exception, so the main window's iAmSaving
            ' flag is always cleared when the worker ends.
            BackgroundWorker1.CancelAsync()
            mainWindow.iAmSaving = False

        End Try


    End Sub

    ''' <summary>
    ''' This event is called when the BackgroundWorker is completing.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

            Dim result As FrmProgress = TryCast(e.Result, FrmProgress)

            ' The form closes whatever the outcome. OK ends the modal loop, but the caller's value
            ' comes from iReturn.
            If Not IsNothing(Me) AndAlso Not Me.IsDisposed Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If

    End Sub

#End Region

#Region "Shown"

    Private Sub FrmProgress_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Starting the worker from Shown ensures the form is visible before the work begins.
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub

#End Region

  ''' <summary>
  ''' Copies each setting from the batch schedule form into the batch object before it runs.
  ''' </summary>
  Private Sub getControlSettings(ByRef RunTheBatch As SchedulerBatchUpdate.ScheduleBatchAppointments)

        RunTheBatch.Monday = ApplicationState.FrmBatchSchedule.chkMonday.Checked
        RunTheBatch.Tuesday = ApplicationState.FrmBatchSchedule.chkTuesday.Checked
        RunTheBatch.Wednesday = ApplicationState.FrmBatchSchedule.chkWednesday.Checked
        RunTheBatch.Thursday = ApplicationState.FrmBatchSchedule.chkThursday.Checked
        RunTheBatch.Friday = ApplicationState.FrmBatchSchedule.chkfriday.Checked
        RunTheBatch.Saturday = ApplicationState.FrmBatchSchedule.chkSaturday.Checked
        RunTheBatch.Sunday = ApplicationState.FrmBatchSchedule.chkSunday.Checked

        ' Each radio button's state is passed as its own flag.
        RunTheBatch.RollBack = ApplicationState.FrmBatchSchedule.rbtnRollPrev.Checked
        RunTheBatch.RollForward = ApplicationState.FrmBatchSchedule.rbtnRollForward.Checked

        RunTheBatch.KeepDates = ApplicationState.FrmBatchSchedule.rbtnKeepDates.Checked
        RunTheBatch.KeepDayOfWeek = ApplicationState.FrmBatchSchedule.rbtnKeepDays.Checked

        RunTheBatch.BeginDate = ApplicationState.FrmBatchSchedule.BeginDateDTP.Value
        RunTheBatch.EndDate = ApplicationState.FrmBatchSchedule.EndDateDTP.Value

        ' get the blocked out dates
        RunTheBatch.NotAvailableDates = New List(Of Date)
        Dim rowIndex As Integer
        Dim d As Date
        ' Each row's first cell goes through CDate, and a value that cannot convert throws, which
        ' DoWork's Catch reports.
        For rowIndex = 0 To ApplicationState.FrmBatchSchedule.dgNotAvailableDates.Rows.Count - 1
            d = CDate(ApplicationState.FrmBatchSchedule.dgNotAvailableDates.Rows(rowIndex).Cells(0).Value)
            RunTheBatch.NotAvailableDates.Add(d)
        Next


        RunTheBatch.FilePath = ApplicationState.FrmBatchSchedule.SelectedPath
        Dim i As Integer = mainWindow.items.Count

        ' The batch receives the main window's item list, items file and calendar, so it works
        ' against them directly.
        RunTheBatch.MainCalItems = mainWindow.items
        RunTheBatch.ItemsFile = mainWindow.ItemsFile
        ' SelectedPath is joined to "Appts.sch" without a separator, so it must end in one.
        RunTheBatch.PYItemsFile = New FileInfo(ApplicationState.FrmBatchSchedule.SelectedPath + "Appts.sch")
        RunTheBatch.Calendar1 = mainWindow.Calendar1

        ' set to the default here since we don't have a UI to change it
        ' if we do get a ui the load from control here.
        RunTheBatch.ScheduleFileName = "Appts.sch"

    End Sub
End Class

' Drives two jobs from a Windows form: a batch rescheduling of appointments and a settings update,
' both run through SchedulerBatchUpdate.ScheduleBatchAppointments. For a batch run,
' getControlSettings copies the weekday boxes, roll options and date range onto a fresh instance.
' It points that instance at the current and previous year schedule files and calls
' LoadAllAppointments to fill MainCalItems, all before RunBatch is called. The settings update
' instead takes its paths and prior tax year from command-line arguments read in the Load handler.
' When the first argument is UPDATESETTINGS, it runs without prompts, closes the form and reports
' through the process exit code.
Imports System.Environment
Imports System.IO
Imports System.Windows.Forms.Calendar
Imports SchedulerBatchUpdate

Public Class FrmUpdateSettings
    ''' <summary>
    ''' These three fields are filled only from command-line arguments in the Load handler and are
    ''' used by UpdateSettings; each stays empty when no arguments are given.
    ''' </summary>
    Dim sPYPath As String = ""
    Dim sCYPath As String = ""
    Dim TaxYearPY As String = ""
    ''' <summary>
    ''' Two-digit year suffixes: prefixed with 20 they give the default date range, and appended to
    ''' TaxAppFolder they name the yearly schedule folders.
    ''' </summary>
    Dim CurrentTaxYear As String = "19"
    Dim PrevTaxYear As String = "18"

    Private Sub ButtonRunBatch_Click(sender As Object, e As EventArgs) Handles ButtonRunBatch.Click
        If vbYes = MsgBox("Run Batch now?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Update Settings") Then
            Try

                Dim bSuccess As Boolean = False
                Dim StartPath As String = System.Windows.Forms.Application.StartupPath
                Dim RunBatch As New SchedulerBatchUpdate.ScheduleBatchAppointments
                RunBatch.mainWindow = Nothing

                RunBatch.FrmBatchSchedule = Nothing
                getControlSettings(RunBatch)
                bSuccess = RunBatch.RunBatch()
                If bSuccess Then 'done
                    ' The report is looked for beside the current-year schedule file set in
                    ' getControlSettings, e.g. <TaxAppFolder>19\schedule\SchBatch.html.
                    Dim sHtmlPath As String = RunBatch.ItemsFile.DirectoryName + "\SchBatch.html"

                    ObroLin.Desktop.OpenDocument(sHtmlPath)
                Else
                    MsgBox("There were no records to batch, based on your search criteria.", MsgBoxStyle.Exclamation)
                End If
            Catch ex As Exception
                MsgBox("Error = " & ex.Message)
            Finally

            End Try
        End If
    End Sub

    Public Sub LoadAllAppointments(ByRef RunTheBatch As SchedulerBatchUpdate.ScheduleBatchAppointments)


        Dim fileEngine As New FileHelpers.FileHelperEngine(Of CYAppointment)()
        ' SaveAndContinue keeps reading past records that fail to parse and collects them in
        ' ErrorManager, so good records still load and each bad one is reported below.
        fileEngine.ErrorManager.ErrorMode = FileHelpers.ErrorMode.SaveAndContinue

        Dim oAppointments As New List(Of CYAppointment)()
        Dim sCurrentTaxYearAppts As String = RunTheBatch.ItemsFile.FullName

        Dim res As CYAppointment() = fileEngine.ReadFile(sCurrentTaxYearAppts)

        If fileEngine.ErrorManager.HasErrors Then


            Dim errors As FileHelpers.ErrorInfo() = fileEngine.ErrorManager.Errors
            For Each er As FileHelpers.ErrorInfo In errors

                Dim errLine = New System.Text.StringBuilder()

                errLine.Append("There was an error reading record number ")
                errLine.Append(er.LineNumber.ToString() + " This appointment will need to be re-entered.  ")
                errLine.Append(" record contents: ")
                errLine.Append(vbNewLine)
                ' Null characters in the raw record are turned into spaces and trimmed off the
                ' ends for display.
                errLine.Append(er.RecordString.Replace(vbNullChar, " ").Trim())
                MsgBox(errLine.ToString())

            Next
        End If

        For Each cyappt As CYAppointment In res
            Dim calCYAppt As CalendarItem = New CalendarItem(RunTheBatch.Calendar1, cyappt)
            ' A GUID that starts with a null character is treated as unset and cleared; Nothing
            ' and empty values are left alone.
            If Not IsNothing(calCYAppt.recurrenceGUID) Then
                If calCYAppt.recurrenceGUID.Length > 0 Then
                    If calCYAppt.recurrenceGUID(0) = ControlChars.NullChar Then
                        calCYAppt.recurrenceGUID = ""
                    End If
                End If
            End If
            If Not IsNothing(calCYAppt.groupGUID) Then
                If calCYAppt.groupGUID.Length > 0 Then
                    If calCYAppt.groupGUID(0) = ControlChars.NullChar Then
                        calCYAppt.groupGUID = ""
                    End If
                End If
            End If
            ' For batch records with a non-blank group GUID, groupFlag is set on the source record
            ' after the CalendarItem has already been built from it.
            If cyappt.batch Then
                If Not cyappt.groupGUID.Trim = "" Then
                    cyappt.groupFlag = True
                End If
            End If

            RunTheBatch.MainCalItems.Add(calCYAppt)
        Next

    End Sub
    Private Sub getControlSettings(ByRef RunTheBatch As SchedulerBatchUpdate.ScheduleBatchAppointments)

        RunTheBatch.Monday = chkMonday.Checked
        RunTheBatch.Tuesday = chkTuesday.Checked
        RunTheBatch.Wednesday = chkWednesday.Checked
        RunTheBatch.Thursday = chkThursday.Checked
        RunTheBatch.Friday = chkfriday.Checked
        RunTheBatch.Saturday = chkSaturday.Checked
        RunTheBatch.Sunday = chkSunday.Checked
        RunTheBatch.RollBack = rbtnRollPrev.Checked
        RunTheBatch.RollForward = rbtnRollForward.Checked
        RunTheBatch.KeepDates = rbtnKeepDates.Checked
        RunTheBatch.KeepDayOfWeek = rbtnKeepDays.Checked
        RunTheBatch.BeginDate = BeginDateDTP.Value
        RunTheBatch.EndDate = EndDateDTP.Value
        RunTheBatch.NotAvailableDates = New List(Of Date)
        ' Christmas is not available in each year the appointments move into, one year on from the range.
        For iYear As Integer = BeginDateDTP.Value.Year + 1 To EndDateDTP.Value.Year + 1
            RunTheBatch.NotAvailableDates.Add(New Date(iYear, 12, 25))
        Next

        ' PrevTaxYear is text, so "18" - 1 is worked out as the number 17, giving
        ' <TaxAppFolder>17\schedule\.
        RunTheBatch.FilePath = $"{My.Settings.TaxAppFolder}{PrevTaxYear - 1}\schedule\"
        ' MainCalItems and Calendar1 must exist before LoadAllAppointments runs, since it builds
        ' each CalendarItem on Calendar1 and adds it to MainCalItems.
        RunTheBatch.MainCalItems = New List(Of CalendarItem)

        RunTheBatch.Calendar1 = New System.Windows.Forms.Calendar.Calendar


        RunTheBatch.ScheduleFileName = "Appts.sch"
        ' LoadAllAppointments reads this file, and its folder receives the report; with the
        ' defaults it is <TaxAppFolder>19\schedule\Appts.sch.
        RunTheBatch.ItemsFile = New System.IO.FileInfo($"{My.Settings.TaxAppFolder}{CurrentTaxYear}\schedule\Appts.sch")
        RunTheBatch.PYItemsFile = New System.IO.FileInfo($"{My.Settings.TaxAppFolder}{PrevTaxYear}\schedule\appts.sch")
        LoadAllAppointments(RunTheBatch)


    End Sub

    Private Sub FrmUpdateSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These month/day strings are read in the invariant culture, whatever the machine's. The default range is
        ' 04/16/2018 to 04/15/2019.
        BeginDateDTP.Value = Date.Parse($"04/16/20{PrevTaxYear}", System.Globalization.CultureInfo.InvariantCulture)
        EndDateDTP.Value = Date.Parse($"04/15/20{CurrentTaxYear}", System.Globalization.CultureInfo.InvariantCulture)
        Dim sToStartScheduler As String = ""
        Dim sToStartRemittance As String = ""
        Dim bRun As Boolean = False
        Dim args As String() = System.Environment.GetCommandLineArgs()
        ' More than four entries are needed because args(0) is the program path. Arguments one to
        ' four are the mode, previous-year path, current-year path and tax year, and an empty one
        ' keeps the field's value.
        If args.Count > 4 Then
            If args(1) <> "" Then
                sToStartRemittance = args(1)
            End If
            If args(2) <> "" Then
                sPYPath = args(2)
            End If
            If args(3) <> "" Then
                sCYPath = args(3)
            End If
            If args(4) <> "" Then
                ' The prior tax year is one less than the given year, e.g. 2019 gives 2018; Val
                ' returns 0 for non-numeric text, which gives -1.
                TaxYearPY = (Val(args(4)) - 1).ToString
            End If

        End If
        ' In headless mode the update shows no message boxes, and the form closes during Load.
        If sToStartRemittance.ToUpper() = "UPDATESETTINGS" Then
            UpdateSettings(True)
            Me.Close()
        End If


    End Sub

    Private Sub ButtonUpdateSettings_Click(sender As Object, e As EventArgs) Handles ButtonUpdateSettings.Click
        If vbYes = MsgBox("Run Update Settings now?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Update Settings") Then
            'Do Nothing  
        Else
            Exit Sub
        End If
        UpdateSettings()

    End Sub
    ''' <summary>
    ''' bHeadless only suppresses the no-appointments message; errors never show one and only set
    ''' the exit code.
    ''' </summary>
    Private Sub UpdateSettings(Optional bHeadless As Boolean = False)
        Try

            Dim updateSuccess As Integer
            Dim StartPath As String = System.Windows.Forms.Application.StartupPath
            Dim UpdateSettings As New SchedulerBatchUpdate.ScheduleBatchAppointments
            UpdateSettings.mainWindow = Nothing
            UpdateSettings.FrmBatchSchedule = Nothing
            UpdateSettings.FilePath = sPYPath
            UpdateSettings.PYPath = sPYPath
            UpdateSettings.CYPath = sCYPath
            UpdateSettings.TaxYearPY = TaxYearPY
            ' The paths are joined to the file name as given, so they must end with a directory
            ' separator. Without arguments they are empty, and the files resolve relative to the
            ' working directory.
            UpdateSettings.ItemsFile = New System.IO.FileInfo(sCYPath & "Appts.sch")
            UpdateSettings.PYItemsFile = New System.IO.FileInfo(sPYPath & "Appts.sch")
            UpdateSettings.MainCalItems = New List(Of CalendarItem)

            UpdateSettings.Calendar1 = New System.Windows.Forms.Calendar.Calendar
            updateSuccess = UpdateSettings.UpdateSettings(sPYPath)
            If updateSuccess > 0 Then
                ' A positive result becomes the exit code. Zero or less, or an error thrown here,
                ' exits with 3.
                System.Environment.ExitCode = updateSuccess
            Else
                System.Environment.ExitCode = 3
                If Not bHeadless Then MsgBox("No appointments found to update.", MsgBoxStyle.Information, "Scheduler Update")
            End If
        Catch ex As Exception
            System.Environment.ExitCode = 3
        Finally

        End Try
    End Sub

End Class

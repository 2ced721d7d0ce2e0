' Prepares client document jobs and tracks them on a remote job service, using one dialog with two
' sides. On the build side, choosing a client loads or clears its saved job. Every edit rewrites
' that client's single file in the job folder under dbfPath: the file's name carries the job
' settings and its lines list the files to send. Submit zips the ready jobs and passes them to an
' upload dialog. On the status side, GW.CFG holds one "><"-separated line per remote job;
' BackgroundWorker1 polls pending ids and rewrites their status, and downloads mark lines
' Downloaded. Load gets the credentials first, since every service client here is built from login
' and pw, and BackgroundWorker2 fills the client combo and saved-jobs list through progress
' reports handled on the UI thread.
Option Compare Text
Imports System.ComponentModel
Imports CyveVan.DorteMex
Imports CyveVan.GWAuthorize
Imports Ionic.Zip
Imports System.IO

''' <summary>
''' Two-tab dialog. The Submit tab keeps one saved job file per client under dbfPath\DorteMex and
''' uploads the ready ones. The Status tab lists jobs from dbfPath\GW.CFG, polls their status and
''' downloads finished results.
''' </summary>
Public Class DortemexStatus

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Lines of GW.CFG as last read by LoadListView; the status list is rebuilt from them.
    ''' </summary>
    Dim gwJobs() As String
    ''' <summary>
    ''' Filled by getLoginInfo and copied into every service client and into the upload and download
    ''' dialogs; it stays Nothing if the authorization call fails.
    ''' </summary>
    Dim login As String
    Dim pw As String
    ''' <summary>
    ''' Client selected when the combo got focus; SelectedIndexChanged puts it back when the user
    ''' declines to lose unsaved changes.
    ''' </summary>
    Dim previousCMBSelection As Object
    ''' <summary>
    ''' When False, the next SelectedIndexChanged skips loading. It is cleared only while the combo
    ''' is being reset to previousCMBSelection, and every pass of that handler sets it back to True.
    ''' </summary>
    Private Property handleChange As Boolean
    ''' <summary>
    ''' Set by edits on the job screen and cleared by SaveTheJob and after a client loads; it is
    ''' checked before switching clients.
    ''' </summary>
    Private Property edited As Boolean
    ''' <summary>
    ''' True while LoadSavedJob fills the controls, so SaveTheJob, called by the change handlers,
    ''' returns at once instead of rewriting a half-loaded job.
    ''' </summary>
    Dim loadingJob As Boolean

    ''' <summary>
    ''' Used here only to build the fixed scan path for a client folder.
    ''' </summary>
    Dim GWB As New DorteMexBatch

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String, ByVal FileName As String) As Long
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

#Region "LISTVIEW STUFF FOR PENDING JOBS"

    Private Sub SavedJobsLVW_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles SavedJobsLVW.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    ''' <summary>
    ''' Column 2 holds the job's readyToSend text. Under Option Compare Text this test ignores case.
    ''' State image 2 marks a row as not ready, and SubmitBTN_Click skips rows that carry it.
    ''' </summary>
    Private Sub SavedJobsLVW_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles SavedJobsLVW.DrawItem
        e.DrawDefault = True
        If e.Item.SubItems(2).Text <> "True" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Checking a row resets its state image to the checked or unchecked one, so not-ready rows get
    ''' image 2 back here and stay out of submissions.
    ''' </summary>
    Private Sub SavedJobsLVW_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles SavedJobsLVW.ItemChecked
        If e.Item.SubItems(2).Text <> "True" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected client's saved job onto the screen. The job is the first file in the job
    ''' folder whose name starts with the client's encSSN. GWJobToSend parses the file name for
    ''' type, email and readiness, and the file's lines are the files to submit. When no file
    ''' exists, the screen is cleared and the client's saved job removed.
    ''' </summary>
    Private Sub LoadSavedJob(wci As WhichClientCMBItem)

        Dim gwPath As String = ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\" & "DorteMex"

        ' The pattern encSSN followed by * matches the client's file whatever settings follow in
        ' its name.
        If My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
            loadingJob = True
            ClearJobScreen(True)
            Dim existingjob As New GWJobToSend(Path.GetFileName(My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0)))
            FilestosubmitLBX.Items.Clear()
            ' Each line of the job file is one file path, loaded in order.
            Dim r As StreamReader = My.Computer.FileSystem.OpenTextFileReader(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex\" & existingjob.toFilename)
            While r.EndOfStream() = False
                FilestosubmitLBX.Items.Add(r.ReadLine)
            End While
            r.Close()

            ' jobType adds 2 for Populate and 1 for Trades, as SaveTheJob builds it; for example
            ' "3" checks both boxes. Any other value leaves both boxes unchecked, as
            ' ClearJobScreen set them.
            Select Case existingjob.jobType
                Case "0"
                    PopulateCHK.Checked = False
                    TradesCHK.Checked = False
                Case "1"
                    PopulateCHK.Checked = False
                    TradesCHK.Checked = True
                Case "2"
                    PopulateCHK.Checked = True
                    TradesCHK.Checked = False
                Case "3"
                    PopulateCHK.Checked = True
                    TradesCHK.Checked = True
            End Select

            EmailTXT.Text = existingjob.emailAddress
            ' The email box is checked only when an address is stored; ClearJobScreen has already
            ' unchecked it.
            If existingjob.emailAddress <> "" Then
                EmailCHK.Checked = True
            End If
            ' The check-box changes made by ClearJobScreen and the Select above save nothing
            ' while loadingJob is set, so the job file keeps its files, type and ready flag.
            loadingJob = False
            ' Once loading ends, a ready job is saved again with isReady True, which rewrites its
            ' file and list row from the loaded screen. A job that is not ready is left as it is.
            If existingjob.readyToSend = True Then
                SaveTheJob(True)
            End If
        Else
            ' With no saved file, the screen is cleared and RemoveSavedJob runs for the selected
            ' client, deleting any file that the control resets have just written.
            Dim falsebypass As Boolean = False
            ClearJobScreen(falsebypass)
        End If
    End Sub

    ''' <summary>
    ''' Writes the screen as the selected client's job file and refreshes its row. Type, email,
    ''' user, creation date and readiness go into the file name through toFilename, and the listed
    ''' paths become its lines, so the old file is deleted and a new one is written under the new
    ''' name. Every edit handler calls this with False, so any change after Ready marks the job not
    ''' ready again; only ReadyBTN and the load of a ready job pass True.
    ''' </summary>
    Private Sub SaveTheJob(isReady As Boolean)
        If loadingJob Then Exit Sub
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before saving.", vbCritical, "No Client Selected")
            Exit Sub
        Else
            Dim wci As WhichClientCMBItem = CType(WhichClientCMB.SelectedItem, WhichClientCMBItem)

            Dim job As GWJobToSend
            ' An existing file is read here only so its createdDate can be kept.
            If My.Computer.FileSystem.GetFiles(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\" & "DorteMex", FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
                job = New GWJobToSend(Path.GetFileName(My.Computer.FileSystem.GetFiles(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\" & "DorteMex", FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0)))
            End If
            ' Populate adds 2 and Trades adds 1: Populate alone gives 2, Trades alone 1, both give
            ' 3 and neither gives 0.
            Dim jobType As Long
            If PopulateCHK.Checked = True Then
                If TradesCHK.Checked = True Then
                    jobType = 3
                Else
                    jobType = 2
                End If
            Else
                If TradesCHK.Checked = True Then
                    jobType = 1
                Else
                    jobType = 0
                End If
            End If
            Dim email As String = ""
            If EmailCHK.Checked = True Then
                email = EmailTXT.Text
                ' The only test is for an "@"; when the email box is unchecked, an empty address
                ' is saved.
                If Not email.Contains("@") Or email = "" Then
                    MsgBox("Please enter valid email address.", vbCritical, "Invalid Email")
                    EmailTXT.Focus()
                    Exit Sub
                End If
            End If
            Dim toDayDate As String
            Dim newJob As GWJobToSend
            ' Short date in the current culture, with any slashes turned into hyphens. It is used
            ' only when the client has no earlier file.
            toDayDate = Date.Today.ToString("d")
            toDayDate = toDayDate.Replace("/", "-")
            newJob = New GWJobToSend
            newJob.encSSN = wci.encSSN
            newJob.jobType = jobType.ToString
            newJob.emailAddress = email
            newJob.userName = Environment.UserName
            If Not IsNothing(job) Then
                newJob.createdDate = job.createdDate
                newJob.readyToSend = job.readyToSend
            Else
                newJob.createdDate = toDayDate
                newJob.readyToSend = False
            End If
            ' readyToSend always ends up as isReady; only createdDate is carried over from the old
            ' file.
            newJob.readyToSend = isReady

            ' The job folder is created on the first save.
            If Not My.Computer.FileSystem.DirectoryExists(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex") Then
                MkDir(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex")
            End If

            Dim gwPath As String = ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\" & "DorteMex"
            ' The old file is removed first because the new settings may give a different name;
            ' deleting the first match keeps one file per client.
            If My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*").Count > 0 Then
                My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.GetFiles(gwPath, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN & "*")(0))
            End If

            ' Append False creates or truncates the file, so an empty file list still leaves a job
            ' file on disk.
            Dim w As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex\" & newJob.toFilename, False)

            For Each fname As String In FilestosubmitLBX.Items
                w.WriteLine(fname)
            Next
            w.Close()

            AddJobtoListview(newJob)
            edited = False
        End If


    End Sub

    ''' <summary>
    ''' Builds one saved-jobs row keyed by encSSN and replaces any earlier row for the same client.
    ''' Columns: 1 client name, 2 readiness text, 3 job type name, 4 created date, 5 user, 6 tokens,
    ''' 7 full job file path. DrawItem, SubmitBTN and the load handlers read columns 1, 2 and 7.
    ''' </summary>
    Private Sub AddJobtoListview(savedJob As GWJobToSend)
        Dim jobTokens As String = ""
        Dim jobType As String = ""
        Dim job As GWJobToSend = savedJob
        Dim lvi As New ListViewItem

        ' Find matches the item Name, which is set to encSSN below, so each client has at most one
        ' row.
        If SavedJobsLVW.Items.Find(job.encSSN, False).Count > 0 Then
            SavedJobsLVW.Items.Remove(SavedJobsLVW.Items.Find(job.encSSN, False)(0))
        End If

        lvi.SubItems.Add(getNameFromSSN(job.encSSN))
        lvi.Name = job.encSSN
        lvi.SubItems.Add(job.readyToSend.ToString)
        ' Val turns an empty or non-numeric type into 0, which shows as the plain type costing 1
        ' token. Tokens are 1 plus 1 for each add-on, the same count TokensNeededLBL shows.
        Select Case Val(job.jobType)
            Case 0
                jobType = "ORGANIZE"
                jobTokens = "1"
            Case 1
                jobType = "ORGANIZE_TRADES"
                jobTokens = "2"
            Case 2
                jobType = "POPULATE"
                jobTokens = "2"
            Case 3
                jobType = "POPULATE_TRADES"
                jobTokens = "3"
        End Select
        lvi.SubItems.Add(jobType)
        lvi.SubItems.Add(job.createdDate)
        lvi.SubItems.Add(job.userName)
        lvi.SubItems.Add(jobTokens)
        lvi.SubItems.Add(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex\" & job.toFilename)

        ' Rows that are not ready start with state image 2, which SubmitBTN_Click skips.
        If job.readyToSend = False Then lvi.StateImageIndex = 2
        SavedJobsLVW.Items.Add(lvi)

    End Sub

    ''' <summary>
    ''' Linear search over the combo items; returns "" when the client is not listed.
    ''' </summary>
    Private Function getPathFromSSN(encSSN As String) As String

        For Each item As WhichClientCMBItem In WhichClientCMB.Items
            If item.encSSN = encSSN Then
                Return item.Path
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Same search, but returns the display text, the name followed by the last four digits;
    ''' returns "" when the client is not found.
    ''' </summary>
    Private Function getNameFromSSN(encSSN As String) As String
        For Each item As WhichClientCMBItem In WhichClientCMB.Items
            If item.encSSN = encSSN Then
                Return item.Text
            End If
        Next
        Return ""
    End Function

#End Region

#Region "JOB TYPE SELECTION STUFF"

    ''' <summary>
    ''' Putting the old selection back raises this event again; with handleChange False that pass
    ''' skips loading, and the final statement re-arms the flag. The unsaved-change prompt appears
    ''' only when a previous selection was recorded on Enter.
    ''' </summary>
    Private Sub WhichClientCMB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WhichClientCMB.SelectedIndexChanged
        If handleChange Then
            If edited And Not IsNothing(previousCMBSelection) Then
                If MsgBox("Changes have not been saved/submitted.  Do you wish to continue?  (Changes will be lost.)", vbYesNo + vbQuestion, "Change Client") = vbNo Then
                    handleChange = False
                    WhichClientCMB.SelectedItem = previousCMBSelection
                    Exit Sub
                End If
            End If
            ' Loading fires the check-box handlers, which set edited, so it is reset right
            ' afterwards.
            LoadSavedJob(CType(WhichClientCMB.SelectedItem, WhichClientCMBItem))
            edited = False
        End If

        handleChange = True

    End Sub

    ''' <summary>
    ''' Shows fixed help text about the two add-ons; no state changes.
    ''' </summary>
    Private Sub HelpLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        MsgBox("Populate add-on: allows you to import a client’s data into Belritec Software. See help text for a list of forms. Cost = 1 token." _
               & vbCrLf & vbCrLf & "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Belritec Software. (From the Data Entry, click Import>DorteMex Trades).",
               vbInformation, "Job Options")
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        MessageBox.Show("Follow the steps to submit a DorteMex job.  to Submit multiple jobs, follow the steps to save a job then select a new client at Step 1 and repeat the process until all clients are saved ready to submit." & vbCrLf & vbCrLf _
                        & "Step 1:  Click 'Select Client' to select or change which client needs a job." & vbCrLf & vbCrLf _
                        & "Step 2: Select the job types desired (by default, all Jobs begin with Organize)  You may select Populate or Trades or both." & vbCrLf & vbCrLf _
                        & "Step 3: Select 'Add Files' to browse for PDF documents; you may also select 'Scan' to scan client documents now." & vbCrLf & vbCrLf _
                        & "Step 4 (Optional):  To receive an e-mail once the job is complete, mark the box and enter your email address." & vbCrLf & vbCrLf _
                        & "Step 5:  Click 'Save' once all files have been added to this clients" & vbCrLf & vbCrLf _
                        & "Step 6: Submit selected jobs.  You may unselect a job or right-click and delete a job that is not ready to submit." & vbCrLf & vbCrLf _
                        & "Once a job is completed, it is available to download.  To show previously downloaded jobs, clear the 'Hide downloaded jobs' box.", "DorteMex Insturctions", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Despite its name this handles Enter: the item held when focus arrives is the one put back
    ''' when the user declines a change.
    ''' </summary>
    Private Sub WhichClientCMB_DropDown(sender As Object, e As EventArgs) Handles WhichClientCMB.Enter
        previousCMBSelection = WhichClientCMB.SelectedItem
    End Sub
    ''' <summary>
    ''' The token count shown is 1 plus 1 per add-on; for example Populate with Trades shows 3. The
    ''' job is then saved as not ready, and edited is set after the save, so it stays True.
    ''' </summary>
    Private Sub PopulateCHK_CheckedChanged(sender As Object, e As EventArgs) Handles PopulateCHK.CheckedChanged
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
        SaveTheJob(False)
        edited = True
    End Sub

    ''' <summary>
    ''' Mirror of PopulateCHK_CheckedChanged with the two boxes swapped; both must give the same
    ''' count.
    ''' </summary>
    Private Sub TradesCHK_CheckedChanged(sender As Object, e As EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked Then
            If PopulateCHK.Checked = True Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If PopulateCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
        SaveTheJob(False)
        edited = True
    End Sub

    ''' <summary>
    ''' Skipped when no address is typed, so checking the box alone saves nothing. Unchecking it
    ''' with text present saves the job without an email.
    ''' </summary>
    Private Sub EmailCHK_CheckedChanged(sender As Object, e As EventArgs) Handles EmailCHK.CheckedChanged
        If EmailTXT.Text <> "" Then
            SaveTheJob(False)
        End If
    End Sub

    ''' <summary>
    ''' Saves on leaving the address box only while the email box is checked; SaveTheJob then
    ''' rejects an address without "@" and returns focus to the box.
    ''' </summary>
    Private Sub EmailTXT_Leave(sender As Object, e As EventArgs) Handles EmailTXT.Leave
        If EmailCHK.Checked Then
            SaveTheJob(False)
        End If
    End Sub

    ''' <summary>
    ''' Saving with True marks the job ready, and redrawing every row reruns DrawItem so the state
    ''' images match readiness. If the save stops early (no client, bad email), the row stays as it
    ''' was.
    ''' </summary>
    Private Sub ReadyBTN_Click(sender As Object, e As EventArgs) Handles ReadyBTN.Click
        Dim ready As Boolean = True
        SaveTheJob(ready)
        If SavedJobsLVW.Items.Count > 0 Then
            SavedJobsLVW.RedrawItems(0, SavedJobsLVW.Items.Count - 1, True)
        End If
    End Sub

    ''' <summary>
    ''' Adds the picked PDFs to the job, with the dialog starting in the client's folder. Files
    ''' already listed and empty names are skipped, the list is capped at 10, and files that
    ''' TypePassword reports as protected are refused. The job is saved as not ready afterwards,
    ''' even when nothing was added.
    ''' </summary>
    Private Sub AddFilesBTN_Click(sender As Object, e As EventArgs) Handles AddFilesBTN.Click
        On Error Resume Next
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", vbCritical, "No client Selected")

        Else
            Dim wci As WhichClientCMBItem = CType(WhichClientCMB.SelectedItem, WhichClientCMBItem)
            AddFilesDLG.InitialDirectory = getPathFromSSN(wci.encSSN)
            AddFilesDLG.ShowDialog()
            For Each newfile As String In AddFilesDLG.FileNames
                If Not FilestosubmitLBX.Items.Contains(newfile) And newfile <> "" Then
                    ' With 10 files listed, the count 10 is greater than 9, so an 11th file is
                    ' refused and the remaining picks are dropped.
                    If FilestosubmitLBX.Items.Count > 9 Then
                        MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be merged together using the right click menu when two PDFs are selected in the main DDM window.", vbCritical, "Too Many Files")

                        Exit For
                    End If
                    Dim isProtected As Boolean = True
                    isProtected = TypePassword.hasPassword(newfile, ApplicationState.FileType.PDF)
                    If isProtected = False Then
                        FilestosubmitLBX.Items.Add(newfile)
                        edited = True
                    Else
                        MsgBox(newfile & " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", vbCritical, "Password Protected")
                    End If
                End If
            Next
            SaveTheJob(False)
            AddFilesDLG.FileName = ""
        End If
    End Sub

    ''' <summary>
    ''' Scans into the client's fixed scan path from BuildScanPath, which returns "ERROR" on
    ''' failure. If that path is not yet in the job but a file already exists there, the file is
    ''' renamed aside and the renamed file joins the job, so the new scan writes a fresh file. If
    ''' the path is already listed, nothing is renamed and wrtRes 3 is passed instead of 1.
    ''' </summary>
    Private Sub ScanBTN_Click(sender As Object, e As EventArgs) Handles ScanBTN.Click
        Dim wrtRes As Long = 1
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", vbCritical, "No client Selected")
        Else
            Dim wci As WhichClientCMBItem = CType(WhichClientCMB.SelectedItem, WhichClientCMBItem)
            Dim filepath As String = GWB.BuildScanPath(wci.Path)
            If filepath <> "ERROR" Then
                If FilestosubmitLBX.Items.Contains(filepath) = False Then
                    If My.Computer.FileSystem.FileExists(filepath) Then
                        Dim scanNumber As Long = 1
                        ' An existing scan file is moved to the lowest free gwScan(n) name, e.g.
                        ' gwScan.pdf becomes gwScan(1).pdf, or gwScan(2).pdf if that one exists,
                        ' so the new scan can reuse the fixed path.
                        While My.Computer.FileSystem.FileExists(filepath.Replace("gwScan", "gwScan(" & scanNumber.ToString & ")"))
                            scanNumber += 1
                        End While
                        Try
                            Rename(filepath, filepath.Replace("gwScan", "gwScan(" & scanNumber.ToString & ")"))
                            FilestosubmitLBX.Items.Add(filepath.Replace("gwScan", "gwScan(" & scanNumber.ToString & ")"))
                        Catch ex As Exception
                            MsgBox("Unable to rename " & filepath & " the file may locked or in use.", vbExclamation, "Rename Error")
                            Exit Sub
                        End Try
                    End If
                Else
                    wrtRes = 3
                End If
                ' Converting a Boolean to Long in VB gives -1 for True and 0 for False, so
                ' StartScan receives -1 when duplex is checked.
                Dim dupCHK As Long = CType(DuplexCHK.Checked, Long)
                Dim scn As New Scan
                Dim QRes As Long = scn.StartScan(wrtRes, filepath, dupCHK)
                ' A result of -1 leaves the job untouched; any other result adds the scan path
                ' once and saves the job as not ready.
                If QRes <> -1 Then

                    edited = True
                    If Not FilestosubmitLBX.Items.Contains(filepath) Then
                        FilestosubmitLBX.Items.Add(filepath)
                    End If
                    SaveTheJob(False)
                End If
            End If
        End If
    End Sub

    Private Sub RemoveFilesBTN_Click(sender As Object, e As EventArgs) Handles RemoveFilesBTN.Click

        ' Walking from the end keeps the remaining indexes valid while items are removed.
        For i As Integer = FilestosubmitLBX.Items.Count - 1 To 0 Step -1
            If FilestosubmitLBX.SelectedItems.Contains(FilestosubmitLBX.Items(i)) Then
                FilestosubmitLBX.Items.RemoveAt(i)
            End If
        Next
        SaveTheJob(False)
        edited = True

    End Sub

#End Region

#Region "JOB STATUS LISTVIEW STUFF"

    ''' <summary>
    ''' Sorts JobsLVW by the clicked column, with GWLVWSort comparing the rows. The Static variables
    ''' keep the last column and order between clicks: clicking the same column while it is
    ''' ascending flips it to descending, and anything else sorts ascending. For example, column 2
    ''' sorts ascending, a second click descending, a third ascending, and switching to column 3
    ''' starts ascending again.
    ''' </summary>
    Private Sub JobsLVW_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles JobsLVW.ColumnClick
        Static lastSortColumn As ColumnHeader
        Static lastSortOrder As ListViewExtensions.SortOrder
        Dim newSortColumn As ColumnHeader = JobsLVW.Columns(e.Column)
        Dim newSortOrder As SortOrder
        If lastSortColumn Is Nothing Then
            newSortOrder = SortOrder.Ascending
        Else
            If newSortColumn.Equals(lastSortColumn) And
                 lastSortOrder = ListViewExtensions.SortOrder.Ascending Then
                newSortOrder = SortOrder.Descending
            Else
                newSortOrder = SortOrder.Ascending
            End If
        End If
        lastSortColumn = newSortColumn
        lastSortOrder = newSortOrder
        JobsLVW.ListViewItemSorter = New GWLVWSort(e.Column, newSortOrder)
        JobsLVW.Sort()
    End Sub

    Private Sub JobsLVW_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles JobsLVW.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    ''' <summary>
    ''' A status in column 2 other than "Completed" (compared without regard to case under Option
    ''' Compare Text) gets state image 2, and DownloadBTN_Click leaves such rows out.
    ''' </summary>
    Private Sub JobsLVW_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles JobsLVW.DrawItem
        e.DrawDefault = True
        If e.Item.SubItems(2).Text <> "Completed" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Re-applies image 2 after a check, because checking resets the image; this also covers
    ''' CheckAllCBK and checks made by selection.
    ''' </summary>
    Private Sub JobsLVW_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles JobsLVW.ItemChecked
        If e.Item.SubItems(2).Text <> "Completed" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Sets every row's check; ItemChecked then re-marks rows that are not completed, so they stay
    ''' out of downloads.
    ''' </summary>
    Private Sub CheckAllCBK_CheckedChanged(sender As Object, e As EventArgs) Handles CheckAllCBK.CheckedChanged

        For Each item As ListViewItem In JobsLVW.Items
            item.Checked = CheckAllCBK.Checked
        Next

    End Sub

    Private Sub ExitBTN_Click(sender As Object, e As EventArgs) Handles ExitBTN.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds JobsLVW from GW.CFG. Each non-blank line is split on "&gt;&lt;" into id, client
    ''' folder path, status and the remaining fields, so each line needs at least three fields. Row
    ''' columns become 0 id, 1 client folder name, then the status and the remaining fields in
    ''' order, with the full path added last.
    ''' </summary>
    Private Sub LoadListView()

        JobsLVW.Items.Clear()

        ' Checked means hide: lines whose status is Downloaded are skipped while the box is
        ' checked.
        Dim hideComplete As Boolean = ShowCompleteCHK.Checked
        If My.Computer.FileSystem.FileExists(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG") Then
            Dim lines() As String = File.ReadAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG")
            ReDim gwJobs(lines.GetUpperBound(0))
            gwJobs = lines

            Dim item As ListViewItem
            Dim pieces() As String
            For Each job As String In gwJobs
                If job.Trim <> "" Then
                    pieces = Split(job, "><")
                    If pieces(2) = "Downloaded" And hideComplete Then

                    Else
                        item = New ListViewItem
                        item.Text = pieces(0)
                        ' Column 1 shows the client folder name resolved from the stored path; the
                        ' raw path is added as the last column.
                        Dim clientname As String = ApplicationState.FrmMain.DdmTree1.GetClientFolderFromPath(pieces(1))
                        item.SubItems.Add(clientname)
                        For e As Integer = 2 To pieces.GetUpperBound(0)
                            item.SubItems.Add(pieces(e))
                        Next
                        ' For a line written by RebuildGWFile (seven fields), the path lands in
                        ' column 7, after id, client, status, the two times, type and the empty
                        ' download field.
                        item.SubItems.Add(pieces(1))

                        If item.SubItems(2).Text <> "Completed" Then
                            item.StateImageIndex = 2
                        End If
                        JobsLVW.Items.Add(item)

                    End If


                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Reloads so the hide setting takes effect.
    ''' </summary>
    Private Sub ShowCompleteCHK_CheckedChanged(sender As Object, e As EventArgs) Handles ShowCompleteCHK.CheckedChanged
        LoadListView()
    End Sub

    ''' <summary>
    ''' After confirmation, replaces GW.CFG with every job the service returns for an empty query.
    ''' Each job becomes one line: id, client folder, status name, submitted time, completed time,
    ''' type and an empty trailing field that downloads fill in later. Status is written as the enum
    ''' name, which the list's status text tests compare against. On a service error the file is
    ''' kept and only reloaded.
    ''' </summary>
    Private Sub RebuildGWFile()
        If MsgBox("This will rebuild your DorteMex database.  Are you sure you want to continue?", vbQuestion + vbYesNo + vbMsgBoxSetForeground, "Rebuild") = vbNo Then Exit Sub
        Dim GWClient As New PrimaryServicesClient
        GWClient.ClientCredentials.UserName.UserName = login
        GWClient.ClientCredentials.UserName.Password = pw
        Dim getJobSTatus As New jobQueryCriteria
        Dim statusRes As jobStatusQueryRsp = GWClient.getJobStatus(getJobSTatus)
        If statusRes.error = True Then
            MsgBox("Error code: " & statusRes.errorCode.ToString & " Error Summary: " & statusRes.errorSummary.ToString & " Error Detail: " & statusRes.errorDetails.ToString)
        Else
            Dim res() As job = statusRes.jobs
            MsgBox("Returned " & statusRes.jobs.Count.ToString & " jobs.")
            Dim gwcfg() As String
            ' For an empty result GetUpperBound gives -1, so ReDim makes an empty array and the
            ' file is written empty.
            ReDim gwcfg(res.GetUpperBound(0))
            Dim o As Long = 0
            For Each jb As job In res

                Dim encSSN As String = GWDownload.decryptSSN(jb.clientId)
                ' The client's folder under the data path: the last digit of the nine-digit id,
                ' then the client id, as the client list builds it.
                Dim fulPath As String = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & Val(encSSN).ToString("000000000").Last & "\" & jb.clientId & "\documents\" & "DorteMex"
                ' For example, id 42 gives "42><path><Completed><…><…><type><"; the trailing
                ' separator leaves a seventh, empty field at index 6.
                gwcfg(o) = jb.id.ToString & "><" & fulPath & "><" & jb.status.ToString & "><" & jb.submittedTime.ToString & "><" & jb.completedTime.ToString & "><" & jb.type & "><"
                o += 1
            Next
            File.WriteAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG", gwcfg)
        End If

        LoadListView()
    End Sub

    ''' <summary>
    ''' Runs on BackgroundWorker1's thread with an ArrayList of "id|client" strings. Each id is
    ''' queried. For every returned job whose status is no longer Submitted, the GW.CFG line with
    ''' the same id gets the new status name, and the whole file is read and rewritten each time. A
    ''' Failed job also shows a message. e.Result tells RunWorkerCompleted whether anything changed.
    ''' </summary>
    Private Sub CheckGWStatus(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim UpdateLv As Boolean = False

        Dim GWClient As New PrimaryServicesClient
        GWClient.ClientCredentials.UserName.UserName = login
        GWClient.ClientCredentials.UserName.Password = pw
        For Each job As String In e.Argument
            Dim getJobSTatus As New jobQueryCriteria
            ' The text after "|" is used only in the error message.
            Dim name As String = job.Split("|")(1)
            getJobSTatus.jobId = job.Split("|")(0)
            Dim statusRes As jobStatusQueryRsp = GWClient.getJobStatus(getJobSTatus)
            If statusRes.error = True Then
                MsgBox("Error code: " & statusRes.errorCode.ToString & " Summary: " & statusRes.errorSummary.ToString & " Detail: " & getJobSTatus.jobId & " " & name & " " & statusRes.errorDetails.ToString)

            Else
                Dim res() As job = statusRes.jobs
                For Each result As job In res
                    If result.status <> jobStatusType.Submitted Then
                        If result.status = jobStatusType.Failed Then
                            MsgBox("There was a problem with the document submitted for " & result.clientName & ". They will need to be rescanned and sent again.  No tokens were used for this job.", vbCritical, "Job Failed")
                        End If
                        If My.Computer.FileSystem.FileExists(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG") Then
                            Dim lines() As String = File.ReadAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG")
                            For l As Integer = 0 To lines.GetUpperBound(0)
                                Dim pieces() As String = Split(lines(l), "><")
                                ' Ids are compared trimmed, and every line with that id is
                                ' updated.
                                If pieces(0).Trim = result.id.Trim Then
                                    pieces(2) = result.status.ToString
                                    lines(l) = Join(pieces, "><")
                                End If
                            Next
                            File.WriteAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG", lines)
                        End If
                        UpdateLv = True
                    End If
                Next
            End If
        Next
        ' Close can throw on a faulted channel; Abort then shuts it down without the graceful
        ' close.
        Try
            GWClient.Close()
        Catch
            GWClient.Abort()
        End Try

        e.Result = UpdateLv

    End Sub

    ''' <summary>
    ''' Runs on the UI thread, where the list is rebuilt only if the worker reported a change.
    ''' </summary>
    Private Sub backgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If CBool(e.Result) Then
            LoadListView()
        End If
    End Sub

    ''' <summary>
    ''' Polls rows that are Pending or Submitted, while the form's load polls only Pending ones. If
    ''' the worker is still busy, the ids gathered by this click are dropped. Hiding and showing the
    ''' list forces it to repaint.
    ''' </summary>
    Private Sub RefreshBTN_Click(sender As Object, e As EventArgs) Handles RefreshBTN.Click
        Dim GWIDs As New ArrayList

        For Each job As ListViewItem In JobsLVW.Items
            If job.SubItems(2).Text = "Pending" Or job.SubItems(2).Text = "Submitted" Then
                GWIDs.Add(job.SubItems(0).Text & "|" & job.SubItems(1).Text)
            End If
        Next

        If BackgroundWorker1.IsBusy <> True Then
            ' Start the asynchronous operation.
            BackgroundWorker1.RunWorkerAsync(GWIDs)
        End If

        JobsLVW.Visible = False
        Threading.Thread.Sleep(50)
        JobsLVW.Visible = True
    End Sub

    ''' <summary>
    ''' Requires at least one checked Completed row, then passes the checked rows without state
    ''' image 2 to GWDownload. Its downloaded list holds "id|path" strings. Each matching GW.CFG
    ''' line gets status Downloaded, today's date in the completed-time field and the path in field
    ''' 6. The list reloads only when something was downloaded.
    ''' </summary>
    Private Sub DownloadBTN_Click(sender As Object, e As EventArgs) Handles DownloadBTN.Click

        Dim somechecked As Boolean = False

        For Each job As ListViewItem In JobsLVW.CheckedItems
            ' ToUpper makes the comparison independent of case.
            If job.SubItems(2).Text.ToUpper = "COMPLETED" Then
                somechecked = True
            End If
        Next

        If somechecked = False Then
            MsgBox("You must check at least one job to download.", vbInformation, "No Jobs Selected")
            Exit Sub
        End If

        ' downlist(-1) declares an empty array; each pick grows it by one element with ReDim
        ' Preserve.
        Dim downlist(-1) As ListViewItem

        For Each job As ListViewItem In JobsLVW.Items
            ' Picks the checked items (state image 1). Rows not "Completed" carry image 2, so only
            ' checked completed jobs are sent, even though the loop walks every item.
            If job.Checked AndAlso job.StateImageIndex <> 2 Then
                ReDim Preserve downlist(downlist.GetUpperBound(0) + 1)
                downlist(downlist.GetUpperBound(0)) = job
            End If
        Next

        ' GWDownload receives the rows themselves, so it reads the columns laid out by
        ' LoadListView.
        Dim GWD As New GWDownload(downlist, login, pw)
        GWD.ShowDialog()

        Dim loadCompleted As Boolean = False

        For Each item As String In GWD.downloaded
            If My.Computer.FileSystem.FileExists(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG") Then
                Dim lines() As String = File.ReadAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG")
                For l As Integer = 0 To lines.GetUpperBound(0)
                    Dim pieces() As String = Split(lines(l), "><")
                    If pieces(0).Trim = item.Split("|")(0).Trim Then
                        pieces(2) = "Downloaded"
                        ' Each line needs at least seven fields here, as RebuildGWFile writes
                        ' them.
                        pieces(4) = Date.Now.Date.ToString
                        pieces(6) = item.Split("|")(1).Trim
                        lines(l) = Join(pieces, "><")
                    End If
                Next
                File.WriteAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG", lines)
            End If
            loadCompleted = True
        Next

        If loadCompleted Then LoadListView()

    End Sub

    ''' <summary>
    ''' Downloads the selected rows again, whatever their check state; the context menu opens only
    ''' over a Downloaded row, as ReDownloadStrip_Opening decides. GW.CFG is updated as in
    ''' DownloadBTN_Click, except that the path is kept untrimmed.
    ''' </summary>
    Private Sub RedownloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedownloadToolStripMenuItem.Click

        Dim downlist(-1) As ListViewItem

        For Each job As ListViewItem In JobsLVW.Items
            If job.Selected = True Then
                ReDim Preserve downlist(downlist.GetUpperBound(0) + 1)
                downlist(downlist.GetUpperBound(0)) = job
            End If
        Next

        Dim GWD As New GWDownload(downlist, login, pw)
        GWD.ShowDialog()

        Dim loadCompleted As Boolean = False

        For Each item As String In GWD.downloaded
            If My.Computer.FileSystem.FileExists(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG") Then
                Dim lines() As String = File.ReadAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG")
                For l As Integer = 0 To lines.GetUpperBound(0)
                    Dim pieces() As String = Split(lines(l), "><")
                    If pieces(0).Trim = item.Split("|")(0).Trim Then
                        pieces(2) = "Downloaded"
                        pieces(4) = Date.Now.Date.ToString
                        Dim path As String = item.Split("|")(1)
                        pieces(6) = path
                        lines(l) = Join(pieces, "><")
                    End If
                Next
                File.WriteAllLines(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\GW.CFG", lines)
            End If
            loadCompleted = True
        Next

        If loadCompleted Then LoadListView()

    End Sub

    ''' <summary>
    ''' The menu opens only when the first selected row's status is Downloaded; with no selection or
    ''' any other status, the opening is cancelled.
    ''' </summary>
    Private Sub ReDownloadStrip_Opening(sender As Object, e As CancelEventArgs) Handles ReDownloadStrip.Opening

        If JobsLVW.SelectedItems.Count <> 0 Then
            If JobsLVW.SelectedItems(0).SubItems(2).Text.ToUpper = "DOWNLOADED" Then
                Exit Sub
            End If
        End If
        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Selecting a row checks it; ItemChecked still keeps image 2 on rows that are not completed.
    ''' </summary>
    Private Sub JobsLVW_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles JobsLVW.ItemSelectionChanged
        If e.IsSelected Then
            e.Item.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+F2 is the only route to RebuildGWFile in this form.
    ''' </summary>
    Private Sub DortemexStatus_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F2 And e.Control Then
            RebuildGWFile()
        End If

    End Sub

    ''' <summary>
    ''' Fetches service credentials for the account: the stored password is encoded with Encode, and
    ''' the account number is passed as an integer. A connection failure shows a message and leaves
    ''' login and pw unset. A non-zero status code shows the server's message and closes the form.
    ''' </summary>
    Private Sub getLoginInfo()
        Dim GWAuthClient As DorteMexAuthorizeServiceClient
        Dim authResults As WsOutput

        Try
            GWAuthClient = New DorteMexAuthorizeServiceClient
            Dim pass As String = DorteMexBatch.Encode(ApplicationState.FrmMain.BBSPass)
            ' Val followed by CInt turns a non-numeric account number into 0.
            authResults = GWAuthClient.GetGWAuthData(CInt(Val(ApplicationState.FrmMain.acctNum)), pass, "XML")
            GWAuthClient.Close()
        Catch ex As Exception
            MsgBox("An error occurred.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", vbExclamation, "Login Error")
            Exit Sub
        End Try

        If authResults.Status.Code = 0 Then
            login = authResults.GWAuthData.UserID
            pw = authResults.GWAuthData.Password
        Else
            MsgBox("An error occurred.  " & authResults.Status.Message & "  If you have setup your account with DorteMex at support.bridavia.example, please go to Setup>ERO in the Belritec Tax Software and verify your account number and password.", vbExclamation, "Login Error")
            Close()

        End If

    End Sub

    ''' <summary>
    ''' The order matters. handleChange is armed so the first client pick loads a job, and the
    ''' credentials come before LoadListView and GetTokens because every service call needs them.
    ''' Pending ids are then gathered from the freshly loaded rows, and BackgroundWorker2 fills the
    ''' client combo and the saved-jobs list.
    ''' </summary>
    Private Sub Dortemex_Load(sender As Object, e As EventArgs) Handles Me.Load
        handleChange = True
        getLoginInfo()

        LoadListView()

        GetTokens()

        edited = False

        Dim GWIDs As New ArrayList

        For Each job As ListViewItem In JobsLVW.Items
            If job.SubItems(2).Text = "Pending" Then
                GWIDs.Add(job.SubItems(0).Text & "|" & job.SubItems(1).Text)
            End If
        Next

        If BackgroundWorker1.IsBusy <> True Then
            ' Start the asynchronous operation.
            BackgroundWorker1.RunWorkerAsync(GWIDs)
        End If

        BackgroundWorker2.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Shows the token inventory: balance in two labels, bought in two, and used as spent plus on
    ''' hold, so 5 spent and 2 on hold show 7. A connection failure aborts the client and leaves the
    ''' labels unchanged; a service error shows its details.
    ''' </summary>
    Private Sub GetTokens()
        Dim GWClient As New PrimaryServicesClient
        GWClient.ClientCredentials.UserName.UserName = login
        GWClient.ClientCredentials.UserName.Password = pw
        Dim toks As tokenInventoryRsp
        Try
            toks = GWClient.getTokenInfo
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", vbCritical, "Connection Error")
            GWClient.Abort()
            Exit Sub
        End Try
        GWClient.Close()

        If toks.error = True Then
            MsgBox(toks.errorDetails)
            Exit Sub
        End If

        Dim tokenInv As tokenInventory = toks.tokenInventory
        TokensAvailableLBL.Text = tokenInv.balance.ToString
        TokensLeftLBL.Text = tokenInv.balance.ToString
        TokensTotalLBL.Text = tokenInv.bought.ToString
        TokensBoughtLBL.Text = tokenInv.bought.ToString
        TokensUsedLBL.Text = (tokenInv.spent + tokenInv.onHold).ToString
        TokensUsedLBL2.Text = (tokenInv.spent + tokenInv.onHold).ToString
    End Sub
#End Region

    ''' <summary>
    ''' Runs on BackgroundWorker2's thread. It reports each client whose document folder exists with
    ''' progress 1, then each saved job file with progress 2, and ProgressChanged adds them on the
    ''' UI thread. Clients are reported first, so the combo holds them before their saved jobs are
    ''' listed.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker2.DoWork

        Dim dataPath As String = ApplicationState.FrmMain.dataPath
        ' A dataPath containing "#" loses a trailing backslash and then any trailing "#"
        ' characters, so "X\#\" becomes "X\".
        If dataPath.Contains("#") Then
            dataPath = dataPath.TrimEnd("\")
            dataPath = dataPath.TrimEnd("#")
        End If

        ' The index name uses TAXYEAR from its third character on, in dbfPath.
        Dim clientDBF As String = ApplicationState.FrmMain.dbfPath & "\name" & ApplicationState.TAXYEAR.Substring(2) & ".ndx"

        If My.Computer.FileSystem.FileExists(clientDBF) Then
            Dim dbffs As FileStream = Nothing
            Try
                dbffs = New FileStream(clientDBF, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim dbfbr As BinaryReader = New BinaryReader(dbffs)
                Dim name(49) As Char
                Dim ssn(49) As Char
                Dim unused2(21) As Char

                Dim ClientName As String
                Dim cssn As Long
                Dim encSSN As String

                Dim addpath As String
                Dim fullpath As String

                ' Each record is 50 name chars, one char, a UInt32 SSN, 50 more chars and 22
                ' unused chars. The loop only ends when a read hits end of file and throws
                ' EndOfStreamException. Any other exception also stops reading, with a message.
                Do
                    name = dbfbr.ReadChars(50)
                    ClientName = New String(name)
                    dbfbr.ReadChar()
                    cssn = dbfbr.ReadUInt32

                    ssn = dbfbr.ReadChars(50)
                    Dim ssn2 As String = New String(ssn)
                    unused2 = dbfbr.ReadChars(22)


                    ' The encrypted form names the client's folder and keys its job file.
                    encSSN = GWDownload.encryptSSN(cssn.ToString)

                    If Not ApplicationState.FrmMain.intOrExt = True Then
                        ' The last digit of the nine-digit number picks the subfolder, so
                        ' 000001234 gives "4", the same rule RebuildGWFile uses.
                        addpath = cssn.ToString("000000000").Last

                        fullpath = dataPath.TrimEnd("\") & "\" & addpath & "\" & encSSN & "\documents"
                    Else
                        ' With the flag set, the client's folder is the one the tax program's lookup names, as in
                        ' the archive utility; "No Path" names no folder.
                        fullpath = "    "
                        DDMARCV.DDMARCV.GetDMPath(cssn.ToString("000000000"), fullpath)
                    End If

                    If My.Computer.FileSystem.DirectoryExists(fullpath) Then

                        ' The display text is the trimmed name plus the last four digits, so
                        ' 000001234 shows "(1234)"; FindString later matches rows by this text.
                        Dim wci = New WhichClientCMBItem(ClientName.Trim & " (" & cssn.ToString("000000000").Substring(5) & ")", fullpath, encSSN)
                        BackgroundWorker2.ReportProgress(1, CType(wci, Object))
                    End If

                Loop

            Catch eofex As IO.EndOfStreamException

            Catch ex As Exception
                MsgBox("Unable to read the client name index. The client list may be incomplete." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Client List Error")

            End Try
        End If

        ' Each file in the job folder becomes a saved-jobs row, parsed from its file name.
        For Each job As String In My.Computer.FileSystem.GetFiles(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex")

            job = Path.GetFileName(job)
            Dim gwj As New GWJobToSend(job)

            BackgroundWorker2.ReportProgress(2, CType(gwj, Object))
        Next

    End Sub

    ''' <summary>
    ''' Progress 1 adds a client to the combo and progress 2 adds a saved-job row; other values are
    ''' ignored.
    ''' </summary>
    Private Sub BackgroundWorker2_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        If e.ProgressPercentage = 1 Then
            WhichClientCMB.Items.Add(e.UserState)
        ElseIf e.ProgressPercentage = 2 Then
            AddJobtoListview(CType(e.UserState, GWJobToSend))
        End If
    End Sub

    ''' <summary>
    ''' Resets the job controls. The resets can raise the check-box handlers, which save a job for
    ''' the selected client while loadingJob is off. With JobExists False, RemoveSavedJob then
    ''' deletes the selected client's file and rebuilds the list, so a client without a job is left
    ''' with none.
    ''' </summary>
    Private Sub ClearJobScreen(JobExists As Boolean)

        TradesCHK.Checked = False
        PopulateCHK.Checked = False
        FilestosubmitLBX.Items.Clear()
        EmailCHK.Checked = False
        EmailTXT.Text = ""

        If JobExists = False Then
            RemoveSavedJob(WhichClientCMB.SelectedItem.encssn)
        End If

    End Sub

    ''' <summary>
    ''' FindString picks the first combo item that starts with the row's client text, ignoring case;
    ''' selecting it fires SelectedIndexChanged, which loads the job.
    ''' </summary>
    Private Sub SavedJobsLVW_DoubleClick(sender As Object, e As EventArgs) Handles SavedJobsLVW.DoubleClick
        If SavedJobsLVW.SelectedItems.Count = 1 Then
            WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(SavedJobsLVW.SelectedItems(0).SubItems(1).Text)
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as the double-click, taken from the first selected row.
    ''' </summary>
    Private Sub LoadJobCNTXT_Click(sender As Object, e As EventArgs) Handles LoadJobCNTXT.Click
        WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(SavedJobsLVW.SelectedItems(0).SubItems(1).Text)
    End Sub

    ''' <summary>
    ''' The row's Name is the client's encSSN, as AddJobtoListview sets it.
    ''' </summary>
    Private Sub RemoveJobCNTXT_Click(sender As Object, e As EventArgs) Handles RemoveJobCNTXT.Click
        If SavedJobsLVW.SelectedItems.Count = 1 Then
            RemoveSavedJob(SavedJobsLVW.SelectedItems(0).Name)
        End If
    End Sub

    Private Sub RemoveSavedJob(encSSN As String)
        ' Deleting fails quietly when no file matches. The list is then rebuilt from every file
        ' left in the DorteMex folder.
        SavedJobsLVW.Items.Clear()
        Try
            My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.GetFiles(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex", FileIO.SearchOption.SearchTopLevelOnly, encSSN & "*")(0))
        Catch ex As Exception

        End Try

        For Each job As String In My.Computer.FileSystem.GetFiles(ApplicationState.FrmMain.dbfPath.TrimEnd("\") & "\DorteMex")
            job = Path.GetFileName(job)
            Dim gwj As New GWJobToSend(job)
            AddJobtoListview(gwj)
        Next
    End Sub

    ''' <summary>
    ''' Submits every checked saved job that does not carry state image 2. Each job's listed files
    ''' are zipped into gwtosend.zip in a subfolder of the client's path, replacing any earlier zip,
    ''' and the job gets the zip path, client name and download folder. Any folder or zip error
    ''' stops the whole submit before anything is uploaded. GWUpload then receives the list, and
    ''' each encSSN in its uploaded list has its saved job file removed.
    ''' </summary>
    Private Sub SubmitBTN_Click(sender As Object, e As EventArgs) Handles SubmitBTN.Click
        If SavedJobsLVW.CheckedItems.Count = 0 Then
            MsgBox("You must first scan in documents to be uploaded.", vbCritical, "Nothing To Upload")
            Exit Sub
        Else

            Dim Jobz As New List(Of GWJobToSend)

            For Each lvwitem As ListViewItem In SavedJobsLVW.CheckedItems
                If lvwitem.StateImageIndex <> 2 Then
                    Dim job As GWJobToSend = New GWJobToSend(Path.GetFileName(lvwitem.SubItems(7).Text))
                    ' The client is found by the display text in column 1; FindString takes the
                    ' first item starting with it.
                    Dim [cint] As WhichClientCMBItem = CType(WhichClientCMB.Items(WhichClientCMB.FindString(lvwitem.SubItems(1).Text)), WhichClientCMBItem)

                    If Not My.Computer.FileSystem.DirectoryExists([cint].Path & "\DorteMex") Then
                        Try
                            My.Computer.FileSystem.CreateDirectory([cint].Path & "\DorteMex")
                        Catch ex As Exception
                            MsgBox(ex.Message, vbCritical, "Error")
                            Exit Sub
                        End Try
                    End If

                    Dim gwzipfile As String = [cint].Path & "\DorteMex\gwtosend.zip"
                    Try

                        Using zip As New ZipFile
                            Dim r As StreamReader = My.Computer.FileSystem.OpenTextFileReader(lvwitem.SubItems(7).Text)
                            While r.EndOfStream() = False
                                ' An empty directory path in AddFile puts each file at the root of
                                ' the zip, without its folders.
                                zip.AddFile(r.ReadLine, "")
                            End While
                            r.Close()
                            zip.Save(gwzipfile)
                        End Using

                    Catch ex As Exception
                        MsgBox("An error occurred creating: " & gwzipfile & ".  " & ex.Message, vbCritical, "File Access Error")
                        Exit Sub
                    End Try


                    job.ZipFile = gwzipfile
                    job.clientName = getNameFromSSN(job.encSSN)
                    ' downloadFolder is the client's path plus the same subfolder that holds the
                    ' zip.
                    job.downloadFolder = getPathFromSSN(job.encSSN) & "\DorteMex"
                    Jobz.Add(job)
                End If
            Next
            Dim up As New GWUpload(Jobz, login, pw)
            up.ShowDialog()

            ' When uploaded is Nothing, no saved jobs are removed.
            If Not IsNothing(up.uploaded) Then
                For Each job As String In up.uploaded
                    RemoveSavedJob(job)
                Next
            End If

        End If


    End Sub

End Class

' Uploads one or more prepared zip files as jobs to the DorteMex web service on a background
' worker, and shows the progress. Either constructor fills in the login, password, lite flag and
' job array; the string constructor parses a batch string into jobs before the form is shown.
' Showing the form starts the worker. The worker submits each job in turn, asks the user about
' duplicates, appends each accepted job as a line to GW.CFG and records its client ID. The
' progress and completion handlers then update the bar, label and close button; cancellation or a
' failure ends with "Upload Failed".
Imports System.ComponentModel
Imports System.IO
Imports Ionic.Zip
Public Class GWUpload
    Dim gwJobs As String
    Dim login As String
    Dim pw As String
    ''' <summary>
    ''' Holds the upper-cased encSSN of each job the service accepted, in upload order, growing one
    ''' slot per success; it stays Nothing if no job succeeds.
    ''' </summary>
    Dim uploadedJobs() As String 'Client name when successfully uploaded
    Dim _gwJobs() As GWJobToSend
    Dim gwLite As Boolean

    Public ReadOnly Property uploaded() As String()
        Get
            Return uploadedJobs
        End Get
    End Property
    'Constructor for multiple uploads
    Public Sub New(ByVal gwJobs As List(Of GWJobToSend), ByVal plogin As String, ByVal ppw As String, ByVal pgwLite As Boolean)


        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _gwJobs = gwJobs.ToArray
        login = plogin
        pw = ppw
        gwLite = pgwLite

    End Sub
    'Constructor for single file upload
    Public Sub New(ByVal passedS As String, ByVal userName As String, ByVal password As String, ByVal pgwLite As Boolean)


        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        login = userName
        pw = password
        gwJobs = passedS
        gwLite = pgwLite
        ' Parsing here means _gwJobs is already filled before the Shown handler starts the worker.
        UploadGWJobsA()
    End Sub

    Private Sub UploadGWJobs(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BKWorker.DoWork
        ' The client is closed or aborted in the Finally block, however the loop ends.
        Dim GWServices As New DorteMex.PrimaryServicesClient()
        Try


        GWServices.ClientCredentials.UserName.UserName = login
        GWServices.ClientCredentials.UserName.Password = pw
        Dim i As Integer = 0
        Dim iProgress As Long = 0


        For Each gwJob As GWJobToSend In _gwJobs
            ' This check runs only at the start of each job. Because a failed job sets e.Cancel,
            ' the next iteration exits here and the remaining jobs are skipped.
            If e.Cancel = True OrElse BKWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            Dim newJob As New DorteMex.job
            newJob.clientId = gwJob.encSSN

            newJob.clientName = gwJob.clientName
            newJob.firmName = "Belritec"

            ' A jobType outside 0 to 4 leaves newJob.type unset.
            Select Case gwJob.jobType
                Case 0
                    newJob.type = "ORGANIZE"
                Case 1
                    newJob.type = "ORGANIZE_TRADES"
                Case 2
                    newJob.type = "POPULATE"
                Case 3
                    newJob.type = "POPULATE_TRADES"
                Case 4 'GWLite
                    newJob.type = "ORGANIZE_LITE"
            End Select

            Dim original(0) As DorteMex.originalDocument
            Dim originalData() As Byte
            Dim original1 As New DorteMex.originalDocument

            ' This read sits outside the inner Try, so a missing zip file escapes to the worker
            ' and reaches RunWorkerCompleted as e.Error.
            originalData = System.IO.File.ReadAllBytes(gwJob.ZipFile)
            original1.id = System.IO.Path.GetFileName(gwJob.ZipFile)
            original1.document = originalData
            original1.clientId = newJob.clientId
            original(0) = original1

            Try
                Dim template As New DorteMex.preferenceTemplate
                If newJob.type = "ORGANIZE_LITE" Then
                    template.logoFlag = gwLite
                End If

                If gwJob.emailAddress <> "" Then
                    template.emailFlag = True
                    template.email = gwJob.emailAddress
                End If
                template.repaginationFlag = gwJob.PageReorder
                ' Reports a half step before the submit. For example, with 4 jobs and iProgress =
                ' 1, this gives 1.5 * 100 / 4 = 37.5, which is converted to an Integer.
                BKWorker.ReportProgress(((iProgress + 0.5) * 100) / _gwJobs.Count)
                Dim result As DorteMex.submitJobRsp = GWServices.submitJob(newJob, original, template)

                If result.errorCode = 308 Then 'Already Submitted
                    'Ask if user wants to submit again
                    Dim res As MsgBoxResult = MsgBox("A job for " & gwJob.clientName & " has already been submitted.  Are you sure you want to submit a new job?", MsgBoxStyle.Question Or vbMsgBoxSetForeground Or MsgBoxStyle.YesNo, "Already Submitted")
                    ' Declining still advances the bar by one whole job, and Continue For skips
                    ' the progress step at the end of the loop.
                    If res = vbNo Then
                        BKWorker.ReportProgress(((iProgress + 1) * 100) / _gwJobs.Count)
                        iProgress = iProgress + 1
                        Continue For
                    End If
                    'Submit job with modified client ID
                    Dim rep As Integer = 0
                    ' Retries with a numbered suffix, such as "ABC (1)" and then "ABC (2)", until
                    ' the service stops returning 308.
                    While result.errorCode = 308
                        rep = rep + 1
                        newJob.clientId = gwJob.encSSN.ToUpper() & " (" & rep.ToString & ")"
                        result = GWServices.submitJob(newJob, original, template)

                    End While
                End If
                If result.error = True Then 'Upload failed
                    MsgBox("Error code: " & result.errorCode.ToString & " Error Summary: " & result.errorSummary.ToString & " Error Detail: " & result.errorDetails.ToString)
                    ' Marks the run as cancelled, so the loop stops at the next job and the form
                    ' shows "Upload Failed".
                    e.Cancel = True
                Else 'Store jobid, downloadfolder as Cust and mark job pending
                    Dim pendingJobsDB As StreamWriter
                    ' Opens the file in append mode for each job and closes it after one line, so
                    ' lines from earlier runs are kept.
                    pendingJobsDB = My.Computer.FileSystem.OpenTextFileWriter(DortemexStatus.dbfPath.TrimEnd("\") & "\GW.CFG", True)
                    'jobID><ID><Status><Date><DL><filetype>
                    Dim onHold As String = ""

                    If result.job.tokenUsageData.status = DorteMex.tokenUsageCause.HELD Then
                        'Job is on hold, determine # of tokens shy
                        Dim tokensShort As Integer = result.job.tokenUsageData.tokensCost - result.job.tokenUsageData.tokensPaid
                        onHold = tokensShort.ToString
                    End If

                    ' Fields follow the order in the comment above, joined by "><". The column
                    ' after the file type is a single space, and the on-hold column stays empty
                    ' unless the job is held.
                    pendingJobsDB.WriteLine(result.job.id.ToString() & "><" & gwJob.downloadFolder & "><Pending><" & Date.Now.ToString("d") & "><Not Downloaded><" & newJob.type & "><" & " " & "><" & onHold & "><")
                    pendingJobsDB.Close()
                    ' i counts successes only, so uploadedJobs has no gaps for skipped or failed
                    ' jobs.
                    ReDim Preserve uploadedJobs(i)
                    uploadedJobs(i) = gwJob.encSSN.ToUpper()
                    i += 1
                End If
            Catch ex As System.TimeoutException
                MsgBox("Upload failed to complete because the process timed out.", vbCritical, "Timeout Error")
                e.Cancel = True
            Catch ex As Exception
                MsgBox(ex.Message)
                e.Cancel = True
            End Try
            ' For example, after the third of 4 jobs the bar reaches 75.
            BKWorker.ReportProgress(((iProgress + 1) * 100) / _gwJobs.Count)
            iProgress = iProgress + 1

        Next

        Finally
            ' A faulted channel cannot be closed normally, so it is aborted instead.
            If GWServices.State = System.ServiceModel.CommunicationState.Faulted Then
                GWServices.Abort()
            Else
                GWServices.Close()
            End If
        End Try
    End Sub

    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BKWorker.ProgressChanged

        ' Percentages above 100 are ignored rather than passed to the bar.
        If e.ProgressPercentage < 101 Then


            TotalPB.Value = e.ProgressPercentage
        End If

    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BKWorker.RunWorkerCompleted
        ' Setting e.Cancel in DoWork arrives here as Cancelled, so both user cancellation and
        ' upload errors land in this branch.
        If e.Cancelled Then
            'Handle a cancellation

            Me.WindowState = FormWindowState.Normal
            UploadingLBL.Text = "Upload Failed"
            CloseBTN.Text = "&Close"
            Exit Sub
        End If

        ' A worker exception is shown and the form is marked as failed.
        If e.Error IsNot Nothing Then
            Me.WindowState = FormWindowState.Normal
            UploadingLBL.Text = "Upload Failed"
            CloseBTN.Text = "&Close"
            MsgBox(e.Error.Message)
            Exit Sub
        End If
        Me.WindowState = FormWindowState.Normal
        ' The bar is filled only when the run ends without cancellation or an error.
        TotalPB.Value = TotalPB.Maximum
        UploadingLBL.Text = "Upload Complete"
        CloseBTN.Text = "&Close"
    End Sub

    ''' <summary>
    ''' This handler is wired to Shown rather than Load, so the worker starts only once the form is
    ''' displayed.
    ''' </summary>
    Private Sub GWUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim goodSend As Boolean = True

        Try
            Dim [GetType] As String = "String"


            BKWorker.RunWorkerAsync()

        Catch ex As Exception
            MsgBox(ex.Message & "1")
            BKWorker.CancelAsync()
        End Try

    End Sub

    Private Sub CloseBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBTN.Click
        ' CancelAsync only requests a stop. The worker sees it only when the next job begins, and
        ' the half-second sleep comes before the form closes.
        BKWorker.CancelAsync()
        System.Threading.Thread.Sleep(500)

        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the jobs of the string the batch builds: records "client|folder|type|zip|tokens| "
    ''' joined by "&lt;", the folder being the client's DorteMex folder relative to the data path.
    ''' The record has no client ID: the client name stands for it.
    ''' </summary>
    Private Sub UploadGWJobsA()
        Dim jobs As New List(Of GWJobToSend)
        For Each record As String In gwJobs.Split("<"c)
            Dim fields() As String = record.Split("|"c)
            ' Records with fewer than five fields, such as an empty piece after a trailing "<",
            ' are skipped.
            If fields.Length < 5 Then Continue For
            ' emailAddress is left empty, so the worker never sets the template's email flag for
            ' these jobs.
            jobs.Add(New GWJobToSend With {.clientName = fields(0), .encSSN = fields(0), .jobType = fields(2), .ZipFile = fields(3), .emailAddress = "",
                     .downloadFolder = DortemexStatus.dataPath.TrimEnd("\"c) & "\" & fields(1)})
        Next
        _gwJobs = jobs.ToArray
    End Sub
End Class

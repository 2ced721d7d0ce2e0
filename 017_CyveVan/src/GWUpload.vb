' Submits a set of jobs to the DorteMex service on a BackgroundWorker while the form shows
' progress. Either constructor fills _gwJobs, from a list or by parsing a delimited string.
' Showing the form starts the worker, which runs UploadGWJobs. UploadGWJobs reads each job's zip,
' submits it, and on duplicate code 308 asks the user before resubmitting under a numbered id.
' Each accepted job gets a line in GW.CFG, and its id goes into uploadedJobs, read through the
' uploaded property. The ProgressChanged and RunWorkerCompleted handlers update the bar, label and
' button.
Option Compare Text
Imports System.ComponentModel
Imports System.IO
Imports CyveVan.ListViewExtensions
Imports System.Data.OleDb
Partial Public Class GWUpload

    Private gwJobs As String
    Private login As String
    Private pw As String
    ''' <summary>
    ''' Stays Nothing until a job succeeds, so uploaded returns Nothing when nothing was uploaded.
    ''' </summary>
    Private uploadedJobs() As String
    Private _gwJobs() As GWJobToSend

    Public Sub New(ByVal gwJobs As List(Of GWJobToSend), ByVal plogin As String, ByVal ppw As String)
        InitializeComponent()
        _gwJobs = gwJobs.ToArray()
        login = plogin
        pw = ppw
    End Sub

    Public ReadOnly Property uploaded() As String()
        Get
            Return uploadedJobs
        End Get
    End Property

    Public Sub New(ByVal passedS As String, ByVal userName As String, ByVal password As String)
        InitializeComponent()
        login = userName
        pw = password
        gwJobs = passedS
        ' Parsing happens here so _gwJobs is filled before the Shown handler starts the worker.
        UploadGWJobsA()
    End Sub

    Private Sub UploadGWJobs(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BKWorker.DoWork

        ' One client serves the whole run and is closed or aborted in the Finally below.
        Dim client As New DorteMex.PrimaryServicesClient

        client.ClientCredentials.UserName.UserName = login
        client.ClientCredentials.UserName.Password = pw

        Try
        Dim uploadedIndex As Integer = 0
        Dim i As Long = 0
        For Each jobL In _gwJobs
            ' e.Cancel is checked as well because the Catch blocks set it, so a failed job stops
            ' the jobs after it.
            If e.Cancel OrElse BKWorker.CancellationPending Then
                e.Cancel = True
                Exit For
            End If
            Dim doc As New DorteMex.job
            Dim job As GWJobToSend = jobL
            doc.clientId = job.encSSN
            doc.clientName = job.clientName
            doc.firmName = "ExampleFirm"

            ' Only codes "0" to "3" are mapped; any other code leaves doc.type unset.
            Select Case job.jobType
                Case "0"
                    doc.type = "ORGANIZE"
                Case "1"
                    doc.type = "ORGANIZE_TRADES"
                Case "2"
                    doc.type = "POPULATE"
                Case "3"
                    doc.type = "POPULATE_TRADES"
            End Select

            ' The service takes an array of documents, and here it holds the single zip, read
            ' whole into memory.
            Dim documents(0) As DorteMex.originalDocument
            Dim fileContents As Byte() = IO.File.ReadAllBytes(job.ZipFile)
            Dim document1 As New DorteMex.originalDocument
            document1.id = IO.Path.GetFileName(job.ZipFile)
            document1.document = fileContents
            document1.clientId = doc.clientId
            documents(0) = document1
            Try

                Dim pref As New DorteMex.preferenceTemplate
                If Not job.emailAddress = "" Then
                    pref.emailFlag = True
                    pref.email = job.emailAddress
                End If
                ' Progress is reported half a step before the submit; for the second of four jobs,
                ' (1 + 0.5) * 100 / 4 = 37.5, which CInt rounds to 38.
                BKWorker.ReportProgress(CInt((i + 0.5) * 100 / _gwJobs.Count))
                Dim rsp As DorteMex.submitJobRsp = client.submitJob(doc, documents, pref)
                If rsp.errorCode = 308 Then 'Duplicate job
                    ' The question runs through Invoke so the message box is shown on the UI
                    ' thread. Answering No skips the job and advances the counter and the bar.
                    If Invoke(New Func(Of MsgBoxResult)(Function() MsgBox("A job for " & job.clientName & " has already been submitted.  Are you sure you want to submit a new job?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground, "Already Submitted"))) = MsgBoxResult.No Then
                        BKWorker.ReportProgress(CInt((i + 1) * 100 / _gwJobs.Count))
                        i = i + 1
                        Continue For
                    End If
                    Dim dup As Integer = 0
                    ' Each retry appends a rising counter to the upper-cased id, " (1)" then "
                    ' (2)", until the service stops answering 308.
                    Do Until Not rsp.errorCode = 308
                        dup = dup + 1
                        doc.clientId = job.encSSN.ToUpper + " (" + dup.ToString + ")"
                        rsp = client.submitJob(doc, documents, pref)
                    Loop
                End If
                ' A job the service rejects is reported and not recorded, and the loop goes on to
                ' the next job.
                If rsp.error Then
                    MsgBox("Error code: " & rsp.errorCode.ToString & " Error Summary: " & rsp.errorSummary.ToString & " Error Detail: " & rsp.errorDetails.ToString)
                Else
                    ' Appends to GW.CFG under dbfPath a record joined by "><": service job id,
                    ' download folder, Pending, submit time, Not Downloaded and job type.
                    Dim fsw As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ApplicationState.FrmMain.dbfPath.TrimEnd("\"c) & "\" & "GW.CFG", True)
                    fsw.WriteLine(rsp.job.id.ToString & "><" & job.downloadFolder & "><Pending><" & Date.Now.ToString & "><Not Downloaded><" & doc.type & "><")
                    fsw.Close()
                    ' The array grows by one slot for each accepted job.
                    ReDim Preserve uploadedJobs(uploadedIndex)
                    uploadedJobs(uploadedIndex) = job.encSSN ' the id the callers know the job by, without a duplicate's suffix
                    uploadedIndex = uploadedIndex + 1

                End If

            Catch ex As TimeoutException
                MsgBox("Upload failed to complete because the process timed out.", MsgBoxStyle.Critical, "Timeout Error")
                ' Setting e.Cancel makes RunWorkerCompleted see Cancelled and show "Upload
                ' Failed".
                e.Cancel = True
            Catch ex As Exception
                MsgBox(ex.Message)
                e.Cancel = True
            End Try
            BKWorker.ReportProgress(CInt((i + 1) * 100 / _gwJobs.Count))
            i = i + 1
        Next
        Finally
            ' A faulted channel cannot be closed normally, so it is aborted instead.
            If client.State = System.ServiceModel.CommunicationState.Faulted Then
                client.Abort()
            Else
                client.Close()
            End If
        End Try
    End Sub

    Private Sub backgroundWorker1_ProgressChanged(sender As Object,
  e As ProgressChangedEventArgs) Handles BKWorker.ProgressChanged

        ' Values over 100 are ignored rather than set on the bar.
        If e.ProgressPercentage < 101 Then
            TotalPB.Value = e.ProgressPercentage
        End If
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BKWorker.RunWorkerCompleted
        ' Cancelled is true both after the Close button and after a job failure that set e.Cancel
        ' in DoWork.
        If e.Cancelled = True Then
            Me.WindowState = FormWindowState.Normal
            UploadingLBL.Text = "Upload Failed"
            CloseBTN.Text = "&Close"
        ElseIf e.Error IsNot Nothing Then
            Me.WindowState = FormWindowState.Normal
            UploadingLBL.Text = "Upload Failed"
            CloseBTN.Text = "&Close"
            MsgBox(e.Error.Message)
        Else
            Me.WindowState = FormWindowState.Normal
            TotalPB.Value = TotalPB.Maximum
            UploadingLBL.Text = "Upload Complete"
            CloseBTN.Text = "&Close"
        End If
    End Sub

    ''' <summary>
    ''' Despite its name this handles Shown, so the worker starts only once the form is visible.
    ''' </summary>
    Private Sub GWUpload_Load(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            BKWorker.RunWorkerAsync()

        Catch ex As Exception
            MsgBox(ex.Message + "1")
        End Try
    End Sub

    Private Sub CloseBTN_Click(sender As Object, e As EventArgs) Handles CloseBTN.Click
        ' CancelAsync only requests a stop; the loop sees it at the start of the next job, so a
        ' submit in progress still finishes.
        BKWorker.CancelAsync()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the jobs of the string DorteMexJob and DorteMexBatch build: records
    ''' "client|folder|type|zip|tokens|e-mail|client ID" joined by "&lt;", the folder being the client's
    ''' DorteMex folder relative to the data path. A batch record has no e-mail or ID: its client
    ''' name stands for the ID (the batch matches the uploaded ones by name).
    ''' </summary>
    Private Sub UploadGWJobsA()
        Dim jobs As New List(Of GWJobToSend)
        For Each record As String In gwJobs.Split("<"c)
            Dim fields() As String = record.Split("|"c)
            ' Records with fewer than five fields are skipped, such as an empty piece after a
            ' trailing "<". Field 4, tokens, is not used. For "Smith|A\B|1|c:\x.zip|t", the job
            ' gets e-mail "", id "Smith", type "1" and folder dataPath\A\B.
            If fields.Length < 5 Then Continue For
            jobs.Add(New GWJobToSend With {.clientName = fields(0), .jobType = fields(2), .ZipFile = fields(3),
                     .emailAddress = If(fields.Length > 5, fields(5).Trim(), ""),
                     .encSSN = If(fields.Length > 6 AndAlso fields(6) <> "", fields(6), fields(0)),
                     .downloadFolder = ApplicationState.FrmMain.dataPath.TrimEnd("\"c) & "\" & fields(1)})
        Next
        _gwJobs = jobs.ToArray()
    End Sub

End Class

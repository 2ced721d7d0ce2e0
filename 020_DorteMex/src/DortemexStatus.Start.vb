''' <summary>
''' The window's start: the command line, the tax program's setup (CF\Config.yy of the tax
''' program's folder: BELRITEC_TAXDIR, else the folder above the program's; relative paths in it
''' are under that folder), the sign-in, the job list, the tokens and balance, the client list,
''' and a status check of the pending jobs.
''' </summary>
Partial Public Class DortemexStatus

    Private Sub DortemexStatus_Load(sender As Object, e As EventArgs) Handles Me.Load
        cLine = Environment.GetCommandLineArgs()
        Dim taxDir As String = Environment.GetEnvironmentVariable("BELRITEC_TAXDIR")
        If String.IsNullOrEmpty(taxDir) Then taxDir = IO.Path.Combine(Application.StartupPath, "..")
        Dim setupFile As String = IO.Path.Combine(IO.Path.GetFullPath(taxDir), "CF", "Config." & TAXYEAR.Substring(2, 2))
        If Not IO.File.Exists(setupFile) Then
            MsgBox("The Tax software has not been setup yet (no " & setupFile & ").", MsgBoxStyle.Critical, "Setup Error")
            Close()
            Exit Sub
        End If
        IO.Directory.SetCurrentDirectory(IO.Path.GetFullPath(taxDir))
        ReadTaxSetupFile(setupFile)
        handleChange = True
        getLoginInfo()
        LoadListView()
        GetTokens()
        edited = False

        Dim GWIDs As New ArrayList
        For Each job As ListViewItem In JobsLVW.Items
            If job.SubItems(2).Text = "Pending" Then GWIDs.Add(job.SubItems(0).Text & "|" & job.SubItems(1).Text)
        Next
        If Not BackgroundWorker1.IsBusy Then BackgroundWorker1.RunWorkerAsync(GWIDs)

        ' Fills the client box and the saved jobs in the background; RunWorkerCompleted ends the update.
        WhichClientCMB.BeginUpdate()
        BackgroundWorker2.RunWorkerAsync()
    End Sub
End Class

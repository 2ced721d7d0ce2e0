Imports System.IO
Imports System.Windows.Forms
Imports CyveVan
Imports Ionic.Zip
Imports Xunit

' The documents manager's DorteMex jobs, through its dialogs as the program joins them, on the sample
' folder and against the services stand-in.
Public Class DorteMexTests

    ''' <summary>The job list (GW.CFG) split into its fields.</summary>
    Private Shared Function JobList(main As FrmMain) As String()()
        ' GW.CFG keeps one job per line, with fields separated by the two-character string "><".
        ' These tests read field 1 as the DorteMex folder, field 2 as the status and field 5 as
        ' the job type.
        Return File.ReadAllLines(Path.Combine(main.dbfPath, "GW.CFG")).Select(Function(l) l.Split({"><"}, StringSplitOptions.None)).ToArray()
    End Function

    ''' <summary>A client's DorteMex folder under the data path holding the zip of one scanned PDF.</summary>
    Private Shared Function ZipIn(main As FrmMain, relative As String, Optional pdf As Byte() = Nothing) As String
        ' This is plain concatenation, so dataPath has to end in a separator, and relative uses
        ' backslashes like the rest of the paths here.
        Dim folder = main.dataPath & relative
        Directory.CreateDirectory(folder)
        ' Without pdf, a one-page blank PDF from Scan.BlankPdf(1) is written. The status-screen
        ' test passes its own bytes so that the W-2 has text in it.
        File.WriteAllBytes(folder & "\W2.pdf", If(pdf, Scan.BlankPdf(1)))
        Using zip As New ZipFile
            ' Passing "" as the directory in the archive puts W2.pdf at the root of the zip
            ' instead of under the folder's full path.
            zip.AddFile(folder & "\W2.pdf", "")
            zip.Save(folder & "\gwtosend.zip")
        End Using
        ' Callers embed this full zip path as the fourth field of the job string they pass to
        ' Upload.
        Return folder & "\gwtosend.zip"
    End Function

    Private Shared Function Upload(jobs As String) As String()
        Using dialog As New GWUpload(jobs, "gwuser", "gwpass")
            dialog.Show()
            ' The dialog works on its own after Show. The Close button reading "&Close" is taken
            ' as the sign that the upload has finished, so uploaded is only read after that.
            WaitFor(Function() CType(Field(dialog, "CloseBTN"), Button).Text = "&Close")
            ' This is read inside the Using, before the dialog is disposed.
            Return dialog.uploaded
        End Using
    End Function

    <Fact>
    Public Sub SingleJobFromTheTreeIsSentForTheClientWithItsType()
        Services.Start()
        Dim main = LoadMain()
        Dim zip = ZipIn(main, "9\00ECB570\documents\DorteMex")
        ' The string DorteMexJob builds: folder|DorteMex path|add-on code|zip|tokens|e-mail|client ID.
        Dim uploaded = Upload("Smith, John (6789)|9\00ECB570\documents\DorteMex|1|" & zip & "|2|me@firm.example|00ECB570")
        ' A tree job is reported by its last field, the client ID, not by the folder name in the
        ' first field.
        Assert.Equal({"00ECB570"}, uploaded)
        ' Single also checks that exactly one job record was written.
        Dim job = JobList(main).Single()
        ' The folder is stored in full (dataPath plus the relative path), and add-on code 1 gives
        ' the ORGANIZE_TRADES type.
        Assert.Equal({main.dataPath & "9\00ECB570\documents\DorteMex", "Pending", "ORGANIZE_TRADES"}, {job(1), job(2), job(5)})
    End Sub

    <Fact>
    Public Sub BatchUploadSendsEveryClientUnderItsName()
        Services.Start()
        Dim main = LoadMain()
        Dim green = ZipIn(main, "Clients\G\GREEN, BOB\DorteMex")
        Dim white = ZipIn(main, "Clients\W\WHITE, AMY\DorteMex")
        ' The records DorteMexBatch builds (name|DorteMex path|type|zip|tokens| ), joined by "<".
        Dim uploaded = Upload("GREEN, BOB|Clients\G\GREEN, BOB\DorteMex|2|" & green & "|2| <WHITE, AMY|Clients\W\WHITE, AMY\DorteMex|0|" & white & "|1| ")
        ' The batch takes the uploaded clients off its list by these names.
        Assert.Equal({"GREEN, BOB", "WHITE, AMY"}, uploaded)
        ' Job records follow the order of the batch records. Type 2 gives POPULATE and type 0
        ' gives ORGANIZE.
        Assert.Equal({"POPULATE", "ORGANIZE"}, JobList(main).Select(Function(j) j(5)))
    End Sub

    <Fact>
    Public Sub StatusScreenNamesABatchJobAfterItsClientsFolder()
        Services.Start()
        Dim main = LoadMain()
        ' The uploaded job, written to GW.CFG, is what the status screen loads below.
        Upload("BLACK, ANN (2468)|Clients\B\BLACK, ANN (2468)\DorteMex|0|" & ZipIn(main, "Clients\B\BLACK, ANN (2468)\DorteMex") & "|1| ")
        Using status As New DortemexStatus
            ' The Status tab's list as the screen loads it from GW.CFG.
            GetType(DortemexStatus).GetMethod("LoadListView", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(status, Nothing)
            ' SubItems(1) is the name column. Here the client's folder name is "BLACK, ANN
            ' (2468)", which is the same as the record's first field.
            Assert.Equal("BLACK, ANN (2468)", CType(Field(status, "JobsLVW"), ListView).Items(0).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub StatusScreenListsEveryJobMarksFinishedOnesCompletedAndDownloadsAgainOnRequest()
        Services.Start()
        Dim main = LoadMain()
        Dim zip = ZipIn(main, "1\C996EDA3\documents\DorteMex")
        ' The e-mail field is empty and the client ID follows it, so this job is reported by ID.
        Upload("Jones, Mary (4321)|1\C996EDA3\documents\DorteMex|0|" & zip & "|1||C996EDA3")
        ' A batch client's Populate job whose W-2 shows the client's SSN: its data file names it.
        Dim w2 = Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj << /Length 43 >> stream" & vbLf & "BT /F1 12 Tf 72 720 Td (123-45-2468) Tj ET" & vbLf & "endstream endobj" & vbLf & "%%EOF")
        ' Type 2 makes this a POPULATE job. Its zip holds the w2 bytes built above, whose text
        ' carries the SSN.
        Upload("GREEN, BOB (2468)|Clients\G\GREEN, BOB (2468)\DorteMex|2|" & ZipIn(main, "Clients\G\GREEN, BOB (2468)\DorteMex", w2) & "|1| ")
        ' The screen is not put in a Using, so the Finally below can dispose it after every wait
        ' and assert.
        Dim status As New DortemexStatus
        Try
            ' The screen's start signs in and checks the pending jobs (as Refresh does); every job is listed.
            status.Show()
            ' This waits until both records in GW.CFG read Completed before the list view is
            ' checked.
            WaitFor(Function() JobList(main).All(Function(j) j(2) = "Completed"))
            Dim jobs = CType(Field(status, "JobsLVW"), ListView)
            ' The list view must show exactly the two jobs, each with Completed in its status
            ' column.
            WaitFor(Function() jobs.Items.Count = 2 AndAlso jobs.Items.Cast(Of ListViewItem).All(Function(i) i.SubItems(2).Text = "Completed"))
            ' Each call opens a download window for one list item and blocks until its label reads
            ' "Download Complete".
            Dim download = Sub(job As ListViewItem)
                               Using window As New GWDownload({job}, "gwuser", "gwpass")
                                   window.Show()
                                   WaitFor(Function() CType(Field(window, "DownloadLBL"), Label).Text = "Download Complete")
                               End Using
                           End Sub
            ' Download, then download again after the results are gone.
            For Each attempt In {1, 2}
                Dim result = main.dataPath & "1\C996EDA3\documents\DorteMex\W2.pdf"
                ' The result is deleted before each attempt, so File.Exists below proves that this
                ' attempt wrote it. File.Delete does not throw for a missing file, so the first
                ' pass is fine.
                File.Delete(result)
                ' Items(0) is the Jones job, uploaded first, whose results go back into its
                ' DorteMex folder.
                download(jobs.Items(0))
                Assert.True(File.Exists(result))
            Next
            ' Its download copies the data file for the tax program's import, named by the encrypted SSN.
            download(jobs.Items(1))
            ' The data file lands in taxDir\IMPORT as encryptSSN of the digits without dashes, a
            ' hyphen, the tax year and ".xml".
            Assert.True(File.Exists(Path.Combine(main.taxDir, "IMPORT", GWDownload.encryptSSN("123452468") & "-" & ApplicationState.TAXYEAR & ".xml")))
        Finally
            status.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingAClientWithASavedJobAfterAnotherClientShowsItsOwnFilesAndType()
        Services.Start()
        Dim main = LoadMain()
        ' The DorteMex folder under dbfPath is created before the screen opens.
        Directory.CreateDirectory(Path.Combine(main.dbfPath, "DorteMex"))
        Dim smithFile = main.dataPath & "9\00ECB570\documents\Smith W2.pdf"
        Dim jonesFile = main.dataPath & "1\C996EDA3\documents\Jones 1099.pdf"
        File.WriteAllBytes(smithFile, Scan.BlankPdf(1))
        File.WriteAllBytes(jonesFile, Scan.BlankPdf(1))
        Using status As New DortemexStatus
            status.Show()
            Dim clients = CType(Field(status, "WhichClientCMB"), ComboBox)
            ' The combo box is filled after Show returns, so the test waits for all three clients.
            WaitFor(Function() clients.Items.Count = 3)
            ' Clients are found by encSSN, and Single fails if the ID matches none or more than
            ' one.
            Dim client = Function(id As String) clients.Items.Cast(Of WhichClientCMBItem).Single(Function(c) c.encSSN = id)
            ' This calls a private click handler through reflection, with a Nothing sender and
            ' empty event args.
            Dim click = Sub(handler As String) GetType(DortemexStatus).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(status, {Nothing, EventArgs.Empty})
            Dim addFile = Sub(file As String)
                              ' While the handler runs, the Open prompt is answered with the given
                              ' file.
                              Using answers = New Prompts().On("Open", Sub(f) Prompts.ChooseFile(f, file))
                                  click("AddFilesBTN_Click")
                              End Using
                          End Sub
            Dim populate = CType(Field(status, "PopulateCHK"), CheckBox)
            ' Smith's job: his file, Populate, marked ready.
            clients.SelectedItem = client("00ECB570")
            addFile(smithFile)
            populate.Checked = True
            click("ReadyBTN_Click")
            ' Jones's job with Trades, then Smith chosen again.
            clients.SelectedItem = client("C996EDA3")
            addFile(jonesFile)
            CType(Field(status, "TradesCHK"), CheckBox).Checked = True
            ' Going back to Smith must restore his saved job, not keep what was chosen for Jones.
            clients.SelectedItem = client("00ECB570")
            ' Only Smith's file may be listed, so Jones's file has not leaked across the client
            ' switch.
            Assert.Equal({"Smith W2.pdf"}, CType(Field(status, "FilestosubmitLBX"), ListBox).Items.Cast(Of String).Select(Function(f) Path.GetFileName(f)))
            ' The Populate check saved with Smith's job comes back on.
            Assert.True(populate.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub WithTheDocumentManagerFlagSetTheClientListTakesTheFoldersTheTaxProgramNames()
        Services.Start()
        Dim main = LoadMain()
        Dim archive = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The archive holds one folder, named by the decrypted form of the ID, which is what the
        ' client list is expected to pick up.
        Directory.CreateDirectory(Path.Combine(archive, DDMARCV.DDMARCV.decryptSSN("00ECB570")))
        ' The environment variable is process-wide, so the Finally clears it again.
        Environment.SetEnvironmentVariable("NETTOPB_ARCHIVE", archive)
        ' With this flag set, the list comes from the archive folders instead of the data path.
        main.intOrExt = True
        Try
            Using status As New DortemexStatus
                status.Show()
                Dim clients = CType(Field(status, "WhichClientCMB"), ComboBox)
                ' Only the single archive folder may appear.
                WaitFor(Function() clients.Items.Count = 1)
                Dim client = CType(clients.Items(0), WhichClientCMBItem)
                Assert.Equal({"00ECB570", Path.Combine(archive, DDMARCV.DDMARCV.decryptSSN("00ECB570"))}, {client.encSSN, client.Path})
            End Using
        Finally
            ' The flag, the variable and the temp folder are all undone, even when an assert
            ' fails.
            main.intOrExt = False
            Environment.SetEnvironmentVariable("NETTOPB_ARCHIVE", Nothing)
            Directory.Delete(archive, True)
        End Try
    End Sub

    <Fact>
    Public Sub BatchScanLandsInTheClientsFolder()
        Services.Start()
        Dim main = LoadMain()
        Directory.CreateDirectory(main.dataPath & "Clients\G\GREEN, BOB")
        Using batch As New DorteMexBatch
            ' The scan is run through the batch dialog under letter "G" and the client "GREEN,
            ' BOB".
            ScanInBatchDialog(batch, "G", "GREEN, BOB")
        End Using
        ' Only the client folder existed before. The scan itself creates the DorteMex subfolder
        ' and writes gwScan.pdf there.
        Assert.True(File.Exists(main.dataPath & "Clients\G\GREEN, BOB\DorteMex\gwScan.pdf"))
    End Sub
End Class

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DorteMex
Imports Ionic.Zip
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The DorteMex jobs, through the program's own code, against the services stand-in.
Public Class JobsTests

    ''' <summary>A client folder holding one submitted zip with a PDF.</summary>
    Private Shared Function ClientWithZip(ByRef folder As String) As String
        ' Each call makes a new temp folder named with a GUID in "N" form, so runs never share
        ' files. It writes a blank PDF there and zips it as gwtosend.zip. The folder goes back
        ' through ByRef so the caller can delete it at the end.
        folder = Path.Combine(Path.GetTempPath(), "dortemex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllBytes(Path.Combine(folder, "W2.pdf"), Scan.BlankPdf(1))
        Dim zipPath = Path.Combine(folder, "gwtosend.zip")
        Using zip As New ZipFile
            ' The empty directory argument puts W2.pdf at the archive's root. The download test
            ' later expects W2.pdf directly in the job's DorteMex folder.
            zip.AddFile(Path.Combine(folder, "W2.pdf"), "")
            zip.Save(zipPath)
        End Using
        Return zipPath
    End Function

    ''' <summary>A tax program folder: its setup (CF\Config.19) and the sample's client name index.</summary>
    Private Shared Function TaxFolder() As String
        ' This builds the tax program layout that the status window is pointed at through
        ' BELRITEC_TAXDIR. It has the setup file under CF, and a BELRITEC19\DBF folder holding a
        ' DorteMex subfolder and the client name index.
        Dim tax = Path.Combine(Path.GetTempPath(), "dortemex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(tax, "CF"))
        Directory.CreateDirectory(Path.Combine(tax, "BELRITEC19", "DBF", "DorteMex"))
        ' The repository root is taken as five levels above the test assembly's directory, so
        ' moving the build output breaks this path.
        Dim repo = Path.GetFullPath(Path.Combine(Services.Folder, "..", "..", "..", "..", ".."))
        ' The sample index comes from BELRITEC24 but is placed under BELRITEC19, the year the .19
        ' setup file names. The start test's three clients, "Smith, John" among them, come from
        ' this index.
        File.Copy(Path.Combine(repo, "stubs", "CyveVanSample", "BELRITEC24", "DBF", "name_ndx"), Path.Combine(tax, "BELRITEC19", "DBF", "name_ndx"))
        ' Fixed width: data folder DT (0), account (1226), working cabinet (3846), index drive "." (4410: the tax folder).
        Dim record = New String(" "c, 4412).ToCharArray()
        ' Each tuple copies its text into the space-filled record at its offset and leaves the
        ' rest blank. For example, "12345" fills positions 1226 to 1230. The "." at 4410 ends at
        ' 4410, inside the 4412 width.
        For Each part In {Tuple.Create(0, "DT"), Tuple.Create(1226, "12345"), Tuple.Create(3846, "0"), Tuple.Create(4410, ".")}
            part.Item2.CopyTo(0, record, part.Item1, part.Item2.Length)
        Next
        ' The whole record is written as a single line with no line break.
        File.WriteAllText(Path.Combine(tax, "CF", "Config.19"), New String(record))
        Return tax
    End Function

    <Fact>
    Public Sub StartSignsInAndShowsTokensBalanceAndClients()
        ' Services.Start launches the service only on its first call, with 20 tokens. The "20"
        ' checked below holds only while no upload has spent tokens yet.
        Services.Start()
        Dim tax = TaxFolder()
        ' The variable is process-wide and never cleared, so later tests in the same host still
        ' see this tax folder.
        Environment.SetEnvironmentVariable("BELRITEC_TAXDIR", tax)
        Using status As New DortemexStatus
            status.Show()
            Dim clients = CType(Field(status, "WhichClientCMB"), ComboBox)
            ' The client list fills after sign-in, so the test pumps messages until it does. The
            ' count of three comes from the copied name index.
            WaitFor(Function() clients.Items.Count = 3)
            Assert.Equal("$50", CType(Field(status, "BalanceLBL"), Label).Text)
            Assert.Equal("20", CType(Field(status, "TokensAvailableLBL"), Label).Text.Trim())
            Assert.Contains(clients.Items.Cast(Of WhichClientCMBItem), Function(c) c.Text.StartsWith("Smith, John"))
        End Using
        ' The current directory is moved to the temp path first, so the delete isn't blocked if
        ' the program left it inside the tax folder.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(tax, True)
    End Sub

    <Fact>
    Public Sub EveryJobUploadedIsListedOnTheStatusTab()
        Services.Start()
        Dim tax = TaxFolder()
        Environment.SetEnvironmentVariable("BELRITEC_TAXDIR", tax)
        Dim folder As String = Nothing
        Dim zipPath = ClientWithZip(folder)
        Using status As New DortemexStatus
            status.Show()
            WaitFor(Function() CType(Field(status, "WhichClientCMB"), ComboBox).Items.Count = 3)
            ' Two jobs sent: each adds its line to the job list (GW.CFG).
            Dim jobs = {"111111111", "222222222"}.Select(Function(ssn) New GWJobToSend With {.encSSN = GWDownload.encryptSSN(ssn),
                .clientName = ssn, .jobType = "0", .ZipFile = zipPath, .downloadFolder = folder}).ToList()
            ' The two jobs use their SSNs as client names, type "0", and share one zip and
            ' download folder. Each job encrypts its SSN with GWDownload.encryptSSN.
            Using upload As New GWUpload(jobs, "gwuser", "gwpass", False)
                upload.Show()
                WaitFor(Function() CType(Field(upload, "CloseBTN"), Button).Text = "&Close")
            End Using
            ' Selecting the status tab is what fills JobsLVW from the job list. The expected 2 is
            ' the two jobs uploaded just above.
            CType(Field(status, "TabControl1"), TabControl).SelectedTab = CType(Field(status, "StatusPAGE"), TabPage)
            Assert.Equal(2, CType(Field(status, "JobsLVW"), ListView).Items.Count)
        End Using
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(tax, True)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub SignInKnowsTheAccountAndRefusesOthers()
        Services.Start()
            ' 12345 is the account written into Config.19 at offset 1226. Status code 0 with a
            ' user ID means the service accepted it, and an unknown account gets a nonzero code.
            Dim known = New GWAuthorize.DorteMexAuthorizeServiceClient().GetGWAuthDataEncoded(12345, "", "XML")
            Assert.Equal(0, known.Status.Code)
            Assert.False(String.IsNullOrEmpty(known.GWAuthData.UserID))
            Dim unknown = New GWAuthorize.DorteMexAuthorizeServiceClient().GetGWAuthDataEncoded(54321, "", "XML")
            Assert.NotEqual(0, unknown.Status.Code)
    End Sub

    <Fact>
    Public Sub SubmittedJobIsListedAndItsResultDownloadsToTheClientFolder()
        Services.Start()
            Dim folder As String = Nothing
            Dim zipPath = ClientWithZip(folder)
            ' GW.CFG is written to the folder set as dbfPath, which is why it is read from this
            ' folder below.
            DortemexStatus.dbfPath = folder
            ' The program joins its paths with backslashes (MONO_IOMAP maps them).
            DortemexStatus.dataPath = folder & "\DT"
            ' The job's download folder must exist before the download writes its results into it.
            Directory.CreateDirectory(Path.Combine(folder, "DorteMex"))
            Dim job As New GWJobToSend With {.encSSN = GWDownload.encryptSSN("123456789"), .clientName = "Smith, John", .jobType = "2",
                .ZipFile = zipPath, .emailAddress = "a@b.example", .downloadFolder = folder & "\DorteMex"}
            Using upload As New GWUpload(New List(Of GWJobToSend) From {job}, "gwuser", "gwpass", False)
                Dim failure As Exception = Nothing
                ' Keeping the worker's error lets the wait end as soon as the upload throws,
                ' instead of running out its 30 seconds. The assertion then reports that
                ' exception.
                AddHandler CType(Field(upload, "BKWorker"), System.ComponentModel.BackgroundWorker).RunWorkerCompleted, Sub(s, e) failure = e.Error
                upload.Show()
                WaitFor(Function() failure IsNot Nothing OrElse CType(Field(upload, "CloseBTN"), Button).Text = "&Close")
                Assert.Null(failure)
                WaitFor(Function() CType(Field(upload, "CloseBTN"), Button).Text = "&Close")
                ' The upload records each job by its encrypted SSN in upper case.
                Assert.Equal({job.encSSN.ToUpper()}, upload.uploaded)
            End Using
            ' The job list (GW.CFG) holds the pending job.
            Dim line = File.ReadAllLines(Path.Combine(folder, "GW.CFG")).Single().Split({"><"}, StringSplitOptions.None)
            ' The fields are split on "><". Field 2 is the status and field 5 the type, and job
            ' type "2" is listed as POPULATE. Fields 0 and 1 are reused as columns 0 and 8 of the
            ' download item.
            Assert.Equal({"Pending", "POPULATE"}, {line(2), line(5)})

            ' A second job for the client is refused as a duplicate.
            Dim again = New Global.DorteMex.DorteMex.PrimaryServicesClient().submitJob(New Global.DorteMex.DorteMex.job With {.clientId = job.encSSN, .type = "ORGANIZE"}, {}, New Global.DorteMex.DorteMex.preferenceTemplate)
            ' The same encrypted SSN is sent again as clientId, and the service answers with error
            ' code 308 rather than accepting a second job.
            Assert.Equal(308, again.errorCode)

            ' Download: the results go to the job's folder, the data file to the import folder.
            Dim item As New ListViewItem({line(0), "Smith, John", "Completed", "", "", "", "", "", line(1)})
            ' GWDownload takes list items shaped like the status tab's rows: column 0 and column 8
            ' from GW.CFG, column 1 the client, and column 2 "Completed".
            Using download As New GWDownload({item}, "gwuser", "gwpass")
                Dim failure As Exception = Nothing
                AddHandler CType(Field(download, "BackgroundWorker1"), System.ComponentModel.BackgroundWorker).RunWorkerCompleted, Sub(s, e) failure = e.Error
                download.Show()
                WaitFor(Function() failure IsNot Nothing OrElse CType(Field(download, "DownloadLBL"), Label).Text = "Download Complete")
                Assert.Null(failure)
            End Using
            Assert.True(File.Exists(Path.Combine(folder, "DorteMex", "W2.pdf")))
            ' The data file is named by the encrypted SSN plus "-2019" and lands in IMPORT under
            ' the folder given as dbfPath.
            Assert.True(File.Exists(Path.Combine(folder, "IMPORT", job.encSSN & "-2019.xml")))
            Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub BatchUploadSendsEveryClientOfTheJobString()
        Services.Start()
        Dim folder As String = Nothing
        Dim zipPath = ClientWithZip(folder)
        DortemexStatus.dbfPath = folder
        DortemexStatus.dataPath = folder
        ' The records DorteMexBatch builds: name|folder|type|zip|jobType| joined by "<".
        Dim jobs = String.Format("Brown, Alice|CLIENTS\B\BROWN, ALICE\DORTEMEX|1|{0}|2| <Green, Bob|CLIENTS\G\GREEN, BOB\DORTEMEX|0|{0}|1| ", zipPath)
        ' This overload takes the whole "<"-joined string, with one record per client. Brown's
        ' record with 1 and 2 is listed as ORGANIZE_TRADES, and Green's with 0 and 1 as ORGANIZE.
        Using upload As New GWUpload(jobs, "gwuser", "gwpass", False)
            upload.Show()
            WaitFor(Function() CType(Field(upload, "CloseBTN"), Button).Text = "&Close")
            ' Batch records carry no SSN, so each upload is recorded by the client's name in upper
            ' case, in the string's order.
            Assert.Equal({"BROWN, ALICE", "GREEN, BOB"}, upload.uploaded)
        End Using
        ' Each job is listed with its type and the client's DorteMex folder under the data path.
        Dim lines = File.ReadAllLines(Path.Combine(folder, "GW.CFG")).Select(Function(l) l.Split({"><"}, StringSplitOptions.None)).ToArray()
        ' The record's relative folder is joined to dataPath with a backslash to give the listed
        ' folder.
        Assert.Equal({folder & "\CLIENTS\B\BROWN, ALICE\DORTEMEX", "ORGANIZE_TRADES"}, {lines(0)(1), lines(0)(5)})
        Assert.Equal("ORGANIZE", lines(1)(5))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ChosenScannerIsKept()
        ' The chooser lists the two names in this semicolon-separated value.
        Environment.SetEnvironmentVariable("EZTWAIN_SOURCES", "Flatbed A;Feeder B")
        Using chooser As New SelectScanner
            chooser.Show()
            Dim scanners = CType(Field(chooser, "ScannersCMB"), ComboBox)
            WaitFor(Function() scanners.Items.Count = 2)
            scanners.SelectedIndex = 1
            CType(Field(chooser, "SelectBTN"), Button).PerformClick()
        End Using
        ' Selecting writes the choice to the current user's registry, and the test leaves it
        ' there. GetValue returns the "" default only if the value is missing.
        Assert.Equal("Feeder B", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\BridaVia\Belritec DDM\Scanners", "Default Scanner", ""))
        ' The next time the chooser preselects it.
        Using chooser As New SelectScanner
            chooser.Show()
            Dim scanners = CType(Field(chooser, "ScannersCMB"), ComboBox)
            WaitFor(Function() scanners.Items.Count = 2)
            ' A new chooser reads the saved name back and shows it as its selection.
            Assert.Equal("Feeder B", scanners.Text)
        End Using
    End Sub
End Class

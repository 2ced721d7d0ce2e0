Imports System.IO
Imports System.Windows.Forms
Imports CyveVan
Imports Xunit

' The documents list's jobs as the menus run them, on the sample folder; Prompts answers the
' prompts and message boxes they open.
Public Class DocumentsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own main window. Prompts
    ''' is created after it and treats the windows already open as seen.
    ''' </summary>
    Private ReadOnly main As FrmMain = LoadMain()
    Private ReadOnly prompts As New Prompts()

    ''' <summary>
    ''' Read from ApplicationState on each use, so it follows the pane the freshly loaded main
    ''' window registered.
    ''' </summary>
    Private ReadOnly Property Top As FrmTopMenu
        Get
            Return ApplicationState.FrmTopMenu
        End Get
    End Property

    ''' <summary>Selects a client of the tree, sets the toolbar and lists its documents folder as the tree's selection does; returns that folder.</summary>
    Private Function OpenFolder(clientStart As String) As String
        ' Picks the first root node whose text starts with the prefix. First throws when no client
        ' matches, which stops the test early.
        main.DdmTree1.SelectedNode = main.DdmTree1.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith(clientStart))
        ' Sets the toolbar for the node before listing, the order the tree's own selection uses.
        ' RefreshListView then fills DdmListView1 with the folder's documents.
        Top.SetToolStripLevel(main.DdmTree1.SelectedNode, True)
        Top.RefreshListView()
        Return main.DdmTree1.getPathFromNode(main.DdmTree1.SelectedNode)
    End Function

    ''' <summary>Selects the listed documents whose names (with extension) are given.</summary>
    Private Sub SelectDocuments(ParamArray names As String())
        For Each row As ListViewItem In Top.DdmListView1.Items
            ' Column 5 holds the document's full path. Each row's Selected is set, so rows not
            ' named are deselected and an earlier selection is cleared.
            row.Selected = names.Contains(Path.GetFileName(row.SubItems(5).Text))
        Next
    End Sub

    Private Function Listed(name As String) As ListViewItem
        ' Gives Nothing when no row has that file name, which tests use to show a document is
        ' gone.
        Return Top.DdmListView1.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) Path.GetFileName(i.SubItems(5).Text) = name)
    End Function

    ''' <summary>Clicks one of a pane's menu items, as the user does: a disabled one does nothing (Mono's PerformClick clicks it anyway).</summary>
    Private Shared Sub Click(owner As Object, name As String)
        Dim target = Item(owner, name)
        If target.Enabled Then target.PerformClick()
    End Sub

    Private Shared Function Item(owner As Object, name As String) As ToolStripItem
        ' Menu items are reached through non-public instance properties. A wrong name gives
        ' Nothing from GetProperty and a NullReferenceException here.
        Return CType(owner.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(owner), ToolStripItem)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the timer, so windows opened by later tests are not answered by this test's
        ' handlers.
        prompts.Dispose()
    End Sub

    <Fact>
    Public Sub OpenNotesTheHistory()
        Environment.SetEnvironmentVariable("DOCUMENT_OPENER", "true")
        Dim folder = OpenFolder("Jones")
        SelectDocuments("Notes.txt")
        Click(Top, "OpenDocumentToolStripMenuItem")
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Notes.dat")), Function(l) l.StartsWith("""Document Opened"""))
        ' Captions only holds windows without a handler, so an empty list means opening showed no
        ' message box.
        Assert.Empty(prompts.Captions)
    End Sub

    <Fact>
    Public Sub ImportCopiesTheFileInWithItsOrigin()
        ' The source lies in the tax folder, outside the client folder, so the history line must
        ' name that outside path.
        Dim source = Path.Combine(main.taxDir, "Receipt.pdf")
        File.WriteAllBytes(source, Scan.BlankPdf(1))
        Dim folder = OpenFolder("Jones")
        prompts.On("Import File", Sub(f) Prompts.ChooseFile(f, source))
        Top.Run_TSB_Import()
        Assert.NotNull(Listed("Receipt.pdf"))
        ' A document's history is a .dat of the same base name with quoted fields, so the line
        ' starts with a quote, then "Imported from " and the source path.
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Receipt.dat")), Function(l) l.StartsWith("""Imported from " & source))
    End Sub

    <Fact>
    Public Sub LinkFileListsAPointerThatLeadsToTheFile()
        Dim target = Path.Combine(main.taxDir, "elsewhere.pdf")
        File.WriteAllBytes(target, Scan.BlankPdf(1))
        Dim folder = OpenFolder("Jones")
        prompts.On("Link File", Sub(f) Prompts.ChooseFile(f, target))
        Click(Top, "TSB_Link_File")
        ' Linking lists a new entry named after the target with .DLF appended, typed "Linked -
        ' pdf".
        Assert.StartsWith("Linked - pdf", Listed("elsewhere.pdf.DLF").SubItems(1).Text)
        ' Held as Object because GetDLFName replaces its argument with the file the link points
        ' at. The test gives it the listed .DLF path and expects the original PDF path back.
        Dim link As Object = Listed("elsewhere.pdf.DLF").SubItems(5).Text
        Top.GetDLFName(link)
        Assert.Equal(target, link)
    End Sub

    <Fact>
    Public Sub CopyToLocationCopiesTheDocumentWithItsHistory()
        Dim target = Directory.CreateDirectory(Path.Combine(main.taxDir, "USB")).FullName
        Dim folder = OpenFolder("Jones")
        ' A history line is added first so the document has a .dat to carry to the new place.
        Top.AddDatInfo(Path.Combine(folder, "Notes.txt"), 0, "Document Opened")
        ' The save dialog gets a file name in the target folder; the copy keeps each document's
        ' own name there, as the target's Notes.txt shows.
        prompts.On("Select Location To Copy Files To:", Sub(f) Prompts.ChooseFile(f, Path.Combine(target, "Original File Name(s) Will Be Used")))
        SelectDocuments("Notes.txt")
        Top.Run_CopyToLocation_LVW()
        ' Same content at the target, plus history on both sides: the copy's .dat says where it
        ' came from, and the source's .dat says where it went.
        Assert.Equal(File.ReadAllText(Path.Combine(folder, "Notes.txt")), File.ReadAllText(Path.Combine(target, "Notes.txt")))
        Assert.Contains(File.ReadAllLines(Path.Combine(target, "Notes.dat")), Function(l) l.StartsWith("""Imported from "))
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Notes.dat")), Function(l) l.StartsWith("""Exported to "))
    End Sub

    <Fact>
    Public Sub RenameTakesTheHistoryAlongAndDeleteRemovesTheDocument()
        Dim folder = OpenFolder("Jones")
        prompts.On("Rename Document", Sub(f) Prompts.TypeIn(f, "Meeting notes"))
        SelectDocuments("Notes.txt")
        Top.Run_RenameDocumentToolStripMenuItem()
        Assert.False(File.Exists(Path.Combine(folder, "Notes.txt")))
        ' The history moves with the rename: it is now under Meeting notes.dat, and its line
        ' quotes the old name.
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Meeting notes.dat")), Function(l) l.StartsWith("""Document Renamed from Notes.txt"""))
        ' The renamed row is selected without a refresh, so the rename must update the list
        ' itself.
        SelectDocuments("Meeting notes.txt")
        Top.Run_DeleteDocumentToolStripMenuItem_Click()
        Assert.False(File.Exists(Path.Combine(folder, "Meeting notes.txt")))
        Assert.Null(Listed("Meeting notes.txt"))
    End Sub

    <Fact>
    Public Sub DeleteAsksForThePasswordOfAProtectedDocumentSelectedAfterAnother()
        Dim folder = OpenFolder("Jones")
        File.WriteAllText(Path.Combine(folder, "Letter.txt"), "Dear Mary")
        ' Refreshed so the new Letter.txt has a row to select.
        Top.RefreshListView()
        SelectDocuments("Notes.txt", "Letter.txt")
        ' The second of the selection (the list keeps the folder's order) is password protected; its prompt is closed unanswered.
        Dim first = Top.DdmListView1.SelectedItems(0).SubItems(5).Text
        Dim second = Top.DdmListView1.SelectedItems(1).SubItems(5).Text
        ' Only the second document is protected. Its password prompt has no handler, so Prompts
        ' closes it unanswered.
        Call New CreateFilePassword(second).SetOldPassword(second, "pw", 0)
        Top.Run_DeleteDocumentToolStripMenuItem_Click()
        ' The closed password window is recorded because no handler answered it. The delete went
        ' on for the first document and kept the second.
        Assert.Contains("Password for " & Path.GetFileName(second), prompts.Captions)
        Assert.True(File.Exists(second))
        Assert.False(File.Exists(first))
    End Sub

    <Fact>
    Public Sub CutAndPasteMovesADocumentAndCopyAndPasteCopiesIt()
        Dim source = OpenFolder("Jones")
        SelectDocuments("Notes.txt")
        Top.Run_TSB_Cut()
        Dim target = OpenFolder("Smith")
        ' Cut and paste works across clients: the file leaves Jones's folder, lands in Smith's,
        ' and its history records the cut.
        Top.Run_TSB_Paste()
        Assert.False(File.Exists(Path.Combine(source, "Notes.txt")))
        Assert.True(File.Exists(Path.Combine(target, "Notes.txt")))
        Assert.Contains(File.ReadAllLines(Path.Combine(target, "Notes.dat")), Function(l) l.StartsWith("""Cut from "))
        SelectDocuments("Notes.txt")
        Top.Run_CopyToClipboardToolStripMenuItem()
        ' Copying from Smith to Acme adds the file to Acme's list while Smith's file stays in
        ' place.
        OpenFolder("Acme")
        Top.Run_TSB_Paste()
        Assert.NotNull(Listed("Notes.txt"))
        Assert.True(File.Exists(Path.Combine(target, "Notes.txt")))
    End Sub

    ''' <summary>Needs the portal API and S3 stand-ins (SFP_API_URL, AWS_ENDPOINT_URL_S3; .ci/run starts both).</summary>
    <Fact>
    Public Sub PasteDownloadsTheFilesCopiedInThePortalGrid()
        ' Uses loopback defaults only when the environment gives no endpoints.
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL_S3")) Then Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:4569")
        Dim url As String = If(Environment.GetEnvironmentVariable("SFP_API_URL"), "http://127.0.0.1:61372/api/")
        ' Upload and download windows get handlers that do nothing, so they are neither closed nor
        ' recorded in Captions.
        prompts.On("Upload to SFP", Sub(f)
                                    End Sub).On("Download from SFP", Sub(f)
                                                                     End Sub)
        ' The portal pane as the main window makes it, signed in as the sample firm's preparer.
        Dim pane As New LanraFen.FrmLanraFen(url, main.Handle, New ApiServices.Models.LoggedInUserModel With {.AccountNumber = 12345}, ApplicationState.DDMFLDRS, main.dataPath, "wc", ApplicationState.TAXYEAR)
        ApplicationState.FrmLanraFen = pane
        QuietPortal()
        Call New FrmSFPInterface().Host(pane)
        ' Tries the firm's saved login first. Only when the pane reports no login does it open the
        ' login page and sign in as the preparer.
        pane.oConnect.ConnectCheckFirmAndLogin(pane, "12345", Nothing)
        If Not pane.oConnect.bPortalLoginStatus Then
            pane.oConnect.ShowSFPLoginPage(True, "")
            pane.oConnect.LoginPage.Login("preparer1", "Secret#1")
        End If
        ' A client portal holding one file, open in the pane's files grid.
        Dim client = "Test " & Guid.NewGuid().ToString("N").Substring(0, 8) & " (1234)"
        ApiServices.ApiOperations.SetBaseApiCall(pane.Handle, url, "12345", pane.oApiGlobals.oUserToken.UserName, "")
        ApiServices.ApiOperations.CreateSFPClientPortalName(New ApiServices.Models.CreateClientPortalModel(pane.oApiGlobals.LoggedInUserFirmID, client, "Tess", "Tester", "1234", "client@test.example", "", "", -1, True))
        Dim portalFolder = Directory.CreateDirectory(Path.Combine(main.taxDir, client)).FullName
        pane.oConnect.ConnectSet(client, pane, "12345", client, portalFolder, portalFolder, False, "", "", "", portalFolder)
        Dim upload = Path.Combine(main.taxDir, "Organizer.pdf")
        File.WriteAllBytes(upload, Scan.BlankPdf(3))
        ' Status 1 is taken as a finished upload. After it the files grid holds Organizer.pdf.
        Assert.Equal(1, pane.frmFiles.UploadFiles(New List(Of String) From {upload}).Status)
        ' Copied in the grid, pasted in the documents list.
        pane.frmFiles.ClipFolders = pane.frmFiles.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, ApiServices.Models.FolderContentModel)).Where(Function(m) m.Name = "Organizer.pdf").Select(Function(m) m.S3Key).ToList()
        Clipboard.Clear()
        Dim folder = OpenFolder("Jones")
        Top.Run_TSB_Paste()
        ' The pasted file must match the uploaded bytes exactly, so the download went through
        ' whole.
        Assert.Equal(File.ReadAllBytes(upload), File.ReadAllBytes(Path.Combine(folder, "Organizer.pdf")))
        Assert.NotNull(Listed("Organizer.pdf"))
        ' Clears the portal pane references in both ApplicationState classes so later tests do not
        ' meet this pane.
        ApplicationState.FrmLanraFen = Nothing
        LanraFen.ApplicationState.frmLanraFen = Nothing
        LanraFen.ApplicationState.frmFiles = Nothing
    End Sub

    <Fact>
    Public Sub PropertiesSaveTheDescriptionAndStatusTheListShows()
        Dim folder = OpenFolder("Jones")
        Dim doc = Path.Combine(folder, "Notes.txt")
        Top.AddDatInfo(doc, 0, "Document Opened")
        ' The properties dialog's handler sets the description, picks the third status entry and
        ' presses OK. That entry shows as "In progress" in column 4.
        prompts.On("Belritec Documents Audit Log", Sub(f)
                           f.Controls.Find("DescRTB", True).Single().Text = "Call notes"
                           CType(f.Controls.Find("StatusCombo", True).Single(), ComboBox).SelectedIndex = 2
                           CType(f.Controls.Find("OKButton", True).Single(), Button).PerformClick()
                       End Sub)
        SelectDocuments("Notes.txt")
        ' Properties lives on the list pane's context menu, not on the top menu.
        Click(ApplicationState.FrmListView, "PropertiesToolStripMenuItem")
        Top.RefreshListView()
        Assert.Equal("Call notes", Listed("Notes.txt").SubItems(3).Text)
        Assert.Equal("In progress", Listed("Notes.txt").SubItems(4).Text)
        ' The history stays below the description line.
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Notes.dat")), Function(l) l.StartsWith("""New File"""))
    End Sub

    <Fact>
    Public Sub AProtectedDocumentKeepsItsPasswordLineWhenListed()
        Dim folder = OpenFolder("Jones")
        Dim pdf = Path.Combine(folder, "Return.pdf")
        File.WriteAllBytes(pdf, Scan.BlankPdf(1))
        Top.AddDatInfo(pdf, 0, "Document Scanned")
        ' Protecting the PDF must rewrite its .dat with the password line.
        Call New TypePassword(pdf, ApplicationState.FileType.PDF).Protect("pw")
        Top.RefreshListView()
        Assert.StartsWith("Encrypted", Listed("Return.pdf").SubItems(1).Text)
        Assert.Equal("Right click and go to Properties to enter Description", Listed("Return.pdf").SubItems(3).Text)
        ' The password line stays first in the .dat, ahead of the scan history, and listing leaves
        ' no *_datFileBackup.dat behind.
        Assert.StartsWith(ApplicationState.filePasswordStartKey, File.ReadAllLines(Path.Combine(folder, "Return.dat"))(0))
        Assert.Empty(Directory.GetFiles(folder, "*_datFileBackup.dat"))
    End Sub

    <Fact>
    Public Sub EmailHandsTheDocumentsToTheMailProgram()
        Dim drop = Path.Combine(main.taxDir, "mail")
        ' NETTOPB_MAILDROP sends mail to a folder as .eml files. Single fails unless exactly one
        ' was written.
        Environment.SetEnvironmentVariable("NETTOPB_MAILDROP", drop)
        Dim folder = OpenFolder("Jones")
        SelectDocuments("Notes.txt")
        Top.Run_AttachToEmailToolStripMenuItem()
        ' The mail-program path attaches the listed document by its full path.
        Assert.Contains("X-Attachment: " & Listed("Notes.txt").SubItems(5).Text, File.ReadAllText(Directory.GetFiles(drop, "*.eml").Single()))
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Notes.dat")), Function(l) l.StartsWith("""Document E-mailed"""))
    End Sub

    <Fact>
    Public Sub EmailBySmtpSendsThroughTheTaxProgramsMail()
        Dim drop = Path.Combine(main.taxDir, "smtp")
        Environment.SetEnvironmentVariable("NETTOPB_MAILDROP", drop)
        ' The "send by SMTP" setting (E-mail Setup).
        Dim settings As Configuration.ApplicationSettingsBase = GetType(FrmTopMenu).Assembly.GetType("CyveVan.My.MySettings").GetProperty("Default", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        settings("emailusesmtp") = True
        Try
            Dim folder = OpenFolder("Jones")
            ' The e-mail form is filled and sent by its handler.
            prompts.On("Contoso Email", Sub(f)
                                            f.Controls.Find("ToTXT", True).Single().Text = "client@example.com"
                                            f.Controls.Find("SubjectTXT", True).Single().Text = "Your notes"
                                            CType(f.Controls.Find("SendBTN", True).Single(), Button).PerformClick()
                                        End Sub)
            SelectDocuments("Notes.txt")
            Top.Run_AttachToEmailToolStripMenuItem()
            Dim mail = File.ReadAllText(Directory.GetFiles(drop, "*.eml").Single())
            Assert.Contains("To: client@example.com", mail)
            ' By SMTP the attachment is named by file name only, unlike the full path in the
            ' mail-program case.
            Assert.Contains("X-Attachment: Notes.txt", mail)
            Assert.Contains(File.ReadAllLines(Path.Combine(folder, "Notes.dat")), Function(l) l.StartsWith("""Document E-mailed"""))
        Finally
            settings("emailusesmtp") = False
        End Try
    End Sub

    <Fact>
    Public Sub NewTextWordAndExcelFilesAreMadeInTheFolder()
        Environment.SetEnvironmentVariable("DOCUMENT_OPENER", "true")
        Dim folder = OpenFolder("Smith")
        ' On returns the same Prompts, so each name prompt's handler is chained by its caption.
        prompts.On("New Text File", Sub(f) Prompts.TypeIn(f, "call")).On("New Word Document", Sub(f) Prompts.TypeIn(f, "letter")).On("New Excel Spreadsheet", Sub(f) Prompts.TypeIn(f, "budget"))
        Click(Top, "NewTextFileToolStripMenuItem")
        Click(Top, "NewWordFileToolStripMenuItem")
        Click(Top, "NewExcelFileToolStripMenuItem")
        ' The typed names come back with upper-case extensions added.
        Assert.True(File.Exists(Path.Combine(folder, "call.TXT")))
        For Each office In {"letter.DOCX", "budget.XLSX"}
            ' DOCX and XLSX files are zip packages, so opening one and finding entries shows a
            ' real Office file was written, not an empty one.
            Using zip = Ionic.Zip.ZipFile.Read(Path.Combine(folder, office))
                Assert.True(zip.Count > 0)
            End Using
            Assert.NotNull(Listed(office))
        Next
    End Sub

    <Fact>
    Public Sub ScanFromTheListAddsAScannedDocumentBesideTheChosenOne()
        Dim folder = OpenFolder("Jones")
        prompts.On("Scan - Scanner Bed", Sub(f)
                                             ' The scan dialog's first text box takes the document
                                             ' name, and &Scan starts the scan.
                                             f.Controls.OfType(Of TextBox).First().Text = "W-2"
                                             f.Controls.OfType(Of Button).First(Function(b) b.Text = "&Scan").PerformClick()
                                         End Sub)
        SelectDocuments("Notes.txt")
        ' The Scan menu's first drop-down item opens the scanner bed dialog.
        CType(Item(ApplicationState.FrmListView, "ScanToolStripMenuItem"), ToolStripMenuItem).DropDownItems(0).PerformClick()
        Assert.NotNull(Listed("W-2.pdf"))
        Assert.Contains(File.ReadAllLines(Path.Combine(folder, "W-2.dat")), Function(l) l.StartsWith("""Document Scanned"""))
        ' The new document must also join the search list, not only the folder.
        Assert.Contains(ApplicationState.DirectorySearchList, Function(d) d.FileName = "W-2.pdf")
    End Sub

    <Fact>
    Public Sub SignHandsThePdfToTheSigningProgramAndNotesOnlyASignedOne()
        Dim folder = OpenFolder("Jones")
        File.WriteAllBytes(Path.Combine(folder, "8879.pdf"), Scan.BlankPdf(1))
        Top.RefreshListView()
        SelectDocuments("8879.pdf")
        ' The signing program (008) beside the tests, as beside the program: the setting SignProgram, added
        ' to the test host's loaded configuration (Mono's); the pad is the stand-in's.
        Const hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
        ' Reaches ConfigurationManager's non-public configuration system and its loaded
        ' Configuration. SignProgram is added to AppSettings in memory only and removed in
        ' Finally.
        Dim system = GetType(Configuration.ConfigurationManager).GetProperty("ConfigurationSystem", hidden).GetValue(Nothing)
        Dim settings = CType(system.GetType().GetProperty("Configuration", hidden).GetValue(system), Configuration.Configuration).AppSettings.Settings
        settings.Add("SignProgram", Path.Combine(Path.GetDirectoryName(GetType(DocumentsTests).Assembly.Location), "WelraRio.exe"))
        Environment.SetEnvironmentVariable("STANDIN_SIGNATURE_PAD", "TopazCOM3")
        ' The user sees the form in the signing program, then ends it unsigned.
        Dim opened As Boolean
        ' Polls for up to 60 half-second tries for a visible window titled with the PDF's name.
        ' opened records whether the signing program showed it.
        Dim user = Threading.Tasks.Task.Run(Sub()
                                                 For i = 1 To 60
                                                     opened = XDoTool("search --onlyvisible --name ""Signature Stamp - 8879.pdf""") <> ""
                                                     If opened Then Exit For
                                                     Threading.Thread.Sleep(500)
                                                 Next
                                             End Sub)
        Dim signer = Path.Combine(main.taxDir, "sign.sh")
        Dim history = Path.Combine(folder, "8879.dat")
        ' As in the program, the window's thread ends the click once the signing program has ended; the list is
        ' then shown again.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Try
            Click(Top, "TSB_Sign")
            WaitFor(Function() user.IsCompleted)
            Assert.True(opened)
            ' Meanwhile the user chooses another client, then this one and the PDF again: Sign stays off.
            OpenFolder("Smith")
            OpenFolder("Jones")
            SelectDocuments("8879.pdf")
            ' While the first signing program still runs, Sign stays off even after the document
            ' is chosen again. Click then does nothing.
            Assert.False(Item(Top, "TSB_Sign").Enabled)
            Click(Top, "TSB_Sign")
            Dim signers As String
            ' pgrep -fc counts the processes whose full command line matches, so "1" shows only
            ' the first click started one. pkill then ends it unsigned.
            Using count As Process = Process.Start(New ProcessStartInfo("pgrep", "-fc ""WelraRio.exe CyveVan""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                signers = count.StandardOutput.ReadToEnd().Trim()
            End Using
            Process.Start("pkill", "-f ""WelraRio.exe CyveVan""").WaitForExit()
            Assert.Equal("1", signers)
            ' Clearing the list and waiting for the row shows the list is filled again once the
            ' signing program has ended.
            Top.DdmListView1.Items.Clear()
            WaitFor(Function() Listed("8879.pdf") IsNot Nothing)
            ' An unsigned end must add no "Document Signed" line.
            Assert.False(File.Exists(history) AndAlso File.ReadAllText(history).Contains("""Document Signed"""))
            ' A signing program that saves the signed PDF over the chosen one.
            File.WriteAllText(signer, "#!/bin/sh" & vbLf & "echo '%signed' >> ""$2""" & vbLf)
            Process.Start("chmod", "+x " & signer).WaitForExit()
            ' Changed in place in the same in-memory AppSettings collection.
            settings("SignProgram").Value = signer
            SelectDocuments("8879.pdf")
            Click(Top, "TSB_Sign")
            Top.DdmListView1.Items.Clear()
            WaitFor(Function() Listed("8879.pdf") IsNot Nothing)
        Finally
            settings.Remove("SignProgram")
        End Try
        ' Only the run that changed the PDF notes a signature.
        Assert.Contains(File.ReadAllLines(history), Function(l) l.StartsWith("""Document Signed"""))
        Assert.Empty(prompts.Captions)
    End Sub

    <Fact>
    Public Sub MergeReportsThePdfLibrarysLockedLicence()
        Dim folder = OpenFolder("Jones")
        Dim first = Path.Combine(folder, "a.pdf")
        File.WriteAllBytes(first, Scan.BlankPdf(1))
        File.WriteAllBytes(Path.Combine(folder, "b.pdf"), Scan.BlankPdf(2))
        ' The merge returns 0, shows the single "Invalid Selection" message and writes no merged
        ' a2.PDF.
        Assert.Equal(0, Top.PDFMergeFiles(first, Path.Combine(folder, "b.pdf")))
        Assert.Equal({"Invalid Selection"}, prompts.Captions)
        Assert.False(File.Exists(Path.Combine(folder, "a2.PDF")))
    End Sub
End Class

''' <summary>
''' Answers the windows a job opens while a test runs: a handler named for the window's caption acts
''' on it; any other new window (a message box) is closed. Captions lists every window met.
''' </summary>
Public NotInheritable Class Prompts
    Implements IDisposable

    ''' <summary>
    ''' A WinForms timer ticks on the window thread, so Answer runs whenever the test pumps
    ''' messages.
    ''' </summary>
    Private ReadOnly timer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Holds each form already met, or open when Prompts started, so each window is acted on at
    ''' most once.
    ''' </summary>
    Private ReadOnly seen As New HashSet(Of Form)
    ''' <summary>
    ''' Keyed by exact caption. On replaces an earlier handler for the same caption and returns Me
    ''' for chaining.
    ''' </summary>
    Private ReadOnly handlers As New Dictionary(Of String, Action(Of Form))
    Public ReadOnly Captions As New List(Of String)

    Public Sub New()
        ' Marks the windows already open as seen, so the main window and its panes are never
        ' closed.
        For Each form As Form In Application.OpenForms
            seen.Add(form)
        Next
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Public Function [On](caption As String, handler As Action(Of Form)) As Prompts
        handlers(caption) = handler
        Return Me
    End Function

    Private Shared Function All(parent As Control) As IEnumerable(Of Control)
        ' Flattens the control tree depth first, each parent before its children, so controls
        ' nested in panels are found.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(All(c)))
    End Function

    ''' <summary>Types text into a prompt (an InputBox) and presses OK.</summary>
    Public Shared Sub TypeIn(form As Form, text As String)
        All(form).OfType(Of TextBox).First().Text = text
        All(form).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
    End Sub

    ''' <summary>Picks a file in an open dialog (its folder first, then its name) or names one in a save dialog.</summary>
    Public Shared Sub ChooseFile(form As Form, file As String)
        ' The name box is a ComboBox of exactly that type, not a subclass, with DropDown style.
        ' The accept button reads Open or Save once & is removed.
        Dim name As ComboBox = All(form).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        Dim accept As Button = All(form).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save")
        ' In an open dialog, typing the folder and pressing Open moves there. The bare name is
        ' then typed, and the click below opens it. A save dialog takes the full path at once.
        If accept.Text.Replace("&", "") = "Open" Then
            name.Text = Path.GetDirectoryName(file)
            accept.PerformClick()
            name.Text = Path.GetFileName(file)
        Else
            name.Text = file
        End If
        accept.PerformClick()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        ' Works on a copy because actions and closes can change OpenForms during the loop.
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Skips windows already met, hidden ones and docked panes, which belong to the main
            ' window.
            If seen.Contains(form) OrElse Not form.Visible OrElse TypeOf form Is WeifenLuo.WinFormsUI.Docking.DockContent Then Continue For
            seen.Add(form)
            ' Only unhandled windows are recorded, so Captions lists the unexpected ones.
            If Not handlers.ContainsKey(form.Text) Then Captions.Add(form.Text)
            Dim act As Action(Of Form) = If(handlers.ContainsKey(form.Text), handlers(form.Text), Sub(f) f.Close())
            ' target fixes this iteration's form for the posted action.
            Dim target As Form = form
            ' Acted on after this tick, so a window the action opens is answered too.
            form.BeginInvoke(CType(Sub() act(target), MethodInvoker))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops further ticks. Actions already posted with BeginInvoke still run.
        timer.Stop()
        timer.Dispose()
    End Sub
End Class

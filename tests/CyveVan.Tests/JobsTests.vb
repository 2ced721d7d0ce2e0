Imports System.IO
Imports System.Windows.Forms
Imports CyveVan
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The documents manager's jobs, through its own code as the program joins it, on the sample folder.
Public Class JobsTests

    <Fact>
    Public Sub StartReadsTheSetupAndFillsTheClientTreeFromTheNameIndex()
        Dim main = LoadMain()
        Assert.Equal("2024", ApplicationState.TAXYEAR)
        Assert.Equal(ApplicationState.WhichDDM.WorkingCabinet, ApplicationState.SelectedDDM)
        Assert.Equal("12345", main.acctNum)
        ' The root texts are sorted so the check does not depend on the order in which the index
        ' lists clients.
        Dim names = main.DdmTree1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray()
        Assert.Equal({"Acme Corporation (3333)", "Jones, Mary (4321)", "Smith, John (6789)"}, names)
        ' The same index feeds the search lists.
        ApplicationState.ClientList.Clear()
        ' ClientList is shared state, so it is emptied first, and the count of three then comes
        ' only from this read of the index.
        main.LoadSearchList()
        Assert.Equal(3, ApplicationState.ClientList.Count)
        ' Trim is needed because the index's fields are fixed-width and padded with spaces.
        Assert.Contains(ApplicationState.ClientList, Function(c) c.ClientEmail.Trim() = "office@acme.example" AndAlso c.ClientTypeReturn = ClientTypeReturn.Type_1120_C)
    End Sub

    <Fact>
    Public Sub NameIndexTypeLetterEIsReadAsAnEstateReturn()
        Dim main = LoadMain()
        ' One more index record (name, type letter, ID number, e-mail, unused) for an estate return.
        Dim record = "Estate of Lee".PadRight(50) & "E"
        ' The record is appended in ASCII, one byte per character: a 50-character name plus the
        ' type letter, a 4-byte number, a 50-character e-mail and 22 spaces, 127 bytes in all.
        ' Char arrays are written because BinaryWriter.Write(String) would add a length prefix.
        Using index As New BinaryWriter(File.Open(Path.Combine(main.taxDir, "BELRITEC24", "DBF", "name24.ndx"), FileMode.Append), Text.Encoding.ASCII)
            index.Write(record.ToCharArray())
            ' CUInt picks the UInt32 overload, which writes four little-endian bytes.
            index.Write(CUInt(555443333))
            index.Write("estate@example.com".PadRight(50).ToCharArray())
            index.Write(New String(" "c, 22).ToCharArray())
        End Using
        ApplicationState.ClientList.Clear()
        main.LoadSearchList()
        ' The appended record must come back from the index as an estate return.
        Assert.Equal(ClientTypeReturn.Type_706_F, ApplicationState.ClientList.Single(Function(c) c.ClientName.Trim() = "Estate of Lee").ClientTypeReturn)
    End Sub

    <Fact>
    Public Sub ASecondStartHandsItsArgumentsToTheFirst()
        Dim received As String() = Nothing
        ' PortFile is shared, so it is pointed into a fresh copy where no other running instance's
        ' file can be found, then restored after the hand-over.
        Dim defaultPortFile = SingleInstanceListener.PortFile
        SingleInstanceListener.PortFile = Path.Combine(CopySample(), "CyveVan.instance")
        Dim first As New SingleInstanceListener()
        Assert.True(first.IsFirstInstance)
        Dim done As New Threading.ManualResetEvent(False)
        ' The handler keeps only the first hand-over it sees and signals the wait on every one.
        AddHandler first.StartUpNextInstance, Sub(s, e)
                                                   ' Only the first hand-over counts (the test host starts others).
                                                   If received Is Nothing Then received = e.CommandLine.ToArray()
                                                   done.Set()
                                               End Sub
        ' This returns True when the first instance was reached, and "x y" checks that an argument
        ' holding a space arrives as one element.
        Assert.True(SingleInstanceListener.SendToFirstInstance({"123456789", "x y"}))
        ' The first start raises it on its windows' thread when it has one: pump that thread meanwhile.
        Dim deadline = Date.Now.AddSeconds(5)
        ' Waiting in 20 ms slices lets DoEvents pump this thread's messages, on which the event
        ' may be raised, and the loop gives up after five seconds.
        Do Until done.WaitOne(20) OrElse Date.Now > deadline
            Application.DoEvents()
        Loop
        ' WaitOne(0) tells a raised event apart from the deadline running out.
        Assert.True(done.WaitOne(0))
        Assert.Equal({"123456789", "x y"}, received)
        SingleInstanceListener.PortFile = defaultPortFile
        ' The first start then shows that client.
        Dim main = LoadMain()
        ' The first handed-over argument, an ID number, selects that client's node.
        main.OpenClient(received(0))
        Assert.Equal("Smith, John (6789)", main.DdmTree1.SelectedNode.Text)
    End Sub

    <Fact>
    Public Sub NewClientGetsTheCustomFolderTemplate()
        Dim main = LoadMain()
        Dim archive = main.extPath
        ' The client folder goes under CLIENTS by the name's first letter and gets the template's
        ' year and Correspondence subfolders.
        Dim folder = FrmTopMenu.AddClient(archive, "Baker, Tom")
        Assert.True(Directory.Exists(Path.Combine(archive, "CLIENTS", "B", "Baker, Tom", "2024", "Returns")))
        Assert.True(Directory.Exists(Path.Combine(archive, "CLIENTS", "B", "Baker, Tom", "Correspondence")))
        ' Adding the same client a second time makes nothing and returns an empty string.
        Assert.Equal("", FrmTopMenu.AddClient(archive, "Baker, Tom"))
    End Sub

    <Fact>
    Public Sub DocumentHistoryStatusAndMoveKeepTheDatFile()
        Dim main = LoadMain()
        Dim folder = Path.Combine(main.WCDataPath, "1", "C996EDA3", "documents")
        Dim doc = Path.Combine(folder, "Notes.txt")
        ' The history is kept in a .dat beside the document with the same base name. Its first
        ' line is a header that starts with "Description" and, after the second call, ends with
        ' the status "3", while the first call adds a "Document Opened" line.
        ApplicationState.FrmTopMenu.AddDatInfo(doc, 0, "Document Opened")
        ApplicationState.FrmTopMenu.AddDatInfo(doc, 2, "3")
        Dim dat = File.ReadAllLines(Path.ChangeExtension(doc, "dat"))
        Assert.StartsWith("""Description""", dat(0))
        Assert.EndsWith(",""3""", dat(0))
        Assert.Contains(dat, Function(l) l.StartsWith("""Document Opened"""))
        ' Moved to another folder, the document takes its history along and notes the move.
        Dim target = Path.Combine(folder, "..", "..", "..", "..", "ARCHIVE")
        ' One file is transferred, the original is gone afterwards, and its .dat at the target
        ' gains a "Document Moved" line.
        Assert.Equal(1, DragDropDDM.TransferFiles(New Specialized.StringCollection From {doc}, target, True))
        Assert.False(File.Exists(doc))
        Assert.Contains(File.ReadAllLines(Path.Combine(target, "Notes.dat")), Function(l) l.StartsWith("""Document Moved"""))
    End Sub

    <Fact>
    Public Sub PasswordProtectionLocksThePdfAndAsksForThePassword()
        Dim main = LoadMain()
        Dim pdf = Path.Combine(main.WCDataPath, "scan.pdf")
        ' A return of 0 means the scan was written to the given path.
        Assert.Equal(0L, New Scan().StartScan(2, pdf, False))
        Assert.False(TypePassword.hasPassword(pdf, ApplicationState.FileType.PDF))
        Using dlg As New TypePassword(pdf, ApplicationState.FileType.PDF)
            ' Protect sets the password on the PDF itself, which hasPassword then reports.
            dlg.Protect("s3cret")
        End Using
        Assert.True(TypePassword.hasPassword(pdf, ApplicationState.FileType.PDF))
        ' The first line of the document's .dat is handed to the password prompt.
        Dim line = File.ReadAllLines(Path.ChangeExtension(pdf, "dat"))(0)
        Using ask As New EnterFilePassword(pdf, line)
            Assert.False(ask.TryPassword("wrong"))
            Assert.True(ask.TryPassword("s3cret"))
            ' Once the right password is given, GetResult returns 0.
            Assert.Equal(0, ask.GetResult())
        End Using
        Using ask As New EnterFilePassword(pdf, line)
            ask.TryPassword("a") : ask.TryPassword("b") : ask.TryPassword("c")
            ' Three wrong tries in a row give a result of 2.
            Assert.Equal(2, ask.GetResult())
        End Using
        ' Given the password, the protection comes off again.
        Call New TypePassword(pdf, ApplicationState.FileType.PDF).SetPDFPwd(pdf, "", "s3cret")
        Assert.False(TypePassword.hasPassword(pdf, ApplicationState.FileType.PDF))
    End Sub

    <Fact>
    Public Sub ScanWritesOnePagePerSideIntoTheFolder()
        Dim main = LoadMain()
        Dim pdf = Path.Combine(main.WCDataPath, "duplex.pdf")
        Using scanner As New Scan()
            ' The duplex scan of 3 gives six pages, one per side, and sScanFileName keeps the bare
            ' file name without its folder.
            Assert.Equal(0L, scanner.StartScan(3, pdf, True))
            Assert.Equal(Path.GetFileName(pdf), scanner.sScanFileName)
        End Using
        Dim reader As New iTextSharp.text.pdf.PdfReader(pdf)
        Assert.Equal(6, reader.NumberOfPages)
        ' Closing the reader releases its hold on the file.
        reader.Close()
    End Sub

    <Fact>
    Public Sub BackupCopiesTheFolderAndKeepsFilesTheUserDoesNotOverwrite()
        Dim main = LoadMain()
        Dim tree = main.DdmTree1
        tree.SelectedNode = tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith("Smith"))
        Dim target = Path.Combine(main.taxDir, "BACKUP")
        Using backup As New Backup(tree.SelectedNode.FullPath)
            ' RunBackup returns the number of files copied, here 1 for the selected client's
            ' folder.
            Assert.Equal(1, backup.RunBackup(target))
            Dim copy = Path.Combine(target, "Smith, John (6789)", "2024", "Engagement letter.txt")
            Assert.True(File.Exists(copy))
            File.WriteAllText(copy, "kept")
            ' Answering No for each existing file copies nothing, so the edited copy keeps its
            ' text.
            backup.AskOverwrite = Function(f) BackupOverwrite.OverwriteResult.No
            Assert.Equal(0, backup.RunBackup(target))
            Assert.Equal("kept", File.ReadAllText(copy))
            ' YesToAll overwrites the copy again from the source.
            backup.AskOverwrite = Function(f) BackupOverwrite.OverwriteResult.YesToAll
            Assert.Equal(1, backup.RunBackup(target))
            Assert.StartsWith("Engagement letter", File.ReadAllText(copy))
        End Using
    End Sub

    <Fact>
    Public Sub EmailWithAttachmentsGoesThroughTheTaxProgramsMail()
        Dim drop = Path.Combine(Path.GetTempPath(), "cyvevan-mail-" & Guid.NewGuid().ToString("N"))
        ' The mail is written as an .eml file into the folder this variable names, and the checks
        ' read it back from there.
        Environment.SetEnvironmentVariable("NETTOPB_MAILDROP", drop)
        Dim attachment = Path.Combine(CopySample(), "DDM", "DOCSTAT.CFG")
        Dim err = "    "
        ' Attachments are passed as a list ending in "|", and a result of 0 means the mail was
        ' sent.
        Dim result = ApplicationState.SendBelritecEmailAttachments("SU", "PREP", attachment & "|", 1, "client@example.com", "", "Your documents", "See attached.", err, 0)
        Assert.Equal(0, result)
        Dim mail = File.ReadAllText(Directory.GetFiles(drop, "*.eml").Single())
        Assert.Contains("To: client@example.com", mail)
        Assert.Contains("X-Attachment: DOCSTAT.CFG", mail)
        ' An attachment that does not exist gives a result of 1.
        Assert.Equal(1, ApplicationState.SendBelritecEmailAttachments("SU", "PREP", "/no/such/file|", 1, "client@example.com", "", "s", "t", err, 0))
    End Sub
End Class

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CyveVan
Imports WeifenLuo.WinFormsUI.Docking
Imports Xunit

' The cabinet tree, the views, the portal items and the setup jobs of the top menu, run through its
' own handlers on the sample folder; the program's input boxes and messages are answered as a user would.
Public Class TreeViewsSetupTests

    Public Sub New()
        ' The portal stand-in (the program reads it from its .config, which the test host lacks).
        If Environment.GetEnvironmentVariable("SFP_API_URL") Is Nothing Then Environment.SetEnvironmentVariable("SFP_API_URL", "http://127.0.0.1:61372/api/")
    End Sub

    Private Shared Function Field(form As Object, name As String) As Object
        Dim t As Type = form.GetType()
        Do
            For Each n In {"_" & name, name}
                Dim f = t.GetField(n, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                If f IsNot Nothing Then Return f.GetValue(form)
            Next
            t = t.BaseType
        Loop
    End Function

    Private Shared Sub Click(name As String)
        DirectCast(Field(ApplicationState.FrmTopMenu, name), ToolStripItem).PerformClick()
        QuietPortal()
    End Sub

    ''' <summary>
    ''' Answers the dialogs the program opens (on any thread) until disposed: the first with a text box gets
    ''' the next of texts typed in; each is closed with its first button. What they said is kept in Shown.
    ''' </summary>
    Private Class Answering
        Implements IDisposable
        Public ReadOnly Shown As New List(Of String)
        Private ReadOnly texts As Queue(Of String)
        Private ReadOnly timer As New Threading.Timer(AddressOf Tick)

        Public Sub New(ParamArray texts As String())
            Me.texts = New Queue(Of String)(texts)
            timer.Change(100, 100)
        End Sub

        Private Sub Tick(state As Object)
            Dim dlg = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
            If dlg Is Nothing Then Exit Sub
            ' A dialog closing meanwhile, or this helper disposed, ends the tick quietly.
            Try
                timer.Change(-1, -1)
                dlg.Invoke(Sub()
                           Dim all = Descendants(dlg).ToList()
                           SyncLock Shown
                               ' A message box draws its text: it is read from the dialog's own fields.
                               Dim own = dlg.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).Where(Function(f) f.FieldType Is GetType(String))
                               Shown.Add(String.Join(" ", all.OfType(Of Label).Select(Function(l) l.Text).Concat(own.Select(Function(f) CStr(f.GetValue(dlg))))))
                           End SyncLock
                           Dim box = all.OfType(Of TextBox).FirstOrDefault()
                           If box IsNot Nothing AndAlso texts.Count > 0 Then box.Text = texts.Dequeue()
                           Dim ok = all.OfType(Of Button).FirstOrDefault()
                           If ok IsNot Nothing Then ok.PerformClick() Else dlg.Close()
                       End Sub)
                timer.Change(100, 100)
            Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
        End Sub
    End Class

    Private Shared Iterator Function Descendants(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each d In Descendants(child)
                Yield d
            Next
        Next
    End Function

    ''' <summary>Waits for the search list that a view's start reads in the background.</summary>
    Private Shared Sub WaitForSearchList()
        WaitFor(Function() Not ApplicationState.FrmMain.BGWorkerGetDirs.IsBusy)
    End Sub

    Private Shared Function RootTexts(tree As TreeView) As String()
        Return tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub ArchiveViewAndBackSwitchTheCabinetShown()
        Dim main = LoadMain()
        Click("ViewArchive")
        Assert.Equal(ApplicationState.WhichDDM.ArchiveCabinet, ApplicationState.SelectedDDM)
        Assert.Equal({"CLIENTS"}, RootTexts(main.DdmTree1))
        Assert.Equal("Archive Cabinet", ApplicationState.FrmTreeView.Text)
        Click("ViewWorkingCabinet")
        Assert.Equal(ApplicationState.WhichDDM.WorkingCabinet, ApplicationState.SelectedDDM)
        Assert.Equal(3, main.DdmTree1.Nodes.Count)
    End Sub

    <Fact>
    Public Sub NewCabinetDrawerAndFolderAreMadeWhereChosen()
        Dim main = LoadMain()
        Click("ViewArchive")
        WaitForSearchList()
        Dim tree = main.DdmTree1
        Assert.NotEqual(IntPtr.Zero, tree.Handle)
        Using New Answering("Estates", "Trusts", "Docs")
            Click("TSB_New_Cabinet")
            Click("TSB_New_Drawer")
            Click("TSB_New_Folder")
        End Using
        Assert.True(Directory.Exists(Path.Combine(main.extPath, "Estates", "Trusts", "Docs")))
        Assert.Equal("Estates\Trusts\Docs", tree.SelectedNode.FullPath)
        ' The search lists each new folder once, as itself.
        Assert.Equal({"Estates", "Estates\Trusts", "Estates\Trusts\Docs"}, ApplicationState.DirectorySearchList.Select(Function(d) d.BuildDirectory).Where(Function(b) b.StartsWith("Estates")).ToArray())
        ' A name already in the cabinet is refused and chosen instead.
        Dim answers As New Answering("CLIENTS")
        Using answers
            Click("TSB_New_Cabinet")
        End Using
        Assert.Contains(answers.Shown, Function(s) s.Contains("already exists"))
        Assert.Equal("CLIENTS", tree.SelectedNode.FullPath)
        Click("ViewWorkingCabinet")
    End Sub

    <Fact>
    Public Sub ArchiveSearchHitShowsItsFolderInTheTree()
        Dim main = LoadMain()
        Click("ViewArchive")
        WaitForSearchList()
        Dim search = ApplicationState.FrmSearchArchive
        search.Search("brown")
        Dim hits As TreeView = Field(search, "SearchTree1")
        Assert.NotEqual(IntPtr.Zero, hits.Handle)
        hits.SelectedNode = hits.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.EndsWith("Brown, Alice"))
        Assert.Equal("CLIENTS\B\Brown, Alice", main.DdmTree1.SelectedNode.FullPath)
        ' Searching again refills the list and opens none of its folders.
        search.Search("b")
        Assert.Equal("CLIENTS\B\Brown, Alice", main.DdmTree1.SelectedNode.FullPath)
        Click("ViewWorkingCabinet")
    End Sub

    <Fact>
    Public Sub AddClientListsTheNewClientOnceInTheSearch()
        LoadMain()
        Click("ViewArchive")
        Using New Answering("Green, Bob")
            Click("AddClientBTN")
        End Using
        Assert.Single(ApplicationState.DirectorySearchList, Function(d) d.FileName = "Green, Bob")
        Click("ViewWorkingCabinet")
    End Sub

    <Fact>
    Public Sub RefreshFullTreeShowsFoldersMadeOutsideTheManager()
        Dim main = LoadMain()
        Click("ViewArchive")
        Directory.CreateDirectory(Path.Combine(main.extPath, "Payroll"))
        Assert.DoesNotContain("Payroll", RootTexts(main.DdmTree1))
        Click("RefreshFullTreeToolStripMenuItem")
        Assert.Contains("Payroll", RootTexts(main.DdmTree1))
        Click("ViewWorkingCabinet")
    End Sub

    <Fact>
    Public Sub CustomFoldersAreAddedToEveryClient()
        Dim main = LoadMain()
        main.MySyncContext = New WindowsFormsSynchronizationContext()
        Dim answers As New Answering()
        Using answers
            Call New CustomFolders().BuildAllDirectory(main.dataPath)
            Dim deadline = Date.Now.AddSeconds(20)
            Do While answers.Shown.Count = 0 AndAlso Date.Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        End Using
        Assert.Contains(answers.Shown, Function(s) s.Contains("custom folders have been added"))
        For Each client In Directory.GetDirectories(main.WCDataPath, "*", SearchOption.TopDirectoryOnly).SelectMany(Function(d) Directory.GetDirectories(d))
            Assert.True(Directory.Exists(Path.Combine(client, "documents", "2024", "Returns")), client)
            Assert.True(Directory.Exists(Path.Combine(client, "documents", "Correspondence")), client)
        Next
    End Sub

    <Fact>
    Public Sub OtherViewsDockThePanesAsNamed()
        Dim main = LoadMain()
        Dim portal As DockContent = ApplicationState.DockPanel1.Contents.OfType(Of FrmSFPInterface).Single()
        Click("TVVerticalToolStripMenuItem")
        Assert.Equal(DockState.DockLeft, ApplicationState.FrmTreeView.DockState)
        Assert.Equal(DockState.DockRight, portal.DockState)
        Click("TVHorizontalToolStripMenuItem")
        Assert.Equal(DockState.DockBottom, portal.DockState)
        Click("TVTabOnlyToolStripMenuItem")
        Assert.Equal(DockState.Document, ApplicationState.FrmTreeView.DockState)
        Assert.Equal(DockState.Document, portal.DockState)
        Assert.Equal(DockState.Document, ApplicationState.FrmListView.DockState)
    End Sub

    <Fact>
    Public Sub ArchiveButtonOffersTheWorkingCabinetClients()
        Dim main = LoadMain()
        main.OpenClient("123456789")
        Click("ARCHIVERBTN")
        Dim archive = Application.OpenForms.OfType(Of DDMARCV.DDMARCV).Last()
        Dim clients As TreeView = Field(archive, "ClientTVW")
        Assert.Equal({"Acme Corporation (3333)", "Jones, Mary (4321)", "Smith, John (6789)"}, RootTexts(clients))
        Assert.Equal("Smith, John (6789)", clients.SelectedNode.Text)
        archive.Close()
    End Sub

    <Fact>
    Public Sub PortalPaneOpensOnItsLoginOrClientPageAndSettings()
        Dim main = LoadMain()
        main.IntializeSFPView()
        QuietPortal()
        Dim pane = ApplicationState.FrmLanraFen
        Assert.NotNull(pane)
        Assert.True(pane.oConnect.bFirmHasSFPAccount)
        If Not pane.oConnect.bPortalLoginStatus Then
            Assert.NotNull(pane.oConnect.LoginPage)
            ' Signed out, Setup > SFP Settings shows the login page; signed in, it opens the settings window (030).
            Click("SFPSetupOptionsToolStripMenuItem")
            Assert.Empty(Application.OpenForms.OfType(Of CalneLix.CalneLix)())
            pane.oConnect.LoginPage.Login("preparer1", "Secret#1")
        End If
        Click("SFPSetupOptionsToolStripMenuItem")
        Dim settings = Application.OpenForms.OfType(Of CalneLix.CalneLix).Last()
        settings.Close()
    End Sub

    <Fact>
    Public Sub RefreshSSOCredentialsTakesTheSessionAfreshOrShowsTheLoginPage()
        Dim main = LoadMain()
        main.IntializeSFPView()
        QuietPortal()
        Dim pane = ApplicationState.FrmLanraFen
        If Not pane.oConnect.bPortalLoginStatus Then pane.oConnect.LoginPage.Login("preparer1", "Secret#1")
        ' Signed in again elsewhere: the refresh takes that session's token from the portal.
        ApiServices.ApiOperations.SetBaseApiCall(pane.Handle, pane.BaseApiUrl, pane.oConnect.AccountNumber, "preparer1", pane.oConnect.loggedInPreparer)
        Dim code As String = ""
        Dim session = ApiServices.ApiOperations.AuthenticateUser("preparer1", "Secret#1", code)
        Click("RefreshSSOCredentialsToolStripMenuItem")
        Assert.True(pane.oConnect.bPortalLoginStatus)
        Assert.Equal(session.oUserToken.token, pane.oApiGlobals.oUserToken.token)
        ' The portal forgets it: the login page. Signed out, the same.
        ApiServices.ApiOperations.RemoveDDMPreparer(pane.oConnect.loggedInPreparer)
        Dim shown = pane.oConnect.LoginPage
        Click("RefreshSSOCredentialsToolStripMenuItem")
        Assert.False(pane.oConnect.bPortalLoginStatus)
        Assert.NotSame(shown, pane.oConnect.LoginPage)
        shown = pane.oConnect.LoginPage
        Click("RefreshSSOCredentialsToolStripMenuItem")
        Assert.NotSame(shown, pane.oConnect.LoginPage)
    End Sub

    <Fact>
    Public Sub SetupOptionsKeepTheDorteMexLogin()
        LoadMain()
        ApplicationState.DMSSetup = Path.Combine(ApplicationState.exeDir, "DMSSetup.INI")
        Using options As New SetupOptions()
            options.Show()
            DirectCast(Field(options, "AcctTXT"), TextBox).Text = "12345"
            DirectCast(Field(options, "PwdTXT"), TextBox).Text = "pa ss"
            DirectCast(Field(options, "OKBTN"), Button).PerformClick()
        End Using
        Assert.Contains("ACCT=12345", File.ReadAllText(Path.Combine(ApplicationState.exeDir, "PatchManager.INI")))
        Assert.DoesNotContain("pa ss", File.ReadAllText(Path.Combine(ApplicationState.exeDir, "PatchManager.INI")))
        Using again As New SetupOptions()
            again.Show()
            Assert.Equal("12345", DirectCast(Field(again, "AcctTXT"), TextBox).Text)
            Assert.Equal("pa ss", DirectCast(Field(again, "PwdTXT"), TextBox).Text)
        End Using
    End Sub

    <Fact>
    Public Sub EmailSetupChoosesTheTaxProgramsMail()
        Dim settings = GetType(EmailSetup).Assembly.GetType("CyveVan.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim before As Boolean = settings.emailusesmtp
        Using setup As New EmailSetup()
            setup.Show()
            DirectCast(Field(setup, "SMTPCHK"), CheckBox).Checked = Not before
            DirectCast(Field(setup, "SaveBTN"), Button).PerformClick()
        End Using
        Assert.Equal(Not before, CBool(settings.emailusesmtp))
        settings.emailusesmtp = before
    End Sub

    <Fact>
    Public Sub UpdateManagerListsTheReleaseNotesNewestFirst()
        LoadMain()
        File.WriteAllLines(Path.Combine(ApplicationState.exeDir, "SERVPACK", "NOTES", "SP2.txt"), {"Service Pack 2.txt", "Release Date: 2025-01-20"})
        Using manager As New UpdateManager()
            Dim notes As ListView = Field(manager, "UpdateNotes")
            Assert.Equal({"Service Pack 2", "Service Pack 1"}, notes.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            Assert.Equal("2025-01-20", notes.Items(0).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateRunsThePatchManagerWhichInstallsTheNewerPatchAndItsNote()
        LoadMain()
        Dim ddm As String = ApplicationState.exeDir
        ' The patch manager and its host installed beside the notes, as the tax program has them.
        Dim built As String = InstallPatchManager(ddm)
        File.Copy(GetType(FrmMain).Assembly.Location, Path.Combine(ddm, "CyveVan.exe"))
        ' The patch server stand-in on a free port, serving patch 2 of DM (the sample holds patch 1).
        Dim patches As String = Path.Combine(ApplicationState.FrmMain.taxDir, "patches")
        Directory.CreateDirectory(Path.Combine(patches, "DM"))
        File.WriteAllText(Path.Combine(patches, "DM", "DM2400002.RTP"), "RN2400002.TXT" & vbLf & "Update 2.txt" & vbLf & "Release Date: 2025-02-01" & vbLf)
        Dim port As Integer = Services.FreePort()
        File.WriteAllText(Path.Combine(ddm, "PTCHMGR2.EXE.config"), File.ReadAllText(Path.Combine(built, "PTCHMGR2.EXE.config")).Replace("127.0.0.1:8796", "127.0.0.1:" & port))
        Dim serverStart As New ProcessStartInfo("node", """" & Path.Combine(RepoRoot(), "stubs", "PatchServer", "server.js") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        serverStart.EnvironmentVariables("PATCH_SERVER_PORT") = port.ToString()
        serverStart.EnvironmentVariables("PATCH_SERVER_DIR") = patches
        Dim note As String = Path.Combine(ddm, "SERVPACK", "NOTES", "DM2400002.TXT")
        Using server As Process = Process.Start(serverStart)
            Try
                Using manager As New UpdateManager()
                    manager.Show()
                    DirectCast(Field(manager, "UpdateButton"), Button).PerformClick()
                End Using
                ' The user clicks Get Updates (enabled once the server has answered): the centre of the button,
                ' designed at (301, 164) 75x23 in a 470x200 window, which the fonts here scale.
                ClickPatchManagerUntil(note, 338, 175)
                Threading.Thread.Sleep(1000)
            Finally
                Process.Start("pkill", "-f """ & ddm & "/*PTCHMGR2""").WaitForExit()
                server.Kill()
            End Try
            Assert.True(File.Exists(Path.Combine(ddm, "SERVPACK", "Archive", "DM2400002.RTP")))
            Assert.Contains("downloaded DM/DM2400002.RTP by 123456", server.StandardOutput.ReadToEnd())
        End Using
        Using manager As New UpdateManager()
            manager.Show()
            Dim notes As ListView = Field(manager, "UpdateNotes")
            Assert.Equal({"Update 2", "Service Pack 1"}, notes.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PatchManagerInstallsAWaitingPatchWhenTheArchiveFolderIsMissing()
        LoadMain()
        Dim ddm As String = ApplicationState.exeDir
        InstallPatchManager(ddm)
        ' A first run: patch 2 of DM waits in SERVPACK, which has no Archive folder yet.
        Directory.Delete(Path.Combine(ddm, "SERVPACK", "Archive"), True)
        File.Delete(Path.Combine(ddm, "SERVPACK", "archive"))
        File.WriteAllText(Path.Combine(ddm, "SERVPACK", "DM2400002.RTP"), "RN2400002.TXT" & vbLf & "Update 2.txt" & vbLf & "Release Date: 2025-02-01" & vbLf)
        Dim archived As String = Path.Combine(ddm, "SERVPACK", "Archive", "DM2400002.RTP")
        Try
            Using manager As New UpdateManager()
                manager.Show()
                DirectCast(Field(manager, "UpdateButton"), Button).PerformClick()
            End Using
            ' The user clicks Install, shown for the waiting patch: the centre of the button, designed at
            ' (220, 165) 75x23 in a 470x200 window, which the fonts here scale.
            ClickPatchManagerUntil(archived, 257, 176)
        Finally
            Process.Start("pkill", "-f """ & ddm & "/*PTCHMGR2""").WaitForExit()
        End Try
        Assert.True(File.Exists(archived))
    End Sub

    <Fact>
    Public Sub PatchManagerAsksForAPatchMissingBetweenTwoArchivedOnes()
        ' The sample's archive holds patch 1 of DM; patch 3 is added, so patch 2 is missing.
        Assert.Equal("XX=DM900002.RTP&", GapRequests(3))
    End Sub

    <Fact>
    Public Sub PatchManagerAsksForEachOfSeveralPatchesMissingInARow()
        ' The sample's archive holds patch 1 of DM; patch 4 is added, so patches 2 and 3 are missing.
        Assert.Equal("XX=DM900002.RTP&XX=DM900003.RTP&", GapRequests(4))
    End Sub

    ''' <summary>Installs the patch manager in a copy of the sample whose archive also holds these patches of DM; returns what its gap check adds to the post to the patch server.</summary>
    Private Shared Function GapRequests(ParamArray added As Integer()) As String
        Dim ddm As String = Path.Combine(CopySample(), "DDM")
        For Each n In added
            File.WriteAllText(Path.Combine(ddm, "SERVPACK", "Archive", "DM24" & n.ToString("00000") & ".RTP"), "")
        Next
        Dim built As String = InstallPatchManager(ddm)
        Using manager As Form = Assembly.LoadFrom(Path.Combine(built, "PTCHMGR2.EXE")).CreateInstance("PTCHMGR2.UnvPtchM")
            Dim args As Object() = {New String() {"DM"}, ddm, ""}
            manager.GetType().GetMethod("DetectGaps", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(manager, args)
            Return args(2)
        End Using
    End Function

    ''' <summary>Copies the built patch manager into the DDM folder; returns the folder it was built in.</summary>
    Private Shared Function InstallPatchManager(ddm As String) As String
        Dim config As String = New DirectoryInfo(Path.GetDirectoryName(GetType(Sample).Assembly.Location)).Parent.Name
        Dim built As String = Path.Combine(RepoRoot(), "017_CyveVan", "PTCHMGR2", "bin", config, "net48")
        For Each f In Directory.GetFiles(built)
            File.Copy(f, Path.Combine(ddm, Path.GetFileName(f)))
        Next
        Return built
    End Function

    ''' <summary>Clicks the patch manager window at (x, y) of its 470x200 design, which the fonts here scale, until the file exists (at most a minute).</summary>
    Private Shared Sub ClickPatchManagerUntil(done As String, x As Integer, y As Integer)
        Dim until As Date = Date.Now.AddSeconds(60)
        Do Until File.Exists(done) OrElse Date.Now > until
            Dim window As String = XDoTool("search --onlyvisible --name ""^Documents Manager$""").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
            Dim size = Text.RegularExpressions.Regex.Match(If(window Is Nothing, "", XDoTool("getwindowgeometry " & window)), "Geometry: (\d+)x(\d+)")
            If size.Success Then XDoTool(String.Format("mousemove --window {0} {1} {2} click 1", window, CInt(size.Groups(1).Value) * x \ 470, CInt(size.Groups(2).Value) * y \ 200))
            Threading.Thread.Sleep(1000)
        Loop
    End Sub

    <Fact>
    Public Sub HelpOpensTheTopicOfTheCabinetShown()
        LoadMain()
        Dim log = Path.Combine(Path.GetTempPath(), "cyvevan-help-" & Guid.NewGuid().ToString("N") & ".log")
        Environment.SetEnvironmentVariable("NETTOPB_HELPLOG", log)
        Click("TSB_Help")
        Assert.StartsWith("help 11459", File.ReadAllText(log))
    End Sub
End Class

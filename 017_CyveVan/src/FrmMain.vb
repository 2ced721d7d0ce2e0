Option Compare Text

Imports System.IO
Imports System.ComponentModel
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The documents manager's main window. It reads the tax program's setup (the data, index and
''' archive folders, the account), docks the top menu, the cabinet tree, the documents list, the
''' archive search and the portal pane in its panel (tab, horizontal or vertical), shows the data
''' path and the chosen folder in its status bar, and takes over a later start's arguments.
''' </summary>
Public Class FrmMain
    Inherits Form

    Friend WithEvents DockPanel1 As New StudioDockPanel With {.Dock = DockStyle.Fill, .DocumentStyle = DocumentStyle.DockingWindow, .Name = "DockPanel1"}
    Friend WithEvents StatusStrip1 As New StatusStrip
    Public DataPathStatusBar As New ToolStripStatusLabel With {.Spring = False, .BorderSides = ToolStripStatusLabelBorderSides.Right}
    Public FolderPathStatusBar As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Public WithEvents BGWorkerGetDirs As New BackgroundWorker With {.WorkerSupportsCancellation = True}
    Public WithEvents BGWorkerGetDirsWC As New BackgroundWorker With {.WorkerSupportsCancellation = True}
    ''' <summary>The UI thread's context, for progress posted from worker threads (CustomFolders).</summary>
    Public MySyncContext As Threading.SynchronizationContext
    ''' <summary>Held while DorteMex results are written into the cabinet.</summary>
    Public busyMutex As Threading.Mutex
    Public _telemetryLogger As New DDMTelemetryLogger.TelemetryLogger

    ''' <summary>The folder shown as the cabinet root; ends with a backslash.</summary>
    Public dataPath As String = ""
    ''' <summary>The tax program's data folder (the working cabinet), or the archive folder in archive view.</summary>
    Public pdataPath As String = ""
    ''' <summary>The tax program's index folder (DBF) holding the name index.</summary>
    Public dbfPath As String = ""
    ''' <summary>The manager's own folder (setup files), ending with a backslash.</summary>
    Public exeDir As String = ""
    Public WCDataPath As String = ""
    ''' <summary>The index folder the client tree is read from (BuildTreeWC).</summary>
    Public DBFFile As String = ""
    ''' <summary>The archive ("external") folder of the setup.</summary>
    Public extPath As String = ""
    Public intOrExt As Boolean
    Public acctNum As String = ""
    Public BBSPass As String = ""
    Public EROAccountNumber As String = ""
    Public EROPassword As String = ""
    Public pdataImportPath As String = ""
    Public portalUserName As String = ""
    Public bOnLoad As Boolean = True
    Public bSingleClientMode As Boolean
    ''' <summary>The tax program's folder (its DDM and CF folders, the setup's relative paths).</summary>
    Public taxDir As String = ""

    Public ReadOnly Property DdmTree1 As DDMTree
        Get
            Return ApplicationState.FrmTreeView.DdmTree1
        End Get
    End Property

    Public Sub New()
        Text = "Contoso Documents"
        Name = "FrmMain"
        Size = New Size(1200, 760)
        StartPosition = FormStartPosition.CenterScreen
        IsMdiContainer = False
        StatusStrip1.Items.AddRange(New ToolStripItem() {DataPathStatusBar, FolderPathStatusBar})
        Controls.Add(DockPanel1)
        Controls.Add(StatusStrip1)
        ApplicationCode.oCallback = AddressOf ShowProgress
    End Sub

    ''' <summary>
    ''' The tax program's folder: the TaxProgramFolder setting, else BELRITEC_TAXDIR, else the folder
    ''' above the program's.
    ''' </summary>
    Public Shared Function FindTaxDir() As String
        Dim folder As String = Configuration.ConfigurationManager.AppSettings("TaxProgramFolder")
        If String.IsNullOrEmpty(folder) Then folder = Environment.GetEnvironmentVariable("BELRITEC_TAXDIR")
        If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Application.StartupPath, "..")
        Return Path.GetFullPath(folder)
    End Function

    ''' <summary>The newest setup file of the tax program (CF\Config.yy); "" when there is none.</summary>
    Public Shared Function FindTaxSetup(taxDir As String) As String
        Dim cf As String = Path.Combine(taxDir, "CF")
        If Not Directory.Exists(cf) Then Return ""
        Return Directory.GetFiles(cf, "Config.*").Where(Function(f) Path.GetExtension(f).Length = 3 AndAlso IsNumeric(Path.GetExtension(f).Substring(1))).OrderBy(Function(f) f).LastOrDefault()
    End Function

    ''' <summary>A setup path: rooted as given, "\x" under the program's drive, else under the tax program's folder.</summary>
    Private Function SetupPath(value As String) As String
        value = value.Trim()
        If value = "" Then Return taxDir
        If value.StartsWith("\") AndAlso Not Path.IsPathRooted(value.Replace("\", "/")) Then Return Path.GetPathRoot(exeDir).TrimEnd("\"c) & value
        If Path.IsPathRooted(value) OrElse (value.Length > 1 AndAlso value(1) = ":"c) Then Return value
        Return Path.Combine(taxDir, value.Replace("\", Path.DirectorySeparatorChar))
    End Function

    ''' <summary>
    ''' Reads the tax program's setup record (fixed-width): the data folder (0, 256), the
    ''' account (1226, 10), the archive flag (3846) and folder (3847, 66), the index password
    ''' (4239, 15) and the index drive (4410, 2).
    ''' </summary>
    Public Sub LoadTaxSetup(bFirst As Boolean)
        Dim setupFile As String = FindTaxSetup(taxDir)
        If setupFile = "" Then Throw New FileNotFoundException("The tax software has not been set up (no CF\Config file in " & taxDir & ").")
        ApplicationState.TAXYEAR = "20" & Path.GetExtension(setupFile).Substring(1)
        Dim record As String = File.ReadAllText(setupFile).PadRight(4412)
        pdataPath = SetupPath(record.Substring(0, 256).Trim().TrimEnd("#"c)).Replace("/", "\")
        WCDataPath = pdataPath
        acctNum = record.Substring(1226, 10).Trim()
        intOrExt = record.Substring(3846, 1) = "1"
        extPath = SetupPath(record.Substring(3847, 66))
        BBSPass = record.Substring(4239, 15).Trim()
        dbfPath = SetupPath((record.Substring(4410, 2).Trim() & "\BELRITEC" & ApplicationState.TAXYEAR.Substring(2) & "\DBF").TrimStart("\"c))
        DBFFile = dbfPath
        EROAccountNumber = acctNum
        EROPassword = BBSPass
        pdataImportPath = Path.Combine(pdataPath, "IMPORT")
        dataPath = pdataPath.TrimEnd("\"c, "/"c) & "\"
        ApplicationState.DDMFLDRS = Path.Combine(extPath, CustomFolders.FolderConfigFile)
        If bFirst Then ApplicationState.SelectedDDM = GettSelectedDDMFromTaxProg(setupFile)
    End Sub

    ''' <summary>The archive cabinet's folder: DMSSetup.INI's Data Path in the archive folder, else the archive folder.</summary>
    Public Sub GetArchiveDataPath()
        Dim configured As String = IniFile.Read(Path.Combine(extPath, "DMSSetup.INI"), "CyveVan", "Data Path", "")
        pdataPath = If(configured = "", extPath, SetupPath(configured)).Replace("/", "\")
        dataPath = pdataPath.TrimEnd("\"c, "/"c) & "\"
    End Sub

    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A second start has handed its arguments to the first window (SingleInstanceListener).
        If Not My.Application.singleInst.IsFirstInstance Then
            Close()
            Exit Sub
        End If
        MySyncContext = Threading.SynchronizationContext.Current
        _telemetryLogger.SessionGuid = Guid.NewGuid().ToString()
        taxDir = FindTaxDir()
        exeDir = Path.Combine(taxDir, "DDM").TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ApplicationState.exeDir = exeDir
        ApplicationState.DMSSetup = Path.Combine(exeDir, "DMSSetup.INI")
        ApplicationState.DocumentStatus = Path.Combine(exeDir, "DOCSTAT.CFG")
        Try
            LoadTaxSetup(True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Setup Error")
            Close()
            Exit Sub
        End Try
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then GetArchiveDataPath()
        ApplicationState.PrepName = Environment.UserName
        LanraFen.ApplicationState.exeDir = exeDir
        LanraFen.ApplicationState.TAXYEAR = ApplicationState.TAXYEAR
        LanraFen.ApplicationState.DefaultDataPath = dataPath
        LanraFen.ApplicationState.TurnDragDropOn = My.Settings.TurnDragDropOn
        DataPathStatusBar.Text = dataPath
        LoadPanels(ApplicationState.UserViewPrior, True)
        IntializeSFPView()
        LoadSearchListAsync()
        bOnLoad = False
        Dim args As String() = Environment.GetCommandLineArgs().Skip(1).ToArray()
        If args.Length > 0 Then OpenClient(args(0))
    End Sub

    Private Sub ShowProgress(text As String)
    End Sub

    ''' <summary>Progress posted by the custom-folder worker: "update" rebuilds the tree, other text is shown.</summary>
    Public Sub UpdateFromThread(state As Object)
        If CStr(state) = "update" Then
            ReBuildFullTree(ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet)
        Else
            FolderPathStatusBar.Text = CStr(state)
        End If
    End Sub

    ''' <summary>A later start's arguments: its first argument is a client's ID number (or a folder) to show.</summary>
    Public Sub StartupNextInstance(e As ApplicationServices.StartupEventArgs)
        If InvokeRequired Then
            BeginInvoke(New Action(Of ApplicationServices.StartupEventArgs)(AddressOf StartupNextInstance), e)
            Exit Sub
        End If
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Activate()
        If e.CommandLine.Count > 0 Then OpenClient(e.CommandLine(0))
    End Sub

    ''' <summary>Selects a client by its ID number (working cabinet) or a folder path below the data path.</summary>
    Public Sub OpenClient(idOrPath As String)
        If String.IsNullOrWhiteSpace(idOrPath) Then Exit Sub
        Dim id As String = idOrPath.Replace("-", "").Trim()
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.WorkingCabinet AndAlso id.Length > 0 AndAlso id.All(AddressOf Char.IsDigit) Then
            DdmTree1.selectTreeNodeFromSSN(id, True)
        Else
            DdmTree1.selectTreeNodeFromPath(idOrPath, False)
        End If
    End Sub

    Private Function GetContentFromPersistString(persistString As String) As IDockContent
        Select Case persistString
            Case GetType(FrmTopMenu).ToString() : Return ApplicationState.FrmTopMenu
            Case GetType(FrmTreeView).ToString() : Return ApplicationState.FrmTreeView
            Case GetType(FrmListView).ToString() : Return ApplicationState.FrmListView
            Case GetType(FrmSearchArchive).ToString()
                Return If(ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet, ApplicationState.FrmSearchArchive, Nothing)
            Case GetType(FrmSFPInterface).ToString() : Return My.Forms.FrmSFPInterface
        End Select
        Return Nothing
    End Function

    ''' <summary>The layout file of a view: the user's copy, else the default layout.</summary>
    Private Function LayoutFile(view As String) As String
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "CyveVan")
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, view)
        If Not IO.File.Exists(file) Then
            ' The top pane holds the menu and the toolbar.
            Dim xml As String = LanraFen.ApplicationState.LoadXML(False).Replace("DockTopPortion=""78""", "DockTopPortion=""110""")
            If view = ApplicationState.UserViewBasic Then xml = xml.Replace("DockState=""DockLeft""", "DockState=""Document""").Replace("DockState=""DockBottom""", "DockState=""Document""").Replace("DockState=""DockRight""", "DockState=""Document""")
            IO.File.WriteAllText(file, xml, System.Text.Encoding.Unicode)
        End If
        Return file
    End Function

    ''' <summary>Docks the panes in view's layout and fills the tree from the current cabinet.</summary>
    Public Sub LoadPanels(view As String, bFirst As Boolean)
        Dim top As FrmTopMenu = ApplicationState.FrmTopMenu
        Dim tree As FrmTreeView = ApplicationState.FrmTreeView
        Dim list As FrmListView = ApplicationState.FrmListView
        top.DdmTree1 = tree.DdmTree1
        top.DdmListView1 = list.DdmListView1
        tree.DdmListView1 = list.DdmListView1
        For Each f In New Object() {top, tree}
            f.dataPath = dataPath
            f.pdataPath = pdataPath
            f.exeDir = exeDir
        Next
        list.LoadStatusList()
        top.HideCaption = True
        top.CloseButtonVisible = False
        tree.Text = If(ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet, "Archive Cabinet", "Working Cabinet")
        tree.CloseButtonVisible = False
        If DockPanel1.Contents.Count = 0 Then DockPanel1.LoadFromXml(LayoutFile(view), AddressOf GetContentFromPersistString)
        ApplicationState.bLoadNewView = Not bFirst
        bOnLoad = True
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            tree.DdmTree1.SelectedImageIndex = 0
            tree.DdmTree1.BuildTree(dataPath)
        Else
            tree.DdmTree1.SelectedImageIndex = 2
            tree.DdmTree1.BuildTreeWC(WCDataPath, DBFFile, False)
        End If
        bOnLoad = False
        DataPathStatusBar.Text = dataPath
    End Sub

    ''' <summary>Makes the portal pane (029) and puts it in the portal dock pane.</summary>
    Public Sub IntializeSFPView()
        Try
            Dim url As String = Configuration.ConfigurationManager.AppSettings("SfpApiUrl")
            If String.IsNullOrEmpty(url) Then url = Environment.GetEnvironmentVariable("SFP_API_URL")
            Dim user As New ApiServices.Models.LoggedInUserModel With {.AccountNumber = CInt(Val(acctNum))}
            Dim pane As New LanraFen.FrmLanraFen(url, Handle, user, ApplicationState.DDMFLDRS, dataPath,
                                                 If(ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet, "ar", "wc"), ApplicationState.TAXYEAR)
            ApplicationState.FrmLanraFen = pane
            My.Forms.FrmSFPInterface.Host(pane)
            pane.oConnect.ConnectCheckFirmAndLogin(pane, acctNum, Nothing)
            ' The pane opens on the sign-up page (no portal account), the login page or the choose-a-client note.
            If Not pane.oConnect.bFirmHasSFPAccount Then
                pane.oConnect.ShowSFPSignUp()
            ElseIf Not pane.oConnect.bPortalLoginStatus Then
                pane.oConnect.ShowSFPLoginPage(True, "")
            Else
                pane.oConnect.ShowSFPSelectClientMessage()
            End If
            ApplicationState.FrmTreeView.PortalLoginStatusLBL.Text = If(pane.oConnect.bPortalLoginStatus, "Logged in", "Logged out")
            ApplicationState.FrmTreeView.LogInOutLink.Text = If(pane.oConnect.bPortalLoginStatus, "Log Out", "Log In")
        Catch ex As Exception
            FolderPathStatusBar.Text = "The portal pane could not be opened: " & ex.Message
        End Try
    End Sub

    ''' <summary>Shows the portal pane again after a view change (refresh) or its sign-in page (login).</summary>
    Public Sub ShowNordeTra(bLogin As Boolean, bRefresh As Boolean)
        If bRefresh OrElse ApplicationState.FrmLanraFen Is Nothing Then IntializeSFPView()
        If bLogin AndAlso ApplicationState.FrmLanraFen IsNot Nothing Then ApplicationState.FrmLanraFen.oConnect.ShowSFPLoginPage()
    End Sub

    Private Sub Redock(tree As DockState, list As DockState, portal As DockState)
        ApplicationState.FrmTreeView.Show(DockPanel1, tree)
        ApplicationState.FrmListView.Show(DockPanel1, list)
        My.Forms.FrmSFPInterface.Show(DockPanel1, portal)
    End Sub

    Public Sub SetTabView()
        Redock(DockState.Document, DockState.Document, DockState.Document)
        ApplicationState.FrmListView.Activate()
    End Sub

    Public Sub SetHorizontalView()
        Redock(DockState.DockLeft, DockState.Document, DockState.DockBottom)
    End Sub

    Public Sub SetVerticalView()
        Redock(DockState.DockLeft, DockState.Document, DockState.DockRight)
    End Sub

    ''' <summary>Reads the client index into the search lists (ClientList, DirectorySearchList).</summary>
    Public Sub LoadSearchList()
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.WorkingCabinet Then
            ApplicationCode.BuildAllDirectoryBackgroundWC()
        Else
            ApplicationState.DirectorySearchList.Clear()
            If Directory.Exists(dataPath) Then
                For Each d As String In Directory.GetDirectories(dataPath, "*", SearchOption.AllDirectories)
                    ApplicationState.DirectorySearchList.Add(New DirectoryStructure With {.FullName = d, .FileName = Path.GetFileName(d), .DirName = Path.GetDirectoryName(d),
                        .FileType = FileType.Dirtype, .FileExt = "", .ClientName = "", .ClientNameSearch = "", .BuildDirectory = d.Substring(dataPath.Length).Replace("/", "\").TrimStart("\"c)})
                Next
            End If
        End If
    End Sub

    Public Sub LoadSearchListAsync()
        If Not BGWorkerGetDirs.IsBusy Then BGWorkerGetDirs.RunWorkerAsync()
    End Sub

    Private Sub BGWorkerGetDirs_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGWorkerGetDirs.DoWork
        LoadSearchList()
    End Sub

    ''' <summary>The function keys the menu names: F1 help, F2 new cabinet, F3 new drawer, F4 new folder.</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Dim top As FrmTopMenu = ApplicationState.FrmTopMenu
        Dim item As ToolStripItem = Nothing
        Select Case keyData
            Case Keys.F1 : item = top.HelpSystemF1ToolStripMenuItem
            Case Keys.F2 : item = top.NewCabinetF2ToolStripMenuItem
            Case Keys.F3 : item = top.NewDrawerF3ToolStripMenuItem
            Case Keys.F4 : item = top.NewFolderF4ToolStripMenuItem
        End Select
        If item Is Nothing Then Return MyBase.ProcessCmdKey(msg, keyData)
        item.PerformClick()
        Return True
    End Function

    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.Save()
    End Sub
End Class

Imports System.Runtime.InteropServices
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' What the whole documents manager shares: its docked windows (the My.Forms instances, so
''' ApplicationState.FrmTopMenu and FrmTopMenu are one window; kept here because My.Forms makes
''' new ones on other threads), the cabinet shown, the tax year,
''' the setup files and the tax program's NETTOPB.DLL calls.
''' </summary>
Public Module ApplicationState

    ''' <summary>The cabinet the manager shows; 0 (WorkingCabinet) is the tax program's own data folder.</summary>
    Public Enum WhichDDM
        WorkingCabinet = 0
        ArchiveCabinet = 1
        ClientDrawer = 2
        DataExchange = 3
    End Enum

    ''' <summary>The working cabinet's CAMS layout (digit folders directly under the data folder).</summary>
    Public Enum DDM_TYPE
        CAMS_DDM = 0
    End Enum

    ''' <summary>Where a drop comes from: the local cabinet or the portal grid.</summary>
    Public Enum DDMSelected
        Local = 0
        SFP = 100
    End Enum

    ''' <summary>The kinds of document a password can be set on.</summary>
    Public Enum FileType
        PDF
        DOC
        XLS
    End Enum

    ''' <summary>Columns of the portal pane's file grid (029 FrmFiles).</summary>
    Public Enum SFPTableColumns
        Name = 0
        Type = 1
        Size = 2
        S3Key = 3
    End Enum

    Private _FrmMain As FrmMain
    Public ReadOnly Property FrmMain As FrmMain
        Get
            If _FrmMain Is Nothing OrElse _FrmMain.IsDisposed Then _FrmMain = My.Forms.FrmMain
            Return _FrmMain
        End Get
    End Property
    Private _FrmTreeView As FrmTreeView
    Public ReadOnly Property FrmTreeView As FrmTreeView
        Get
            If _FrmTreeView Is Nothing OrElse _FrmTreeView.IsDisposed Then _FrmTreeView = My.Forms.FrmTreeView
            Return _FrmTreeView
        End Get
    End Property
    Private _FrmListView As FrmListView
    Public ReadOnly Property FrmListView As FrmListView
        Get
            If _FrmListView Is Nothing OrElse _FrmListView.IsDisposed Then _FrmListView = My.Forms.FrmListView
            Return _FrmListView
        End Get
    End Property
    Private _FrmTopMenu As FrmTopMenu
    Public ReadOnly Property FrmTopMenu As FrmTopMenu
        Get
            If _FrmTopMenu Is Nothing OrElse _FrmTopMenu.IsDisposed Then _FrmTopMenu = My.Forms.FrmTopMenu
            Return _FrmTopMenu
        End Get
    End Property
    Private _FrmSearchArchive As FrmSearchArchive
    Public ReadOnly Property FrmSearchArchive As FrmSearchArchive
        Get
            If _FrmSearchArchive Is Nothing OrElse _FrmSearchArchive.IsDisposed Then _FrmSearchArchive = My.Forms.FrmSearchArchive
            Return _FrmSearchArchive
        End Get
    End Property
    Public ReadOnly Property DockPanel1 As DockPanel
        Get
            Return FrmMain.DockPanel1
        End Get
    End Property

    ''' <summary>The portal pane (029), made by FrmMain.IntializeSFPView.</summary>
    Public FrmLanraFen As LanraFen.FrmLanraFen

    Public SelectedDDM As WhichDDM = WhichDDM.WorkingCabinet
    Public SelectedType As ClientTypeReturn = ClientTypeReturn.Type_All
    ''' <summary>Four-digit tax year, e.g. "2024".</summary>
    Public TAXYEAR As String = ""
    ''' <summary>The program's folder, ending in a backslash.</summary>
    Public exeDir As String = ""
    ''' <summary>The manager's INI file (scanner, e-mail and update settings).</summary>
    Public DMSSetup As String = ""
    ''' <summary>The custom folder template (DDMFLDRS.CFG).</summary>
    Public DDMFLDRS As String = ""
    ''' <summary>The list of document statuses offered in Properties (DOCSTAT.CFG).</summary>
    Public DocumentStatus As String = ""
    ''' <summary>Marks the password line of a document's .dat history.</summary>
    Public Const filePasswordStartKey As String = "#PWD#"
    Public PrepName As String = ""
    Public sSU70 As String = ""
    Public SearchString As String = ""
    ''' <summary>Dock layouts: the user's last one and the plain tabbed one.</summary>
    Public UserViewPrior As String = "UserViewPrior.xml"
    Public UserViewBasic As String = "UserViewBasic.xml"
    Public bDontRefreshFileList As Boolean = False
    Public bIsSearchTree As Boolean = False
    Public ClientList As New List(Of Client)
    ''' <summary>The tree's nodes while one branch is shown alone (FrmTreeView.ShowHide).</summary>
    Public treeViewList As List(Of TreeNode)
    ''' <summary>Set when a view is reloaded, so the tree's first Shown refreshes the portal pane.</summary>
    Public bLoadNewView As Boolean = False
    ''' <summary>The portal preparer logged in from this manager.</summary>
    Public preparerName As String = ""
    ''' <summary>The CAMS (working cabinet) layout keeps its folder template in the external path (DDMFLDRS).</summary>
    Public Const CAMPBELL As Integer = DDM_TYPE.CAMS_DDM

    ''' <summary>Writes a line to the trace listeners and to DDMTrace.log in the temp folder.</summary>
    Public Sub WriteToTraceListener(message As String)
        Try
            IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetTempPath(), "DDMTrace.log"), Now.ToString("s") & " " & message & Environment.NewLine)
        Catch ex As IO.IOException
        End Try
        Trace.WriteLine(message)
    End Sub
    Public DirectorySearchList As New List(Of DirectoryStructure)

    ' NETTOPB.DLL takes ANSI BSTRs, which Mono cannot marshal; under Mono the strings go as char**
    ' to its native stand-in (stubs/NETTOPB).
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="GetHelp")>
    Public Function GetHelp(<MarshalAs(UnmanagedType.I4)> ByVal topic As Integer, <MarshalAs(UnmanagedType.U4)> ByVal NetWindowHandle As UInteger) As Integer
    End Function

    Public Function SendBelritecEmail(ByRef SU70 As String, ByRef PrepName As String, ByRef EmailTo As String, ByRef EmailFrom As String, ByRef EmailSubject As String, ByRef EmailText As String, ByRef sPassStringToDLL As String) As Integer
        If Type.GetType("Mono.Runtime") Is Nothing Then
            Return SendBelritecEmailBStr(SU70, PrepName, EmailTo, EmailFrom, EmailSubject, EmailText, sPassStringToDLL)
        End If
        Return SendBelritecEmailLPStr(SU70, PrepName, EmailTo, EmailFrom, EmailSubject, EmailText, sPassStringToDLL)
    End Function

    Public Function SendBelritecEmailAttachments(ByRef SU70 As String, ByRef PrepName As String, ByRef pAttachmentList As String, ByVal lAttachmentCount As Integer, ByRef EmailTo As String, ByRef EmailFrom As String, ByRef EmailSubject As String, ByRef EmailText As String, ByRef sPassStringToDLL As String, ByVal NetWindowHandle As Integer) As Integer
        If Type.GetType("Mono.Runtime") Is Nothing Then
            Return SendBelritecEmailAttachmentsBStr(SU70, PrepName, pAttachmentList, lAttachmentCount, EmailTo, EmailFrom, EmailSubject, EmailText, sPassStringToDLL, NetWindowHandle)
        End If
        Return SendBelritecEmailAttachmentsLPStr(SU70, PrepName, pAttachmentList, lAttachmentCount, EmailTo, EmailFrom, EmailSubject, EmailText, sPassStringToDLL, NetWindowHandle)
    End Function

    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="SendBelritecEmail")>
    Private Function SendBelritecEmailBStr(<MarshalAs(UnmanagedType.AnsiBStr)> ByRef SU70 As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef PrepName As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailTo As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailFrom As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailSubject As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailText As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef sPassStringToDLL As String) As Integer
    End Function
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="SendBelritecEmail")>
    Private Function SendBelritecEmailLPStr(<MarshalAs(UnmanagedType.LPStr)> ByRef SU70 As String, <MarshalAs(UnmanagedType.LPStr)> ByRef PrepName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailTo As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailFrom As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailSubject As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailText As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sPassStringToDLL As String) As Integer
    End Function
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="SendBelritecEmailAttachments")>
    Private Function SendBelritecEmailAttachmentsBStr(<MarshalAs(UnmanagedType.AnsiBStr)> ByRef SU70 As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef PrepName As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef pAttachmentList As String, <MarshalAs(UnmanagedType.I4)> ByVal lAttachmentCount As Integer, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailTo As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailFrom As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailSubject As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailText As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef sPassStringToDLL As String, <MarshalAs(UnmanagedType.U4)> ByVal NetWindowHandle As Integer) As Integer
    End Function
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="SendBelritecEmailAttachments")>
    Private Function SendBelritecEmailAttachmentsLPStr(<MarshalAs(UnmanagedType.LPStr)> ByRef SU70 As String, <MarshalAs(UnmanagedType.LPStr)> ByRef PrepName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pAttachmentList As String, <MarshalAs(UnmanagedType.I4)> ByVal lAttachmentCount As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailTo As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailFrom As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailSubject As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailText As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sPassStringToDLL As String, <MarshalAs(UnmanagedType.U4)> ByVal NetWindowHandle As Integer) As Integer
    End Function
End Module

''' <summary>Tree icons (indexes into the tree's image list: cabinet, drawer, folder).</summary>
Public Enum folderIconType
    TaxYear = 0
    ClientType = 1
    Client = 2
End Enum

''' <summary>Tree levels of the archive cabinet: year, return type, client.</summary>
Public Enum eFrmLevelTypes
    Year = 0
    ClientType = 1
    ClientNumber = 2
End Enum

''' <summary>Sort direction for the list views' column sorters.</summary>
Public Module ListViewExtensions
    Public Enum SortOrder
        None = 0
        Ascending = 1
        Descending = 2
    End Enum
End Module

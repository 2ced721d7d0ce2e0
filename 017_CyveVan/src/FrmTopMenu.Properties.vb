' Handles the top toolbar and menu of the docked document browser: it creates cabinets, drawers
' and folders as directories and matching tree nodes, runs scan dialogs, opens setup and backup
' windows, and toggles the drag-and-drop setting. Every handler works through two shared controls,
' DdmTree1 for the folder hierarchy and DdmListView1 for the files in the selected folder, and
' top-level paths start from dataPath. Creation and scan handlers follow the same order: change
' the disk first, then add or select the tree node, then register the path with
' AddToDirectorySearchList, then refresh the list view. Many menu items only forward to a toolbar
' button with PerformClick, so the telemetry logged in that button's handler runs for both entry
' points. Option Compare Text makes the = and <> string comparisons in this file case-insensitive.
Option Compare Text
Imports System.IO
Imports System.Data.SqlClient
Imports WeifenLuo.WinFormsUI.Docking
Imports ObroLin
Imports DDMARCV


Imports SettingsDecon
Imports System.Runtime.Serialization.Formatters.Binary
Imports DDMARCV.DpiFormHelper

Partial Public Class FrmTopMenu
    Inherits DockContent

    ''' <summary>
    ''' Tree whose nodes mirror the cabinet, drawer and folder directories; each handler reads
    ''' SelectedNode from it as the target location, so it must be assigned before any toolbar
    ''' action runs.
    ''' </summary>
    Public Property DdmTree1() As DDMTree
        Get
            Return _DdmTree1
        End Get
        Set(ByVal value As DDMTree)
            _DdmTree1 = value
        End Set
    End Property
    Public Property DdmListView1() As DDMListView
        Get
            Return _DdmListView1
        End Get
        Set(ByVal value As DDMListView)
            _DdmListView1 = value
        End Set
    End Property

    ''' <summary>
    ''' Root directory for cabinets; New Cabinet appends the name with no separator, so it is
    ''' expected to end with a backslash, e.g. "C:\Data\" plus "Taxes" gives "C:\Data\Taxes".
    ''' </summary>
    Public Property dataPath() As String = ""
    Public Property pdataPath() As String = ""
    Public Property portalLogin() As String = ""
    Public Property exeDir() As String = ""

#Region "variables"
    ''' <summary>
    ''' Caption used for the duplicate-name warnings shown by the three create handlers.
    ''' </summary>
    Dim dialogTitle As String = "Contoso Documents"

#End Region
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Creates a top-level cabinet: a directory directly under dataPath plus a root tree node whose
    ''' Tag holds that full directory path.
    ''' </summary>
    Private Sub TSB_New_Cabinet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_New_Cabinet.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_New_Cabinet.ToString, "TopMenu New Cabinet")
        Dim sFolderName As String
        Dim nodeX As TreeNode
        Dim existingNodeX As TreeNode

        ' InputBox returns an empty string when the user cancels, so the IsNullOrEmpty test treats
        ' cancel and a blank name alike and does nothing.
        sFolderName = InputBox("Enter the name for the new cabinet.", "New Cabinet", "")
        If Not String.IsNullOrEmpty(sFolderName) Then
            If FilePathHasInvalidChars(sFolderName) Then
                MsgBox("A name cannot contain any of the following characters: " & Environment.NewLine & " \ / : * ? """" <> | ", MsgBoxStyle.Critical, "Invalid Characters")
            Else
                ' Only root nodes are compared; on a case-insensitive match the existing cabinet
                ' is selected and no directory or node is created.
                For Each existingNodeX In DdmTree1.Nodes
                    If existingNodeX.Text.ToUpper = sFolderName.ToUpper Then
                        MsgBox(sFolderName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                        DdmTree1.SelectedNode = existingNodeX
                        Exit Sub
                    End If
                Next
                Try
                    ' The directory is made before the node is added, so if MkDir throws the tree
                    ' is left unchanged and only the error message appears.
                    MkDir(dataPath & sFolderName)
                    nodeX = DdmTree1.Nodes.Add(sFolderName)
                    nodeX.Tag = dataPath & sFolderName
                    DdmTree1.SelectedNode = nodeX
                    ' The new node's Tag serves as both path arguments, and its FullPath as the
                    ' tree location, when registering the directory for search.
                    AddToDirectorySearchList(DdmTree1.SelectedNode.Tag, Nothing, DdmTree1.SelectedNode.Tag, FileType.Dirtype, DdmTree1.SelectedNode.FullPath)
                Catch ex As Exception
                    ' When the exception wraps another one, its message is added after "... more:"
                    ' so the underlying file system reason is visible.
                    If Not IsNothing(ex.InnerException) Then
                        MsgBox("Unable to create folder: " & ex.Message & ". ... more: " & ex.InnerException.Message, , "Folder Error")
                    Else
                        MsgBox("Unable to create folder: " & ex.Message & ".", , "Folder Error")
                    End If
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Menu and F-key entries forward to the toolbar button so the same telemetry and logic run
    ''' from either place.
    ''' </summary>
    Private Sub NewCabinetF2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewCabinetF2ToolStripMenuItem.Click
        TSB_New_Cabinet.PerformClick()
    End Sub

    ''' <summary>
    ''' Creates a drawer as a child directory and node of the selected node; a node must be
    ''' selected, since its Nodes collection is read before the Try block.
    ''' </summary>
    Private Sub TSB_New_Drawer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_New_Drawer.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_New_Drawer.ToString, "TopMenu New Drawer")
        Dim sFolderName As String
        Dim nodeX As TreeNode
        Dim existingNodeX As TreeNode

        sFolderName = InputBox("Enter the name for the new drawer.", "New Drawer", "")
        If Not String.IsNullOrEmpty(sFolderName) Then
            If FilePathHasInvalidChars(sFolderName) Then
                MsgBox("A name cannot contain any of the following characters: " & Environment.NewLine & " \ / : * ? """" <> | ", MsgBoxStyle.Critical, "Invalid Characters")
            Else
                For Each existingNodeX In DdmTree1.SelectedNode.Nodes
                    If existingNodeX.Text.ToUpper = sFolderName.ToUpper Then
                        MsgBox(sFolderName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                        DdmTree1.SelectedNode = existingNodeX
                        Exit Sub
                    End If
                Next
                Try
                    ' The path comes from getPathFromNode on the selected node, with a backslash
                    ' added between it and the new name.
                    MkDir(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFolderName)
                    ' Adds the node with key and text both equal to the name and image index 1 for
                    ' normal and selected states, which sets drawers apart from folders (index 2).
                    nodeX = DdmTree1.SelectedNode.Nodes.Add(sFolderName, sFolderName, 1, 1)
                    nodeX.Tag = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFolderName
                    DdmTree1.SelectedNode = nodeX
                    AddToDirectorySearchList(DdmTree1.SelectedNode.Tag, Nothing, DdmTree1.SelectedNode.Tag, FileType.Dirtype, DdmTree1.SelectedNode.FullPath)
                    DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
                Catch ex As Exception
                    If Not IsNothing(ex.InnerException) Then
                        MsgBox("Unable to create folder: " & ex.Message & ". ... more: " & ex.InnerException.Message, , "Folder Error")
                    Else
                        MsgBox("Unable to create folder: " & ex.Message & ".", , "Folder Error")
                    End If
                End Try
            End If
        End If
    End Sub

    Private Sub NewDrawerF3ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewDrawerF3ToolStripMenuItem.Click
        TSB_New_Drawer.PerformClick()
    End Sub

    ''' <summary>
    ''' Creates a folder under the selected node; unlike the drawer handler it builds the directory
    ''' path from the selected node's Tag rather than getPathFromNode.
    ''' </summary>
    Private Sub TSB_New_Folder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_New_Folder.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_New_Folder.ToString, "TopMenu New Folder")
        Dim sFolderName As String
        Dim nodeX As TreeNode
        Dim existingNodeX As TreeNode
        Dim tmpFullPath As String

        sFolderName = InputBox("Enter the name for the new folder.", "New Folder", "")
        If Not String.IsNullOrEmpty(sFolderName) Then
            If FilePathHasInvalidChars(sFolderName) Then
                MsgBox("A name cannot contain any of the following characters: " & Environment.NewLine & " \ / : * ? """" <> | ", MsgBoxStyle.Critical, "Invalid Characters")
            Else
                For Each existingNodeX In DdmTree1.SelectedNode.Nodes
                    If existingNodeX.Text.ToUpper = sFolderName.ToUpper Then
                        MsgBox(sFolderName & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                        DdmTree1.SelectedNode = existingNodeX
                        Exit Sub
                    End If
                Next
                Try
                    ' Captured before the selection moves to the new node, because afterwards
                    ' SelectedNode.FullPath would already point at the child.
                    tmpFullPath = DdmTree1.SelectedNode.FullPath & "\" & sFolderName
                    MkDir(DdmTree1.SelectedNode.Tag.ToString() & "\" & sFolderName)
                    ' BeginUpdate and SuspendLayout hold repainting and layout while the node is
                    ' added, selected and reselected, so the tree redraws only once.
                    DdmTree1.BeginUpdate()
                    SuspendLayout()
                    nodeX = DdmTree1.SelectedNode.Nodes.Add(sFolderName, sFolderName, 2, 2)
                    ' Tag, selection and search registration are applied only when both the
                    ' selected node and the added node exist.
                    If DdmTree1.SelectedNode IsNot Nothing AndAlso nodeX IsNot Nothing Then
                        nodeX.Tag = DdmTree1.SelectedNode.Tag.ToString() & "\" & sFolderName
                        DdmTree1.SelectedNode = nodeX
                        AddToDirectorySearchList(DdmTree1.SelectedNode.Tag, Nothing, DdmTree1.SelectedNode.Tag, FileType.Dirtype, DdmTree1.SelectedNode.FullPath)
                    End If
                    ' Reselects the new folder through the tree path captured earlier, with the
                    ' second argument set to False.
                    DdmTree1.selectTreeNodeFromPath(tmpFullPath, False)
                    ResumeLayout()
                    DdmTree1.EndUpdate()
                Catch ex As Exception
                    If Not IsNothing(ex.InnerException) Then
                        MsgBox("Unable to create folder: " & ex.Message & ". ... more: " & ex.InnerException.Message, , "Folder Error")
                    Else
                        MsgBox("Unable to create folder: " & ex.Message & ".", , "Folder Error")
                    End If
                End Try
            End If
        End If
    End Sub
    Private Sub NewFolderF4ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewFolderF4ToolStripMenuItem.Click
        TSB_New_Folder.PerformClick()
    End Sub

    Private Sub CustomFoldersToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomFoldersToolStripMenuItem.Click
        Dim newForm As New TreeFolderSetup

        newForm.ShowDialog()
    End Sub

    Private Sub EmailToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailToolStripMenuItem1.Click
        Dim newForm As New EmailSetup
        newForm.ShowDialog()
    End Sub

    Private Sub OptionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionToolStripMenuItem.Click
        Dim optionsForm As New SetupOptions()
        ' Tells the options dialog which kind of document manager it is configuring before it is
        ' shown modally.
        optionsForm.WhichDDM = ApplicationState.WhichDDM.ArchiveCabinet
        optionsForm.ShowDialog()
    End Sub

    Private Sub TSB_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Exit.Click
        ApplicationState.FrmMain.Close()
    End Sub

    Private Sub TSB_Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Help.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_Help.ToString, "TopMenu Help")

        Dim hwnd As UInteger = Handle
        ' Help is opened for this window's handle with one of two topic numbers, chosen by whether
        ' the archive cabinet is the selected mode.
        If SelectedDDM = WhichDDM.ArchiveCabinet Then
            GetHelp(11439, hwnd)
        Else
            GetHelp(11459, hwnd)
        End If
    End Sub

    Public Sub Run_TSB_Help()
        TSB_Help.PerformClick()
    End Sub

    Private Sub TSB_Backup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Backup.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_Backup.ToString, "TopMenu Backup")

        ' A Backup window is built for the selected node's tree path on every click, even when an
        ' earlier one is only brought to the front.
        Dim newForm As New Backup(DdmTree1.SelectedNode.FullPath)

        ' Static keeps the handle of the window from the first click between calls;
        ' Control.FromHandle returns Nothing at first (handle zero) and once that window is gone,
        ' and then a new window is shown and its handle stored.
        Static myBackupForm As IntPtr
        If Control.FromHandle(myBackupForm) IsNot Nothing Then
            Control.FromHandle(myBackupForm).BringToFront()
        Else
            myBackupForm = newForm.Handle
            newForm.Show()
        End If

    End Sub

    Private Sub TSB_Email_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Email.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_Email.ToString, "TopMenu Email")
        Email()
    End Sub

    Private Sub UseScannerBedToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UseScannerBed(0)
    End Sub
    ''' <summary>
    ''' Runs the scan dialog into the selected node's directory with the given scan type; all
    ''' failures, including a Nothing file name, are traced and shown in one message.
    ''' </summary>
    Private Sub UseScannerBed(iScanType As Integer)
        Try
            Call WriteToTraceListener("Documents in scanner starting scan dialog iScanType: " + iScanType.ToString())
            Dim newscan As New Scan(CType(iScanType, Int64), DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            newscan.ShowDialog()
            ' The list view is refreshed right after the dialog closes whatever its result, and
            ' again below once a scanned file has been recorded.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            Call WriteToTraceListener("Documents in scanner back from scan dialog newScan.sScanFileName: " + newscan.sScanFileName)
            ' Any result other than Cancel counts as a finished scan; an empty or whitespace file
            ' name still adds nothing.
            If newscan.DialogResult <> DialogResult.Cancel Then
                Dim sFile As String = newscan.sScanFileName
                Call WriteToTraceListener("Documents in scanner back from scan dialog sFile: " + sFile)
                ' If sScanFileName is Nothing, Trim throws, and the Catch below traces and reports it.
                If sFile.Trim() <> "" Then
                    ' A .dat file named after the scan is written beside it, e.g. sFile
                    ' "Scan001.pdf" gives "<folder>\Scan001.dat", with 0 and "Document Scanned" as
                    ' its entry.
                    Call AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sFile) & ".dat", 0, "Document Scanned")
                    ' The search entry's path is the node Tag plus a backslash plus the file name,
                    ' and the other arguments record the file name, its directory and its tree
                    ' location.
                    AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFile, sFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
                    DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
                    BringToFront()
                End If
            End If
        Catch ex As Exception
            Call WriteToTraceListener("Documents in scanner code")
            Call WriteToTraceListener("Documents in scanner code - exception: " + ex.ToString())
            If ex.InnerException IsNot Nothing Then
                Call WriteToTraceListener("Documents in scanner code - inner exception: " + ex.InnerException.ToString())
            End If
            MsgBox("Unable to complete scan: " & ex.Message & ".", MsgBoxStyle.Exclamation, "Scan Error")
        End Try
    End Sub

    ''' <summary>
    ''' Scan from Listview
    ''' </summary>
    Public Sub UseDocumentFeederToolStripLV(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Requires a selected list item with at least six subitems; the sixth column's text goes
        ' to Scan as its path argument with scan type 3, and nothing here catches errors.
        Dim newscan As New Scan(3, DdmListView1.SelectedItems(0).SubItems(5).Text)
        newscan.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        ' After the scan, the .dat record and search entry use the tree's selected node path, not
        ' the list item's text.
        If newscan.DialogResult <> DialogResult.Cancel Then
            Dim sFile As String = newscan.sScanFileName
            If sFile.Trim() <> "" Then
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sFile) & ".dat", 0, "Document Scanned")
                AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFile, sFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
                DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scan from Listview
    ''' </summary>
    Public Sub UseScannerBedToolStripLV(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same flow as the handler above but with scan type 2; an empty selection or too few
        ' subitems throws out of this handler.
        Dim newscan As New Scan(2, DdmListView1.SelectedItems(0).SubItems(5).Text)
        newscan.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If newscan.DialogResult <> DialogResult.Cancel Then
            Dim sFile As String = newscan.sScanFileName
            If sFile.Trim() <> "" Then
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sFile) & ".dat", 0, "Document Scanned")
                AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFile, sFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
                DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            End If
        End If
    End Sub

    Private Sub CopyToCDToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToCDToolStripMenuItem.Click
        ' The temporary folder is placed inside the selected node's directory.
        Dim burnStr As String = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & "DDMTempBurnFolder"

        If Not My.Computer.FileSystem.DirectoryExists(burnStr) Then
            MkDir(burnStr)
        End If

        Try
            ' The folder is created when missing and then removed with all its contents; only a
            ' failed removal is caught and reported.
            My.Computer.FileSystem.DeleteDirectory(burnStr, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch
            MsgBox("Unable to remove Burn Folder")
        End Try

    End Sub

    Private Sub AttachToEmailToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttachToEmailToolStripMenuItem.Click
        TSB_Email.PerformClick()
    End Sub
    Public Sub Run_AttachToEmailToolStripMenuItem()
        TSB_Email.PerformClick()
    End Sub
    Private Sub UseDocumentFeederToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UseDocumentFeeder()
    End Sub

    ''' <summary>
    ''' Scan type 1 into the selected node's directory with no Try block, so any exception from the
    ''' dialog or the file steps goes to the caller.
    ''' </summary>
    Private Sub UseDocumentFeeder()
        Dim newscan As New Scan(1, DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        newscan.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If newscan.DialogResult <> DialogResult.Cancel Then
            Dim sFile As String = newscan.sScanFileName
            If sFile.Trim() <> "" Then
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sFile) & ".dat", 0, "Document Scanned")
                AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFile, sFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
                DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            End If
        End If
    End Sub
    Private Sub UpdateManagerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateManagerToolStripMenuItem.Click
        Dim newupdateManager As New UpdateManager
        newupdateManager.ShowDialog()
    End Sub

    ''' <summary>
    ''' The main part of the split button behaves like its clipboard menu item.
    ''' </summary>
    Private Sub TSB_Copy_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Copy.ButtonClick
        CopyToClipboardToolStripMenuItem.PerformClick()
    End Sub
    Public Sub Run_CopyToClipboardToolStripMenuItem()
        CopyToClipboardToolStripMenuItem.PerformClick()
    End Sub

    Private Sub TSB_Drag_Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Drag_Off.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_Drag_Off.ToString, "TopMenu Drag Off")

        ' Only one of the two drag buttons is visible at a time, so the visible one always offers
        ' the opposite of the current state.
        TSB_Drag_Off.Visible = False
        TSB_Drag_On.Visible = True
        ' The choice is stored in the application settings, where other code can read it.
        My.Settings.TurnDragDropOn = False
    End Sub

    Private Sub TSB_Drag_On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Drag_On.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TSB_Drag_On.ToString, "TopMenu Drag On")

        TSB_Drag_Off.Visible = True
        TSB_Drag_On.Visible = False
        My.Settings.TurnDragDropOn = True
    End Sub

    Private Sub StatusScreenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim statusForm As New DortemexStatus
        statusForm.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub

    Private Sub UploadJobToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim DortemexUpload As New DorteMexJob
        DortemexUpload.ShowDialog()
    End Sub

    Private Sub HelpSystemF1ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpSystemF1ToolStripMenuItem.Click
        TSB_Help.PerformClick()
    End Sub

    Private Sub BatchUploadToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim batchForm As New DorteMexBatch
        batchForm.ShowDialog()
    End Sub

    Private Sub PasswordProtectionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordProtectionToolStripMenuItem.Click
        ' Forwards to the password protection button on the list view form held in
        ' ApplicationState.
        ApplicationState.FrmListView.LVWPasswordProtection.PerformClick()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        TSB_Exit.PerformClick()
    End Sub

    Private Sub LinkDocumentToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkDocumentToolStripMenuItem.Click
        TSB_Link_File.PerformClick()
    End Sub

    ''' <summary>
    ''' Logs the scan telemetry, then runs the scanner flow with scan type 0.
    ''' </summary>
    Private Sub UserScannerBedToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScanDocumentToolStripMenuItem.Click
        Call ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.ScanDocument.ToString, "TopMenu")

        UseScannerBed(0)
    End Sub

    ''' <summary>
    ''' This menu item uses UseScannerBed with type 1, so it gets that method's error handling, not
    ''' the unguarded UseDocumentFeeder.
    ''' </summary>
    Private Sub UseDocumentFeederToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseDocumentFeederToolStripMenuItem.Click
        UseScannerBed(1)
    End Sub

    Private Sub UploadToPortalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UploadToPortalToolStripMenuItem.Click
        ' Shows only an information message; the upload itself is done by drag-and-drop between
        ' panes.
        MsgBox("To upload, drag-and-drop files between the Contoso Documents pane and the SecureFilePro pane.", MsgBoxStyle.Information, "Upload to Portal")
    End Sub

    Private Sub TSB_DorteMex_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_DorteMex.DropDownOpening

    End Sub

    Private Sub GoToWebPortalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoToWebPortalToolStripMenuItem.Click

    End Sub

    Private Sub PublicUploadTSMI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PublicUploadTSMI.Click

    End Sub

    Private Sub PrivateUploadTSMI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrivateUploadTSMI.Click

    End Sub

End Class

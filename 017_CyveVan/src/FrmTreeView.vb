' Hosts the folder tree and its file list, keeping the right-click menu, status bar, toolbar and
' the FrmLanraFen connection object in step with the selected node. Selection flows through
' PerformAfterSelect, which refreshes the list view and, for client folders outside load time,
' hands folder and client details to oConnect. Menu items rename, delete, expand or back up the
' selected folder on disk and then mirror the change in the tree, while ShowHide switches between
' the full tree and one holding only the selected branch. Nearly every step branches on the shared
' SelectedDDM mode. Option Compare Text makes the = string comparisons below case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports DDMARCV
Imports System.Linq

Public Class FrmTreeView
    ''' <summary>
    ''' Numeric codes passed as the first argument to the Scan dialog by the two scan handlers
    ''' below.
    ''' </summary>
    Private Const DAT_DESCRIPTION As Long = 1&
    Private Const DAT_STATUS As Long = 2&
    Private Const DAT_VERIFY As Long = 3&
    ''' <summary>
    ''' List view showing the selected folder's files; it must be assigned before any node is
    ''' selected, since selection, rename and delete all call ShowFiles or read its items.
    ''' </summary>
    Public Property DdmListView1 As DDMListView
    ''' <summary>
    ''' Root folder handed to BuildTree when ShowHide rebuilds the full Archive Cabinet tree.
    ''' </summary>
    Public Property dataPath As String = ""
    Public Property pdataPath As String = ""
    Public Property portalLogin As String = ""
    ''' <summary>
    ''' Folder holding PTCHMGR2.EXE; GetUpdatesBTN_Click trims a trailing backslash before joining.
    ''' </summary>
    Public Property exeDir As String = ""

    Private Sub DdmTree1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles DdmTree1.AfterSelect
        PerformAfterSelect(e.Node)
    End Sub

    ''' <summary>
    ''' Public so other code, such as the collapse button, can replay selection logic. With isSearch
    ''' True both calls into oConnect are skipped, but the toolbar, status bar, file list, reselect
    ''' and focus still run.
    ''' </summary>
    Public Sub PerformAfterSelect(NodeCheck As TreeNode, Optional isSearch As Boolean = False)
        If NodeCheck Is Nothing Then Exit Sub
        ' Archive Cabinet passes the node depth so the toolbar can vary by level; the other modes
        ' pass True instead of a level.
        If SelectedDDM = WhichDDM.ArchiveCabinet Then
            FrmTopMenu.SetToolStripLevel(NodeCheck, NodeCheck.Level)
        Else
            FrmTopMenu.SetToolStripLevel(NodeCheck, True)
        End If
        ' The status bar shows FullPath, built from node texts joined by the tree's PathSeparator.
        FrmMain.FolderPathStatusBar.Text = NodeCheck.FullPath

        ' The file list is refreshed for every non-null node, before any of the load-time or
        ' client checks below.
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(NodeCheck))
        ' Client handling is skipped while FrmMain is still loading and for untagged nodes, except
        ' a node whose text is Clients in any case. And evaluates both sides rather than
        ' short-circuiting.
        If Not FrmMain.bOnLoad And (NodeCheck.Tag IsNot Nothing Or NodeCheck.Text = "Clients") Then

            If IsThisAClientFolder() Then
                ' The account number from FrmMain is what ConnectSet receives in its pdataPathTree
                ' slot.
                Dim pdataPathTree As String = FrmMain.acctNum
                ' The name of the first *.ddmpsp file in the client folder, else the selected
                ' client folder name; it is matched against ClientNodeName below and passed on to
                ' ConnectSet.
                Dim strClientFolder As String = GetSuggestedPath(True)
                ' Without a connection object nothing further happens, including the reselect and
                ' focus below.
                If Not FrmLanraFen.oConnect Is Nothing Then
                    Dim pdataPathFirmSet As String = DdmTree1.selectedClientFolder()
                    Dim pdataPathFirmSetWithoutDriveLetter As String = DdmTree1.GetClientFoldersPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode)
                    ' The tag may still be Nothing here when the node got through only by its
                    ' Clients text; assigning Nothing leaves the string Nothing.
                    Dim strClientID As String = ApplicationState.FrmTreeView.DdmTree1.SelectedNode.Tag
                    Dim bHasAmpersand As Boolean = False
                    Dim FF15ClientId As String = ""
                    ' The client ID and ampersand flag are only looked up in Client Drawer mode;
                    ' other modes send an empty ID and False.
                    If SelectedDDM = WhichDDM.ClientDrawer Then
                        ' Keeps entries of type Client whose node name equals the suggested path;
                        ' the = inside the query also follows Option Compare Text.
                        Dim matchingClients = From c In ApplicationState.ClientList
                                              Where c.ClientTypeReturn = Client.ClientType.Client AndAlso c.ClientNodeName = strClientFolder
                        ' Both queries are deferred, so Count and First each enumerate ClientList
                        ' again; only the first match supplies the ID, so duplicate node names
                        ' resolve to the earliest entry.
                        Dim selectedClients = From c In matchingClients
                                              Select c
                        If selectedClients.Count > 0 Then
                            ' String.Contains is an ordinal check; the flag is handed to
                            ' ConnectSet unchanged.
                            If selectedClients.First.ClientNodeName.Contains("&") Then
                                bHasAmpersand = True
                            End If
                            FF15ClientId = selectedClients.First.ClientId
                        End If
                    End If

                    ' Searches skip the connection call but still fall through to the reselect and
                    ' focus below.
                    If isSearch = False Then
                        FrmLanraFen.oConnect.ConnectSet(strClientFolder, FrmLanraFen, pdataPathTree, pdataPathFirmSet, pdataPathFirmSetWithoutDriveLetter, strClientID, bHasAmpersand, FF15ClientId, FrmMain.EROAccountNumber, FrmMain.EROPassword, FrmMain.pdataImportPath)
                    End If

                    If Not NodeCheck Is Nothing Then
                        ' Puts this node back as the selection and gives the tree keyboard focus
                        ' once the connection work is done.
                        DdmTree1.SelectedNode = NodeCheck
                        DdmTree1.Focus()
                    End If
                End If
            Else

                ' Non-client nodes, such as shallow Archive Cabinet levels or tags under
                ' ddm\general, ask the connection to prompt for a client, again only outside
                ' searches.
                If Not FrmLanraFen Is Nothing AndAlso Not FrmLanraFen.oConnect Is Nothing Then
                    If isSearch = False Then
                        FrmLanraFen.oConnect.ShowSFPSelectClientMessage()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the same select-client prompt, but only when ConnectCheckFirmAndLogin returns True for
    ''' the account number; oConnect must already exist.
    ''' </summary>
    Private Sub CheckloginBeforeShowSelectClientMessage()
        If FrmLanraFen.oConnect.ConnectCheckFirmAndLogin(FrmLanraFen, FrmMain.acctNum, Nothing) Then
            FrmLanraFen.oConnect.ShowSFPSelectClientMessage()
        End If
    End Sub

    ''' <summary>
    ''' Resets the context menu to offer only New Cabinet; NodeMouseClick sets its own visibility
    ''' for each mode and level.
    ''' </summary>
    Private Sub DdmTree1_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button.Equals(MouseButtons.Right) Then
            NewCabinetToolStripMenuItem.Visible = True
            NewDrawerForToolStripMenuItem.Visible = False
            NewFolderForToolStripMenuItem.Visible = False
            RenameToolStripMenuItem1.Visible = False
            DeleteToolStripMenuItem1.Visible = False
            BackupToolStripMenuItem.Visible = False
            ExpandFoldersToolStripMenuItem.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Chooses the selected-state icon before selection happens: image 2 for every Client Drawer
    ''' node, and in other modes image 2 below level 1 and image 0 at levels 0 and 1.
    ''' </summary>
    Private Sub DdmTree1_BeforeSelect(sender As Object, e As TreeViewCancelEventArgs) Handles DdmTree1.BeforeSelect
        If IsNothing(e.Node) Then
            Exit Sub
        End If
        If SelectedDDM = WhichDDM.ClientDrawer Then
            e.Node.SelectedImageIndex = 2
        Else
            If e.Node.Level > 1 Then
                e.Node.SelectedImageIndex = 2
            Else
                e.Node.SelectedImageIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking first selects the node, because every menu action works on SelectedNode;
    ''' captions are rebuilt from the node text on each click.
    ''' </summary>
    Private Sub DdmTree1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles DdmTree1.NodeMouseClick
        If e.Button.Equals(MouseButtons.Right) Then
            ' Modes other than these three leave the menu as it was last set.
            Select Case SelectedDDM
                Case WhichDDM.ClientDrawer, WhichDDM.DataExchange
                    DdmTree1.SelectedNode = e.Node
                    NewCabinetToolStripMenuItem.Visible = False
                    NewDrawerForToolStripMenuItem.Visible = False
                    NewFolderForToolStripMenuItem.Text = "New Folder for " & e.Node.Text
                    RenameToolStripMenuItem1.Text = "Rename " & e.Node.Text
                    DeleteToolStripMenuItem1.Text = "Delete " & e.Node.Text
                    BackupToolStripMenuItem.Text = "Backup " & e.Node.Text
                    ExpandFoldersToolStripMenuItem.Text = "Expand Client Folders " & e.Node.Text
                    ' In these two modes a root can only get a new folder or be expanded, and
                    ' Backup stays hidden at every level.
                    Select Case e.Node.Level
                        Case 0
                            NewFolderForToolStripMenuItem.Visible = True
                            ExpandFoldersToolStripMenuItem.Visible = True

                            ' The General root gets no expand item; the comparison ignores case.
                            If e.Node.Text = "General" Then
                                ExpandFoldersToolStripMenuItem.Visible = False
                            End If

                            RenameToolStripMenuItem1.Visible = False
                            DeleteToolStripMenuItem1.Visible = False
                            BackupToolStripMenuItem.Visible = False
                        Case 1
                            NewFolderForToolStripMenuItem.Visible = True
                            RenameToolStripMenuItem1.Visible = True
                            DeleteToolStripMenuItem1.Visible = True
                            BackupToolStripMenuItem.Visible = False
                            ExpandFoldersToolStripMenuItem.Visible = True
                        Case Else
                            NewFolderForToolStripMenuItem.Visible = True
                            RenameToolStripMenuItem1.Visible = True
                            DeleteToolStripMenuItem1.Visible = True
                            ExpandFoldersToolStripMenuItem.Visible = True
                            BackupToolStripMenuItem.Visible = False
                    End Select

                Case WhichDDM.ArchiveCabinet
                    DdmTree1.SelectedNode = e.Node
                    NewCabinetToolStripMenuItem.Text = "New Cabinet"
                    NewDrawerForToolStripMenuItem.Text = "New Drawer for " & e.Node.Text
                    NewFolderForToolStripMenuItem.Text = "New Folder for " & e.Node.Text
                    ExpandFoldersToolStripMenuItem.Text = "Expand Client Folders " & e.Node.Text
                    RenameToolStripMenuItem1.Text = "Rename " & e.Node.Text
                    DeleteToolStripMenuItem1.Text = "Delete " & e.Node.Text
                    BackupToolStripMenuItem.Text = "Backup " & e.Node.Text

                    ' Cabinet and drawer creation are offered only at level 0, folder creation
                    ' from level 1 down.
                    Select Case e.Node.Level
                        Case 0
                            NewCabinetToolStripMenuItem.Visible = True
                            NewDrawerForToolStripMenuItem.Visible = True
                            ExpandFoldersToolStripMenuItem.Visible = False
                            NewFolderForToolStripMenuItem.Visible = False
                            ' The CLIENTS root, matched in any case, can be neither renamed nor
                            ' deleted; other roots can.
                            If e.Node.Text.ToUpper = "CLIENTS" Then
                                RenameToolStripMenuItem1.Visible = False
                                DeleteToolStripMenuItem1.Visible = False
                            Else
                                RenameToolStripMenuItem1.Visible = True
                                DeleteToolStripMenuItem1.Visible = True
                                ExpandFoldersToolStripMenuItem.Visible = False
                            End If
                            BackupToolStripMenuItem.Visible = True
                        Case 1
                            NewCabinetToolStripMenuItem.Visible = False
                            NewDrawerForToolStripMenuItem.Visible = False
                            NewFolderForToolStripMenuItem.Visible = True
                            ' Level-one nodes whose text is a single character, e.g. A, keep
                            ' Delete but lose Rename.
                            If e.Node.Text.Length = 1 Then
                                RenameToolStripMenuItem1.Visible = False
                            Else
                                RenameToolStripMenuItem1.Visible = True
                            End If
                            DeleteToolStripMenuItem1.Visible = True
                            BackupToolStripMenuItem.Visible = True
                            ExpandFoldersToolStripMenuItem.Visible = False
                        Case Else
                            NewCabinetToolStripMenuItem.Visible = False
                            NewDrawerForToolStripMenuItem.Visible = False
                            NewFolderForToolStripMenuItem.Visible = True
                            RenameToolStripMenuItem1.Visible = True
                            DeleteToolStripMenuItem1.Visible = True
                            BackupToolStripMenuItem.Visible = True
                            ExpandFoldersToolStripMenuItem.Visible = True
                    End Select
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Starts PTCHMGR2.EXE with the arguments shown and closes this form only when Process.Start
    ''' returns a process. Trimming first makes both C:\App\ and C:\App give C:\App\PTCHMGR2.EXE.
    ''' </summary>
    Private Sub GetUpdatesBTN_Click(sender As Object, e As EventArgs)
        Dim iret As Object
        iret = Process.Start(exeDir.TrimEnd("\"c) & "\PTCHMGR2.EXE", "DRKDMS.EXE UPDATE")
        If Not IsNothing(iret) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' These context items trigger the matching FrmTopMenu items, so both menus run the same
    ''' handlers.
    ''' </summary>
    Private Sub NewCabinetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewCabinetToolStripMenuItem.Click
        FrmTopMenu.NewCabinetF2ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NewDrawerForToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewDrawerForToolStripMenuItem.Click
        FrmTopMenu.NewDrawerF3ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub NewFolderForToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewFolderForToolStripMenuItem.Click
        FrmTopMenu.NewFolderF4ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub ExpandFoldersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExpandFoldersToolStripMenuItem.Click
        ' Expands every descendant of the node chosen by the right-click.
        DdmTree1.SelectedNode.ExpandAll()
    End Sub

    Private Sub RenameToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem1.Click
        Dim strBox As String
        ' InputBox returns an empty string on Cancel, so cancelling and clearing the box both do
        ' nothing.
        strBox = InputBox("Enter the new name for " & DdmTree1.SelectedNode.Text & ".", "Rename", DdmTree1.SelectedNode.Text)

        If Not String.IsNullOrEmpty(strBox) Then
            Try
                ' The sibling path is the node's disk path up to its last backslash plus the new
                ' name, e.g. C:\Data\A\Smith renamed to Jones checks C:\Data\A\Jones. Typing the
                ' current name unchanged also lands here, since that folder exists.
                If My.Computer.FileSystem.DirectoryExists(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).Remove(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).LastIndexOf("\")) & "\" & strBox) Then
                    MsgBox("A folder with the new name already exists.  Please try again.", MsgBoxStyle.Critical, "Rename Error")
                Else
                    ' RenameDirectory takes only the new name, not a full path; IO errors from it
                    ' or from the check fall into the catch blocks, leaving the node untouched.
                    My.Computer.FileSystem.RenameDirectory(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), strBox)
                    DdmTree1.SelectedNode.Text = strBox
                    DdmTree1.SelectedNode.Name = strBox
                    DdmTree1.SelectedNode.Tag = DdmTree1.getPathFromNode(DdmTree1.SelectedNode).Remove(DdmTree1.getPathFromNode(DdmTree1.SelectedNode).LastIndexOf("\")) & "\" & strBox

                    ' FullPath is captured after the rename but before Sort, which can move the
                    ' node, so selectTreeNodeFromPath can find it again by its new path.
                    Dim s As String = DdmTree1.SelectedNode.FullPath
                    DdmTree1.Sort()
                    DdmTree1.selectTreeNodeFromPath(s, False)

                    ' The tag records the new name, then the click is logged under the current
                    ' session GUID.
                    FrmMain._telemetryLogger.LogAddTag("Folder Renamed", strBox)
                    FrmMain._telemetryLogger.LogButtonClick(FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.Rename_Folder.ToString, "Rename-Folder")
                End If
            Catch ex As IO.IOException
                MsgBox("Unable to rename folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Rename Error")
            Catch ex As Exception
                MsgBox("Unable to rename folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Rename Error")
            End Try
            ' The file list is refreshed whether or not the rename succeeded.
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        End If
    End Sub

    Private Sub DeleteToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem1.Click

        ' Deletion requires no subdirectories on disk and no items in the list view; And evaluates
        ' both sides.
        If My.Computer.FileSystem.GetDirectories(DdmTree1.getPathFromNode(DdmTree1.SelectedNode)).Count = 0 And DdmListView1.Items.Count = 0 Then
            ' With DeleteAllContents the call does not fail on files still inside the folder.
            My.Computer.FileSystem.DeleteDirectory(DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileIO.DeleteDirectoryOption.DeleteAllContents)

            ' Read before Remove, because afterwards SelectedNode refers to another node or
            ' Nothing.
            Dim strFolderName As String = DdmTree1.SelectedNode.Text
            DdmTree1.SelectedNode.Remove()

            FrmMain._telemetryLogger.LogAddTag("Folder Deleted", strFolderName)
            FrmMain._telemetryLogger.LogButtonClick(FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.Delete_Folder.ToString, "Delete-Folder")

        Else
            MsgBox("To delete " & DdmTree1.SelectedNode.Text & ", you must first delete its subitems.", MsgBoxStyle.Critical, "Delete Is Not Allowed")
        End If

    End Sub


    Private Sub UseScannerBedToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        ' Scans for the first selected list item, whose full file path is taken from subitem 5.
        Dim Scn As New Scan(DAT_STATUS, DdmListView1.SelectedItems(0).SubItems(5).Text)
        Scn.ShowDialog()
        ' The list is rebuilt after the dialog, whatever its result.
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If Scn.DialogResult <> DialogResult.Cancel Then
            ' The .dat path swaps the extension text, e.g. C:\x\doc.pdf becomes C:\x\doc.dat; the
            ' note is written only when the dialog was not cancelled.
            FrmTopMenu.AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
        End If
    End Sub


    Private Sub UseDocumentFeederToolStripMenuItem2_Click(sender As Object, e As EventArgs)
        ' Same flow as the scanner-bed handler, but Scan receives DAT_VERIFY.
        Dim Scn As New Scan(DAT_VERIFY, DdmListView1.SelectedItems(0).SubItems(5).Text)
        Scn.ShowDialog()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        If Scn.DialogResult <> DialogResult.Cancel Then
            FrmTopMenu.AddDatInfo(DdmListView1.SelectedItems(0).SubItems(5).Text.Replace(Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text), ".dat"), 0, "Document Scanned")
        End If
    End Sub

    Private Sub FrmTreeViewArchive_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The collapse button is hidden and disabled in Client Drawer mode and offered in the
        ' others.
        If SelectedDDM = WhichDDM.ClientDrawer Then
            ButtonCollapse.Visible = False
            ButtonCollapse.Enabled = False
        Else
            ButtonCollapse.Visible = True
            ButtonCollapse.Enabled = True
        End If

    End Sub

    Private Sub FrmTreeViewArchive_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' bLoadNewView is a shared flag consumed once: the first Shown after it is set calls
        ' FrmMain.ShowNordeTra and clears it.
        If bLoadNewView = True Then
            FrmMain.ShowNordeTra(False, True)
            bLoadNewView = False
        End If
    End Sub
    Private Sub LogInOutLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LogInOutLink.LinkClicked
        ' Only the Log Out caption acts; while the link reads Log In this handler does nothing.
        ' The half-second wait cursor blocks the UI thread.
        If LogInOutLink.Text = "Log Out" Then
            Cursor = Cursors.WaitCursor
            Threading.Thread.Sleep(500)
            Cursor = Cursors.Default
            LogOutPortal()
        End If

    End Sub


    ''' <summary>
    ''' Public so other code can log out; resets the label, link caption and FrmMain.portalUserName,
    ''' then removes preparerName through PreparerSFPXML.
    ''' </summary>
    Public Sub LogOutPortal()
        PortalLoginStatusLBL.Text = "Logged out"
        LogInOutLink.Text = "Log In"
        FrmMain.portalUserName = ""
        Dim obj As New PreparerSFPXML
        obj.RemoveSFPPreparer(preparerName)
    End Sub

    Private Sub myTreeView_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles DdmTree1.DrawNode
        ' DrawDefault leaves painting to the TreeView; this handler matters only when DrawMode is
        ' set to an owner-draw value.
        e.DrawDefault = True

    End Sub

    ''' <summary>
    ''' Widens a node's rectangle to fit its tag text drawn in tagFont; nodes without a tag keep
    ''' their normal bounds.
    ''' </summary>
    Private Function NodeBounds(node As TreeNode) As Rectangle
        ' Set the return value to the normal node bounds.
        Dim bounds As Rectangle = node.Bounds
        If node.Tag IsNot Nothing Then
            ' Retrieve a Graphics object from the TreeView handle
            ' and use it to calculate the display width of the tag.
            Dim _Graphics As Graphics = DdmTree1.CreateGraphics()
            ' Measured width plus 6 pixels of padding, truncated to an integer.
            Dim tagWidth As Integer = CInt(_Graphics.MeasureString(node.Tag.ToString(), tagFont).Width) + 6
            ' Adjust the node bounds using the calculated value.
            bounds.Offset(tagWidth \ 2, 0)
            ' Shifting right by half, then inflating by half on each side, keeps the left edge and
            ' adds the full width on the right: a 100-wide node with a 40-wide tag spans 140
            ' pixels from the same left edge.
            bounds = Rectangle.Inflate(bounds, (tagWidth \ 2), 0)
            _Graphics.Dispose()
        End If
        Return bounds
    End Function

    ''' <summary>
    ''' Field initialisers run before the constructor body, so the font exists before
    ''' InitializeComponent.
    ''' </summary>
    Private tagFont As New Font("Helvetica", 8, FontStyle.Bold)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub TVWContextMenu_Opening(sender As Object, e As CancelEventArgs) Handles TVWContextMenu.Opening

    End Sub

    Private Sub ShowHideBTN_Click(sender As Object, e As EventArgs) Handles ShowHideBTN.Click
        ' The caption names the next action: Show restores the full tree and flips to Hide; Hide
        ' narrows it and flips back to Show.
        If ShowHideBTN.Text = "Show" Then
            ShowHideBTN.Text = "Hide"
            ShowHide(True)
        Else
            ShowHideBTN.Text = "Show"
            ShowHide(False)
        End If
    End Sub

    ''' <summary>
    ''' False narrows the tree to the selected branch, True restores it; both key on the selected
    ''' node's FullPath so the selection survives.
    ''' </summary>
    Public Sub ShowHide(Show As Boolean)

        If Show Then
            If DdmTree1.SelectedNode IsNot Nothing Then
                Dim path = DdmTree1.SelectedNode.FullPath
                If path IsNot Nothing Then
                    ' Archive Cabinet rebuilds the whole tree from dataPath rather than restoring
                    ' saved nodes.
                    If SelectedDDM = WhichDDM.ArchiveCabinet Then
                        DdmTree1.SelectedImageIndex = 0
                        DdmTree1.BuildTree(dataPath)
                        DdmTree1.selectTreeNodeFromPath(path, False)

                    Else

                        DdmTree1.SelectedImageIndex = 2
                        DdmTree1.Nodes.Clear()
                        ' BeginUpdate and SuspendLayout are matched by EndUpdate and ResumeLayout
                        ' in both branches below.
                        DdmTree1.BeginUpdate()
                        DdmTree1.SuspendLayout()
                        ' treeViewList holds the roots saved by the hide branch; without it the
                        ' tree is rebuilt from FrmMain.WCDataPath and DBFFile with
                        ' bSingleClientMode set first.
                        If Not treeViewList Is Nothing Then

                            For Each n As TreeNode In treeViewList
                                ' The saved TreeNode objects are re-added as they are; Nodes.Clear
                                ' above detached them, since a node still in a tree cannot be
                                ' added again.
                                DdmTree1.Nodes.Add(n)
                            Next n
                            DdmTree1.ResumeLayout()
                            DdmTree1.EndUpdate()

                            DdmTree1.selectTreeNodeFromPath(path, False)
                        Else
                            FrmMain.bSingleClientMode = True
                            DdmTree1.SelectedImageIndex = 2
                            DdmTree1.BuildTreeWC(FrmMain.WCDataPath, FrmMain.DBFFile, False)
                            DdmTree1.selectTreeNodeFromPath(path, False)
                            DdmTree1.ResumeLayout()
                            DdmTree1.EndUpdate()
                            DdmTree1.Refresh()
                        End If

                    End If

                End If

            End If

        Else
            If DdmTree1.SelectedNode IsNot Nothing Then
                If SelectedDDM = WhichDDM.ArchiveCabinet Then
                    Dim TemporaryNode As TreeNode = Nothing
                    Dim NodeSelected = DdmTree1.SelectedNode
                    Dim Path = NodeSelected.FullPath
                    Dim bHasBeginningSlash As Boolean = False
                    Dim NewRootNode As TreeNode = Nothing
                    If NodeSelected IsNot Nothing Then
                        ' bIsSearchTree stays True while the tree is cleared and rebuilt around
                        ' the selected path, and is lowered at the end.
                        bIsSearchTree = True
                        DdmTree1.Nodes.Clear()
                        DdmTree1.BeginUpdate()
                        DdmTree1.CollapseAll()
                        'Add the path en route, and change the tree structure to look like we're showing only part of the data file
                        Dim root = ApplicationCode.AddFullPathToTreeView(DdmTree1, Path, bHasBeginningSlash, NewRootNode)

                        ' AddFullPathToTreeView rebuilds the nodes along Path; the node it returns
                        ' is selected and filled by PopulateTreeViewToLevel1 from its tag.
                        TemporaryNode = root
                        'new root node code
                        If Not TemporaryNode Is Nothing Then
                            ' Assigning SelectedNode raises AfterSelect, so PerformAfterSelect
                            ' runs for this node while bIsSearchTree is still True.
                            DdmTree1.SelectedNode = TemporaryNode
                            PopulateTreeViewToLevel1(TemporaryNode.Tag, TemporaryNode, False)
                        End If
                        DdmTree1.EndUpdate()
                        DdmTree1.Refresh()
                        bIsSearchTree = False
                    End If

                Else
                    ' Climbs to the root of the selected node, saves every root in treeViewList
                    ' for ShowHide(True), then removes the other roots so only that root's branch
                    ' remains.
                    Dim tn As TreeNode = DdmTree1.SelectedNode
                    While Not IsNothing(tn.Parent)
                        tn = tn.Parent
                    End While
                    treeViewList = New List(Of TreeNode)()
                    For Each root As TreeNode In DdmTree1.Nodes
                        treeViewList.Add(root)
                    Next
                    ' One slot per root except the kept one: five roots give New Integer(3), four
                    ' entries.
                    Dim nodeIndexArray = New Integer(DdmTree1.Nodes.Count - 2) {}
                    Dim indexCounter = 0
                    For Each root As TreeNode In DdmTree1.Nodes
                        If Not tn.Equals(root) Then
                            nodeIndexArray(indexCounter) = root.Index
                            indexCounter += 1
                        End If
                    Next
                    DdmTree1.BeginUpdate()
                    ' Indices are removed highest first so each removal leaves the remaining
                    ' positions valid; with roots 0 to 4 and root 2 kept, 4, 3, 1 and 0 go in that
                    ' order.
                    For Each i As Integer In nodeIndexArray.Reverse()
                        DdmTree1.Nodes.RemoveAt(i)
                    Next
                    DdmTree1.EndUpdate()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the name, without extension, of the first *.ddmpsp file in the selected node's
    ''' client folder, e.g. Smith.ddmpsp gives Smith, or the selected client folder name when the
    ''' folder is missing or holds none. GetFiles does not guarantee an order, so with several such
    ''' files any of them may be used.
    ''' </summary>
    Public Function GetSuggestedPath() As String
        Dim suggestedPath As String = ""
        Dim dinfo As New DirectoryInfo(ApplicationState.FrmTreeView.DdmTree1.GetClientFoldersPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode))
        If My.Computer.FileSystem.DirectoryExists(dinfo.FullName) Then
            Dim fi() As FileInfo = dinfo.GetFiles("*.ddmpsp")
            If Not fi.Count <= 0 Then
                suggestedPath = Path.GetFileNameWithoutExtension(fi(0).Name)
            Else
                suggestedPath = ApplicationState.FrmTreeView.DdmTree1.selectedClientFolder()
            End If
        Else
            suggestedPath = ApplicationState.FrmTreeView.DdmTree1.selectedClientFolder()
        End If
        Return suggestedPath
    End Function

    ''' <summary>
    ''' Same lookup as the parameterless overload, but reaches the folder through this form's
    ''' GetClientFoldersPathFromNode wrapper.
    ''' </summary>
    Public Function GetSuggestedPath(bForSFP As Boolean) As String
        Dim suggestedPath As String = ""
        Dim pdataPathFirmSet As String = ""
        Dim pdataPathFirmSetWithoutDriveLetter As String = ""
        pdataPathFirmSet = ApplicationState.FrmTreeView.DdmTree1.GetClientFoldersPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode)
        pdataPathFirmSetWithoutDriveLetter = GetClientFoldersPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode)
        Dim dinfo As New DirectoryInfo(pdataPathFirmSetWithoutDriveLetter)
        If My.Computer.FileSystem.DirectoryExists(dinfo.FullName) Then
            Dim fi() As FileInfo = dinfo.GetFiles("*.ddmpsp")
            If Not fi.Count <= 0 Then
                suggestedPath = Path.GetFileNameWithoutExtension(fi(0).Name)
            Else
                suggestedPath = ApplicationState.FrmTreeView.DdmTree1.selectedClientFolder()

            End If
        Else
            suggestedPath = ApplicationState.FrmTreeView.DdmTree1.selectedClientFolder()

        End If
        Return suggestedPath
    End Function

    ''' <summary>
    ''' Forwards to the tree reached through ApplicationState.FrmTreeView, the shared instance,
    ''' rather than this instance's own DdmTree1.
    ''' </summary>
    Public Function GetClientFoldersPathFromNode(tn As TreeNode) As String
        Return ApplicationState.FrmTreeView.DdmTree1.GetClientFoldersPathFromNode(tn)
    End Function


    ''' <summary>
    ''' Returns False when nothing is selected.
    ''' </summary>
    Public Function IsThisAClientFolder() As Boolean
        Dim thisIsClientFolder As Boolean = False
        If DdmTree1.SelectedNode Is Nothing Then
            Return thisIsClientFolder
        Else
            Dim strFullPath As String = DdmTree1.SelectedNode.FullPath
            If SelectedDDM = WhichDDM.ArchiveCabinet Then
                ' In Archive Cabinet mode a node counts when its FullPath splits into more than
                ' two parts: Clients\A\Smith gives 3 and counts, Clients\A gives 2 and does not.
                If Split(strFullPath, "\").Count > 2 Then
                    thisIsClientFolder = True
                End If
            Else
                ' Other modes test the tag, lowercased, for ddm\general, so the selected node must
                ' carry a tag here.
                If DdmTree1.SelectedNode.Tag.ToString.ToLower.Contains("ddm\general") Then
                    thisIsClientFolder = False
                Else
                    thisIsClientFolder = True
                End If
            End If
            Return thisIsClientFolder
        End If
    End Function

    Private Sub ButtonCollapse_Click(sender As Object, e As EventArgs) Handles ButtonCollapse.Click
        ' Collapses everything, replays selection handling for the current node, and resets the
        ' caption so the next press calls ShowHide(True).
        DdmTree1.CollapseAll()
        PerformAfterSelect(DdmTree1.SelectedNode)
        If ShowHideBTN.Text = "Hide" Then ShowHideBTN.Text = "Show"
    End Sub

    ''' <summary>
    ''' Window handle of the last Backup form shown; IntPtr.Zero until the first backup.
    ''' </summary>
    Dim backupFormHandle As IntPtr
    Private Sub BackupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackupToolStripMenuItem.Click
        ' A Backup form is constructed on every click, even when an existing one is only brought
        ' forward.
        Dim frm As New Backup(DdmTree1.SelectedNode.FullPath)
        ' Control.FromHandle returns Nothing once that window is destroyed, so after the form
        ' closes a new one is shown.
        If Control.FromHandle(backupFormHandle) IsNot Nothing Then
            Control.FromHandle(backupFormHandle).BringToFront()
        Else
            ' Reading Handle creates the window so it can be recorded before Show.
            backupFormHandle = frm.Handle
            frm.Show()
            Dim path As String = DdmTree1.SelectedNode.FullPath
            FrmMain._telemetryLogger.LogAddTag("Folder backup", path)
            FrmMain._telemetryLogger.LogButtonClick(FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.Backup_Folder.ToString, "Backup-Folder")
        End If

    End Sub

End Class

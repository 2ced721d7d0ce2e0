Imports System.Collections.Specialized
Imports System.IO

''' <summary>
''' Drag and drop between the cabinet tree and the documents list: files dropped on a tree folder or
''' on the list are copied (or, for a drag from the list with the left button, moved) into that
''' folder; a right-button drag asks Copy or Move through the control's drag menu.
''' </summary>
Public Class DragDropDDM

    ''' <summary>
    ''' The one tree node DragOver has painted in highlight colours, or Nothing. It is Shared, so it
    ''' is one slot for every tree. Unhighlight clears it. DragOver compares against it so it can
    ''' skip repainting while the mouse stays on the same node.
    ''' </summary>
    Private Shared highlighted As TreeNode

    ''' <summary>The files a drag carries (Explorer's FileDrop list).</summary>
    Public Shared Function DraggedFiles(e As DragEventArgs) As StringCollection
        ' Delegates to FileList, so a drop and a clipboard paste read the FileDrop data the same
        ' way.
        Return FileList(e.Data)
    End Function

    ''' <summary>
    ''' The FileDrop list a drag or the clipboard holds (empty when none). Mono's
    ''' Clipboard.GetFileDropList fails on the list Copy and Cut put there (an array) and gives
    ''' Nothing for an empty clipboard, so Paste reads it here.
    ''' </summary>
    Public Shared Function FileList(data As IDataObject) As StringCollection
        ' The result is never Nothing, so callers can test Count = 0 when there are no files.
        Dim files As New StringCollection
        If data IsNot Nothing AndAlso data.GetDataPresent(DataFormats.FileDrop) Then
            Dim list As Object = data.GetData(DataFormats.FileDrop)
            ' Two shapes are accepted: a StringCollection is copied item by item, and anything
            ' else is cast to a String array, such as the files.ToArray() that ItemDragLV puts in
            ' its DataObject.
            If TypeOf list Is StringCollection Then
                For Each f As String In CType(list, StringCollection)
                    files.Add(f)
                Next
            ElseIf list IsNot Nothing Then
                files.AddRange(CType(list, String()))
            End If
        End If
        Return files
    End Function

    ''' <summary>Copies (or moves) each file into folder, keeping a .dat history beside it; returns the count.</summary>
    Public Shared Function TransferFiles(files As StringCollection, folder As String, move As Boolean) As Integer
        Dim count As Integer = 0
        ' Nothing to transfer or no destination returns 0 without touching the disk.
        If files Is Nothing OrElse String.IsNullOrEmpty(folder) Then Return 0
        For Each f As String In files
            ' Missing sources are skipped and not counted.
            If Not File.Exists(f) Then Continue For
            Dim target As String = Path.Combine(folder, Path.GetFileName(f))
            ' Full paths are compared case-insensitively so that dropping a file on its own folder
            ' is skipped. For example, C:\Docs\a.pdf dropped on C:\Docs gives a target of
            ' C:\Docs\a.pdf. Without this check, a move would copy the file onto itself and then
            ' delete it.
            If String.Equals(Path.GetFullPath(f), Path.GetFullPath(target), StringComparison.OrdinalIgnoreCase) Then Continue For
            ' Any answer but Yes leaves the existing file alone, and the file is not counted.
            If File.Exists(target) AndAlso MsgBox(Path.GetFileName(f) & " already exists. Replace it?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Drag And Drop") <> MsgBoxResult.Yes Then Continue For
            ' The history file sits beside the document with a .dat extension, so C:\Docs\a.pdf
            ' has C:\Docs\a.dat. The EndsWith(".dat") tests below stop a dragged .dat from being
            ' treated as its own history.
            Dim dat As String = Path.ChangeExtension(f, "dat")
            If move Then
                ' A move is a copy (overwriting, since the user already agreed) followed by
                ' deleting the source.
                File.Copy(f, target, True)
                File.Delete(f)
                ' The history follows the document to the target's .dat name and is removed from
                ' the old folder.
                If File.Exists(dat) AndAlso Not f.ToLower.EndsWith(".dat") Then File.Copy(dat, Path.ChangeExtension(target, "dat"), True) : File.Delete(dat)
            Else
                File.Copy(f, target, True)
                If File.Exists(dat) AndAlso Not f.ToLower.EndsWith(".dat") Then File.Copy(dat, Path.ChangeExtension(target, "dat"), True)
            End If
            ' The entry is written at the target path with action 0, after the copy, so on a move
            ' it lands in the .dat that was just carried over.
            ApplicationState.FrmTopMenu.AddDatInfo(target, 0, If(move, "Document Moved", "Document Copied"))
            ' The new file is registered in the directory search list under its name and folder.
            AddToDirectorySearchList(target, Path.GetFileName(target), folder, FileType.Filetype, "")
            ' Only files actually written are counted, so the return is the number transferred.
            count += 1
        Next
        Return count
    End Function

    Private Shared Function NodeAt(tree As TreeView, e As DragEventArgs) As TreeNode
        ' DragEventArgs X and Y are screen coordinates, so they are converted to tree-client
        ' coordinates. The result is Nothing when the point is not over a node.
        Return tree.GetNodeAt(tree.PointToClient(New Point(e.X, e.Y)))
    End Function

    Private Shared Function FolderOf(tree As TreeView, node As TreeNode) As String
        ' A DDMTree builds the folder path from the node. Any other TreeView must keep the folder
        ' path in the node's Tag.
        If TypeOf tree Is DDMTree Then Return CType(tree, DDMTree).getPathFromNode(node)
        Return CStr(node.Tag)
    End Function

    Private Shared Sub Unhighlight()
        If highlighted IsNot Nothing Then
            ' Color.Empty returns the node to the tree's own colours.
            highlighted.BackColor = Color.Empty
            highlighted.ForeColor = Color.Empty
            highlighted = Nothing
        End If
    End Sub

    ''' <summary>Drop on a tree folder. Archive trees take only copies.</summary>
    Public Shared Sub DragDrop(sender As Object, e As DragEventArgs, lv As DDMListView, isArchive As Boolean)
        Dim tree As TreeView = CType(sender, TreeView)
        Dim node As TreeNode = NodeAt(tree, e)
        ' The DragOver highlight is cleared first, even when the drop misses every node.
        Unhighlight()
        If node Is Nothing Then Exit Sub
        Dim files As StringCollection = DraggedFiles(e)
        If files.Count = 0 Then Exit Sub
        ' rightButton was captured in DragEnter from KeyState. With the right button, the transfer
        ' waits for the drag menu: the files and the node are parked on the menu, and the node is
        ' coloured directly rather than through highlighted, so only TreeMenuTransfer clears it.
        If TypeOf tree Is DDMTree AndAlso CType(tree, DDMTree).rightButton Then
            ' The drag menu asks Copy or Move; its items call MoveDragItemClick / CopyDragItemClick.
            Dim tv As DDMTree = CType(tree, DDMTree)
            tv.DragDropContext1.files = files
            tv.DragDropContext1.destinationNode = node
            node.BackColor = SystemColors.Highlight
            node.ForeColor = SystemColors.HighlightText
            tv.DragDropContext1.Show(tv, tv.PointToClient(New Point(e.X, e.Y)))
            Exit Sub
        End If
        ' Move needs all four: a non-archive tree, a list view, its moveFlag (a left-button drag
        ' started in that list) and Move in the effect. A left drag from the list onto a normal
        ' tree moves; the same drag onto an archive tree, or a drop from Explorer, copies.
        Dim move As Boolean = (Not isArchive) AndAlso lv IsNot Nothing AndAlso lv.moveFlag AndAlso (e.Effect And DragDropEffects.Move) = DragDropEffects.Move
        TransferFiles(files, FolderOf(tree, node), move)
        ' moveFlag is reset here as well as in ItemDragLV, so a later outside drop is not taken
        ' for a move.
        If lv IsNot Nothing Then lv.moveFlag = False
        RefreshList(lv)
    End Sub

    Public Shared Sub DragEnter(sender As Object, e As DragEventArgs, lv As DDMListView)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' No FileDrop data gives None, so the tree never raises DragDrop for it. KeyState bit
            ' 2 is the right mouse button, read at entry and kept on the tree for DragDrop.
            e.Effect = If(lv IsNot Nothing AndAlso lv.moveFlag, DragDropEffects.Move, DragDropEffects.Copy)
            If TypeOf sender Is DDMTree Then CType(sender, DDMTree).rightButton = (e.KeyState And 2) = 2
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>Highlights the folder under the mouse.</summary>
    Public Shared Sub DragOver(sender As Object, e As DragEventArgs, highlight As Boolean)
        Dim node As TreeNode = NodeAt(CType(sender, TreeView), e)
        ' While the mouse stays over the same node, nothing is repainted.
        If node Is highlighted Then Exit Sub
        Unhighlight()
        ' With highlight False, or off every node, the old highlight is only cleared.
        If highlight AndAlso node IsNot Nothing Then
            node.BackColor = SystemColors.Highlight
            node.ForeColor = SystemColors.HighlightText
            highlighted = node
        End If
    End Sub

    Public Shared Sub DragLeave(sender As Object, e As EventArgs)
        ' Leaving the tree drops the highlight so no node stays coloured.
        Unhighlight()
    End Sub

    ''' <summary>Drag menu of the tree: move or copy the pending files to its destination folder.</summary>
    Public Shared Sub MoveDragItemClick(sender As Object, e As EventArgs, lv As DDMListView)
        TreeMenuTransfer(sender, lv, True)
    End Sub

    Public Shared Sub CopyDragItemClick(sender As Object, e As EventArgs, lv As DDMListView)
        TreeMenuTransfer(sender, lv, False)
    End Sub

    Private Shared Sub TreeMenuTransfer(sender As Object, lv As DDMListView, move As Boolean)
        ' Only a DragDropContext holding a destination from DragDrop can act. Any other owner, or
        ' a menu with no node, does nothing.
        Dim menu As DragDropContext = TryCast(CType(sender, ToolStripItem).Owner, DragDropContext)
        If menu Is Nothing OrElse menu.destinationNode Is Nothing Then Exit Sub
        Dim tree As TreeView = menu.destinationNode.TreeView
        ' After a first click the files are Nothing, so a repeat click transfers nothing.
        TransferFiles(menu.files, FolderOf(tree, menu.destinationNode), move)
        menu.destinationNode.BackColor = Color.Empty
        menu.destinationNode.ForeColor = Color.Empty
        ' The pending state is cleared and rightButton is reset, so the next drop starts fresh.
        menu.files = Nothing
        If TypeOf tree Is DDMTree Then CType(tree, DDMTree).rightButton = False
        RefreshList(lv)
    End Sub

    ''' <summary>A drag from the documents list carries the chosen files' paths (column 5).</summary>
    Public Shared Sub ItemDragLV(sender As Object, e As ItemDragEventArgs, tree As DDMTree)
        Dim lv As DDMListView = CType(sender, DDMListView)
        ' With the TurnDragDropOn setting off, no drag starts at all.
        If Not My.Settings.TurnDragDropOn Then Exit Sub
        Dim files As New List(Of String)
        For Each item As ListViewItem In lv.SelectedItems
            ' Column 5 ("Location") holds each document's full path.
            files.Add(item.SubItems(5).Text)
        Next
        If files.Count = 0 Then Exit Sub
        ' A left-button drag is marked as a move for the tree's DragDrop; a right-button drag is
        ' not.
        lv.moveFlag = (e.Button = MouseButtons.Left)
        ' DoDragDrop returns only when the drop is over, so the reset on the next line runs after
        ' DragDrop or the drag menu has read moveFlag.
        lv.DoDragDrop(New DataObject(DataFormats.FileDrop, files.ToArray()), DragDropEffects.Copy Or DragDropEffects.Move)
        lv.moveFlag = False
    End Sub

    Public Shared Sub DragEnterLV(sender As Object, e As DragEventArgs, tree As DDMTree)
        Dim lv As DDMListView = CType(sender, DDMListView)
        ' As on the tree, KeyState bit 2 records the right button for DragDropLV.
        lv.rightButton = (e.KeyState And 2) = 2
        ' A left drag started in this same list carries moveFlag, so it falls through to None and
        ' cannot be dropped back on the list. A right drag from the list, or files from Explorer,
        ' are copies.
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso Not lv.moveFlag Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(GetType(DataGridViewSelectedRowCollection)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>Files dropped on the list go to the folder chosen in the tree.</summary>
    Public Shared Sub DragDropLV(sender As Object, e As DragEventArgs, tree As DDMTree)
        Dim lv As DDMListView = CType(sender, DDMListView)
        Dim files As StringCollection = DraggedFiles(e)
        ' The destination is the folder selected in the tree, so nothing happens without a
        ' selection.
        If files.Count = 0 OrElse tree.SelectedNode Is Nothing Then Exit Sub
        If lv.rightButton Then
            ' For a right-button drop, the files ride on the menu's Tag until ListMenuTransfer
            ' picks them up.
            lv.DragDropMenu.Tag = files
            lv.DragDropMenu.Show(lv, lv.PointToClient(New Point(e.X, e.Y)))
            Exit Sub
        End If
        ' A left-button drop on the list always copies.
        TransferFiles(files, tree.getPathFromNode(tree.SelectedNode), False)
        RefreshList(lv)
    End Sub

    Public Shared Sub DragLeaveLV(sender As Object, e As EventArgs)
    End Sub

    Public Shared Sub MoveDragItemClickList(sender As Object, e As EventArgs, tree As DDMTree)
        ListMenuTransfer(sender, tree, True)
    End Sub

    Public Shared Sub CopyDragItemClickList(sender As Object, e As EventArgs, tree As DDMTree)
        ListMenuTransfer(sender, tree, False)
    End Sub

    Private Shared Sub ListMenuTransfer(sender As Object, tree As DDMTree, move As Boolean)
        Dim menu As ToolStrip = CType(sender, ToolStripItem).Owner
        ' The Tag is read and cleared at once, so a second menu click finds Nothing and stops.
        Dim files As StringCollection = TryCast(menu.Tag, StringCollection)
        menu.Tag = Nothing
        If files Is Nothing OrElse tree.SelectedNode Is Nothing Then Exit Sub
        TransferFiles(files, tree.getPathFromNode(tree.SelectedNode), move)
        ' SourceControl is the list the menu was shown for in DragDropLV.
        Dim lv As DDMListView = TryCast(CType(menu, ContextMenuStrip).SourceControl, DDMListView)
        If lv IsNot Nothing Then lv.rightButton = False
        RefreshList(lv)
    End Sub

    Private Shared Sub RefreshList(lv As DDMListView)
        ' The list is always reloaded from the main tree's selected folder, whichever tree took
        ' the drop. Nothing happens when lv is Nothing or no folder is selected.
        Dim tree As DDMTree = ApplicationState.FrmTreeView.DdmTree1
        If lv IsNot Nothing AndAlso tree.SelectedNode IsNot Nothing Then lv.ShowFiles(tree.getPathFromNode(tree.SelectedNode))
    End Sub
End Class

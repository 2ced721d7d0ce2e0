' Tree view of cabinet, drawer, folder and file nodes. It passes its drag-and-drop events to
' DragDropDDM, with the list view as the other side, and handles the Move, Copy and Cancel items
' of the DragDropContext1 menu. Cancel, or closing that menu without choosing an item, restores
' the destination node's colours and clears the pending files. The remaining functions work out a
' client folder name or disk path from node paths, using ddmPath, set by each constructor, as the
' root.
Option Compare Text

Public Class SearchTree
    Inherits TreeView
#Region "Drag Drop Node pathing/Related Components"
    Private ddmPath As String
    Private lastNode As TreeNode
    Public Property CurrentMouseOverNodePath As String = ""
    Dim foundFolders() As String
    Public Sub New()
        InitializeComponent()


        ' The order added fixes image indexes 0 to 3 as cabinet, drawer, folder and file, which
        ' node ImageIndex values rely on.
        Dim imgList As New ImageList
        With imgList.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
            .Add(My.Resources.File_32x32)
        End With

        Me.ImageList = imgList
        Me.Sorted = True

        ddmPath = ""

        ' ApplicationState.FrmMain must already exist when the tree is built; the other
        ' constructor takes the path directly instead.
        ddmPath = ApplicationState.FrmMain.dataPath

    End Sub
    ''' <summary>
    ''' This constructor takes ddmPath from the dataPath argument instead of FrmMain.
    ''' </summary>
    Public Sub New(ByVal dataPath As String)
        InitializeComponent()

        'Get these icons from the image collection
        '0=cabinet
        '1=drawer
        '2=folder
        '3=file
        Dim imgList As New ImageList
        With imgList.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
            .Add(My.Resources.File_32x32)
        End With

        Me.ImageList = imgList
        Me.Sorted = True

        ddmPath = dataPath

    End Sub
    Private rightMouse As Boolean
    Public Property rightButton As Boolean
        Get
            Return rightMouse
        End Get
        Set(ByVal value As Boolean)
            rightMouse = value
        End Set
    End Property

    Private Sub DDMTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyClass.DragDrop
        DragDropDDM.DragDrop(sender, e, ApplicationState.FrmListView.DdmListView1, True)



    End Sub
    Private Sub DDMTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyClass.DragEnter
        DragDropDDM.DragEnter(sender, e, ApplicationState.FrmListView.DdmListView1)


    End Sub
    Private Sub DDMTree_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        DragDropDDM.DragLeave(sender, e)
    End Sub
    Private Sub DDMTree_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyClass.DragOver
        DragDropDDM.DragOver(sender, e, True)


    End Sub
    Private Sub DDMTree_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        ' A drag starts only when the TurnDragDropOn setting is on, and it offers only the Move
        ' effect.
        If My.Settings.TurnDragDropOn = True Then
            DoDragDrop(e.Item, DragDropEffects.Move)
        End If

    End Sub
    Private Sub CancelDragItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelDragMenuItem.Click
        ' Copies the parent's colours back to undo the highlight, so destinationNode must have a
        ' parent.
        With DragDropContext1.destinationNode
            .BackColor = .Parent.BackColor
            .ForeColor = .Parent.ForeColor
        End With

        DragDropContext1.files = Nothing
        rightButton = False
    End Sub
    Private Sub MoveDragItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveDragMenuItem.Click
        DragDropDDM.MoveDragItemClick(sender, e, ApplicationState.FrmListView.DdmListView1)

    End Sub


    Private Sub CopyDragItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyDragMenuItem.Click
        DragDropDDM.CopyDragItemClick(sender, e, ApplicationState.FrmListView.DdmListView1)

    End Sub

    Private Sub DDMTree_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles Me.QueryContinueDrag

        'once the user pushes the mouse button down this event is fired
        'its setting their action to drop
        'so that it stops the drag and drop process

        e.Action = DragAction.Drop
        ' A held left or right mouse button keeps the drag going. Escape cancels the drag.
        If CBool(e.KeyState And 1) = True Then
            e.Action = DragAction.Continue
        Else
            If CBool(e.KeyState And 2) = True Then
                e.Action = DragAction.Continue
            End If
        End If
        ' Escape is checked last so it cancels even while a button is held.
        If e.EscapePressed Then e.Action = DragAction.Cancel
    End Sub


    Private Sub DragDropContext1_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles DragDropContext1.Closed
        ' When an item is clicked, that item's handler does the cleanup; any other close, such as
        ' clicking away, gets the same reset as Cancel.
        If e.CloseReason = ToolStripDropDownCloseReason.ItemClicked Then Exit Sub

        With DragDropContext1.destinationNode
            .BackColor = .Parent.BackColor
            .ForeColor = .Parent.ForeColor
        End With

        DragDropContext1.files = Nothing
        rightButton = False
    End Sub
#End Region


    Private Sub DDMTree_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyClass.KeyUp

        Select Case e.KeyCode
            Case Keys.Delete
                ' Reuses the tree form's Delete menu item, so the key and the menu go through one
                ' delete path.
                ApplicationState.FrmTreeView.DeleteToolStripMenuItem1.PerformClick()
        End Select
    End Sub

    'this function returns the 3rd node of an entry
    '1=path
    '2=cabinet name
    '3=client folder
    '4=sub tree (drawers)
    Public Function selectedClientFolder() As String
        ' Throws if no node is selected or the path has fewer than three levels; e.g.
        ' "Root\Cab\ClientA\Drawer" gives "ClientA".
        Dim AA As String = SelectedNode.FullPath
        selectedClientFolder = Split(AA, "\")(2)

    End Function
    Public Function selectedClientFolderFix() As String
        Dim AA As String = SelectedNode.FullPath
        Dim ClientName As String = ""
        ' In the archive cabinet the client is the third segment, elsewhere the first; e.g.
        ' "ClientA\Drawer" outside the archive gives "ClientA".
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            ClientName = Split(AA, "\")(2)
        Else
            ClientName = Split(AA, "\")(0)
        End If
        selectedClientFolderFix = ClientName

    End Function


    Public Function GetClientFolderFromPath(path As String) As String
        'pass the path to get only the clientFolder
        Dim newpath As String = path.Replace(ddmPath, "")
        ' A leftover leading backslash counts as a segment: with ddmPath "D:\Data",
        ' "D:\Data\Root\Cab\Client\x.pdf" becomes "\Root\Cab\Client\x.pdf" and index 2 is "Cab".
        GetClientFolderFromPath = Split(newpath, "\")(2)
    End Function
    Public Function GetClientFoldersPathFromNode(tn As TreeNode) As String
        Dim AA As String = tn.FullPath
        Dim newpath As String = ""
        ' Joins the first three segments, each followed by a backslash; "Root\Cab\Client\Drawer"
        ' with ddmPath "D:\Data\" gives "D:\Data\Root\Cab\Client\".
        For i As Integer = 0 To 2
            newpath &= Split(AA, "\")(i) & "\"
        Next
        GetClientFoldersPathFromNode = ddmPath.TrimEnd("\") & "\" & newpath
    End Function

    Public Function GetClientFoldersPathFromNodeFix(tn As TreeNode) As String
        Dim AA As String = tn.FullPath
        Dim newpath As String = ""
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            For i As Integer = 0 To 2
                newpath &= Split(AA, "\")(i) & "\"
            Next
            GetClientFoldersPathFromNodeFix = ddmPath.TrimEnd("\") & "\" & newpath

        Else
            Dim BB As String = tn.Tag.ToString

            ' Outside the archive, the Tag's disk path is cut at the first "\documents"; e.g.
            ' "D:\Data\ClientA\documents\Tax" gives "D:\Data\ClientA\documents". IndexOf here is
            ' case-sensitive despite Option Compare Text, and a Tag without that text makes pos
            ' -1, so Substring throws.
            Dim pos As Int32 = BB.IndexOf("\documents")
            GetClientFoldersPathFromNodeFix = BB.Substring(0, pos) & "\documents"
        End If


    End Function
End Class

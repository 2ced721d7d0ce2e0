Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The search pane of the archive cabinet: the folders whose names hold the search text, in a
''' tree (SearchTree); choosing one shows it in the cabinet tree and its documents in the list.
''' </summary>
Public Class FrmSearchArchive
    Inherits DockContent

    Friend WithEvents SearchTXT As New TextBox With {.Dock = DockStyle.Top}
    Friend WithEvents SearchTree1 As New SearchTree With {.Dock = DockStyle.Fill, .Name = "SearchTree1"}
    ' Set while the list is refilled: Mono selects other nodes as it clears them, and only the user's choice opens a hit.
    Private refilling As Boolean

    Public Sub New()
        Text = "Search"
        Name = "FrmSearchArchive"
        CloseButtonVisible = False
        Controls.Add(SearchTree1)
        Controls.Add(SearchTXT)
    End Sub

    ''' <summary>Lists the folders of the search list whose path holds text (ignoring case).</summary>
    Public Sub Search(text As String)
        ApplicationState.SearchString = text.ToLower()
        refilling = True
        SearchTree1.BeginUpdate()
        SearchTree1.Nodes.Clear()
        If text.Trim() <> "" Then
            For Each d As DirectoryStructure In ApplicationState.DirectorySearchList
                If d.FileType = FileType.Dirtype AndAlso d.BuildDirectory IsNot Nothing AndAlso d.BuildDirectory.ToLower().Contains(text.ToLower()) Then
                    Dim n As TreeNode = SearchTree1.Nodes.Add(d.BuildDirectory, d.BuildDirectory)
                    n.Tag = d.FullName
                End If
            Next
        End If
        SearchTree1.SelectedNode = Nothing
        SearchTree1.EndUpdate()
        refilling = False
    End Sub

    Private Sub SearchTXT_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchTXT.KeyDown
        If e.KeyCode = Keys.Enter Then Search(SearchTXT.Text)
    End Sub

    Private Sub SearchTree1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles SearchTree1.AfterSelect
        If e.Node Is Nothing OrElse refilling Then Exit Sub
        ApplicationState.FrmTreeView.DdmTree1.selectTreeNodeFromPath(e.Node.Name, True)
    End Sub
End Class

''' <summary>The portal pane: hosts the SecureFilePro pane (029's FrmLanraFen) inside the main window.</summary>
Public Class FrmSFPInterface
    Inherits DockContent

    Public Sub New()
        Text = "SecureFilePro"
        Name = "FrmSFPInterface"
        CloseButtonVisible = False
    End Sub

    ''' <summary>Puts the portal pane's window in this pane.</summary>
    Public Sub Host(pane As Form)
        pane.TopLevel = False
        pane.FormBorderStyle = FormBorderStyle.None
        pane.Dock = DockStyle.Fill
        Controls.Add(pane)
        pane.Show()
    End Sub
End Class

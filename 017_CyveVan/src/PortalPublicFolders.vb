' Dialog that shows folders as a tree and leaves the user's choice in sResult for the caller to
' read after the form closes. One constructor builds the tree from backslash-separated paths. The
' other builds it from S3 folder entries under a client key and sets bIsS3, so Upload returns
' either the node's full path or the S3 key kept in its Tag. Cancel, and closing with no choice,
' leave the marker "\DONTCALL\". Because of Option Compare Text, segment names match
' case-insensitively, so "Docs" and "docs" share one node.
Option Compare Text

Imports ObroLin
Imports ObroLin.S3Utilities

Public Class PortalPublicFolders
    Dim bIsS3 As Boolean = False
    Public sResult As String
    Public flist() As String
    Public Sub New(ByVal folderList() As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bIsS3 = False
        Dim nd As TreeNode
        ' The root's text is the first segment of the first entry only. Blanking each entry's
        ' first segment at the step below hangs every path under that root: "C:\a\b" and "C:\a\c"
        ' give root "C:" with "a", which holds "b" and "c".
        Dim ndname = folderList(0)
        nd = FoldersTVW.Nodes.Add(ndname.Split("\")(0))

        flist = folderList
        Dim newNODE As TreeNode
        For Each folderItem In folderList
            newNODE = nd
            Dim folderside = folderItem.Split("\")
            folderside(0) = ""
            ' Each segment reuses a child with the same text or adds a new one. Empty segments,
            ' from doubled or trailing backslashes, are skipped.
            For Each item In folderside
                'subfolders
                Dim foundnode As Boolean = False
                If item <> "" Then
                    For Each fnode In newNODE.Nodes
                        If fnode.text = item Then
                            newNODE = fnode
                            foundnode = True
                        End If

                    Next
                    If foundnode = False Then
                        newNODE = newNODE.Nodes.Add(item)
                    End If
                End If
            Next
        Next
        nd.ExpandAll()

    End Sub
    Public Sub New(ByVal S3folderList As List(Of S3FolderList), ByVal clientS3Key As String)

        ' This call is required by the designer.
        InitializeComponent()
        bIsS3 = True
        ' Add any initialization after the InitializeComponent() call.
        If IsNothing(S3folderList) = False Then
            Dim ndname As String
            ' The root name is the second-to-last "/" part of the key. "clients/acme/" splits into
            ' "clients", "acme" and "", giving "acme".
            ndname = clientS3Key.Split("/")(clientS3Key.Split("/").Length - 2)
            Dim nd As TreeNode
            nd = FoldersTVW.Nodes.Add(ndname.Split("\")(0))
            ' Reduces the key to exactly one trailing slash, so child keys built below join
            ' without doubled slashes.
            nd.Tag = clientS3Key.TrimEnd("/") & "/"
            Text = "Folder List For " & ndname

            Dim newNODE As TreeNode
            For Each folderItem In S3folderList
                newNODE = nd
                ' Unlike local paths, every segment of an S3 name, including the first, is placed
                ' under the root.
                Dim folderside = folderItem.FolderName.Split("/")
                For Each item In folderside
                    'subfolders
                    Dim foundnode As Boolean = False
                    If item <> "" Then
                        For Each fnode In newNODE.Nodes
                            If fnode.text = item Then
                                newNODE = fnode
                                foundnode = True
                            End If

                        Next
                        If foundnode = False Then
                            newNODE = newNODE.Nodes.Add(item)
                            ' A new node's key is its parent's key and its own name; an entry that
                            ' ends at a node gives it that entry's key below.
                            newNODE.Tag = CStr(newNODE.Parent.Tag).TrimEnd("/") & "/" & item & "/"
                        End If
                    End If
                Next
                ' The comparison stops an entry made only of empty segments from overwriting the
                ' root's key.
                If newNODE IsNot nd Then newNODE.Tag = folderItem.FolderS3Key
            Next
            nd.ExpandAll()
        End If

    End Sub
    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()

    End Sub

    Private Sub UploadBTN_Click(sender As Object, e As EventArgs) Handles UploadBTN.Click
        If IsNothing(FoldersTVW.SelectedNode) = False Then
            If bIsS3 Then
                ' The Tag holds the node's S3 key. FullPath joins node texts with the tree's
                ' separator, which is "\" by default, and starts with the root's text.
                sResult = FoldersTVW.SelectedNode.Tag
            Else
                sResult = FoldersTVW.SelectedNode.FullPath
            End If
            Me.Close()
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If

    End Sub

    Private Sub ChangeBTN_Click(sender As Object, e As EventArgs)
        sResult = "\CHANGE\"
        Me.Close()

    End Sub
    Private Sub PortalPublicFolders_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Also runs after the buttons close the form. Since sResult starts as Nothing, which
        ' compares equal to "", only a close with no choice, such as the window's close box, sets
        ' the marker here.
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If

    End Sub
End Class

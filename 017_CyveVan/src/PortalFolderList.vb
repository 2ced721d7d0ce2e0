' Shows a client's folders as a tree in a dialog and, once it closes, leaves the user's choice in
' sResult for the caller to read. One constructor builds the tree from backslash-separated paths
' and the other from S3 folder entries, storing each node's key in its Tag; bIsS3 records which
' constructor ran so the Upload handler knows whether to return the node's path or its Tag.
' Cancel, or closing without choosing, yields "\DONTCALL\", and Change yields "\CHANGE\". Option
' Compare Text makes the string comparisons, including node-name matching, case-insensitive.
Option Compare Text

Imports ObroLin.S3Utilities

Public Class PortalFolderList

    ''' <summary>
    ''' Outcome read by the caller after the form closes: a folder path or key, or one of the two
    ''' marker strings.
    ''' </summary>
    Public sResult As String
    ''' <summary>
    ''' Only the path-list constructor sets this, to the list it was given.
    ''' </summary>
    Public flist() As String

    Private bIsS3 As Boolean = False

    Public Sub New(folderList As String())

        ' This call is required by the designer.
        InitializeComponent()


        bIsS3 = False

        ' Add any initialization after the InitializeComponent() call.
        Dim clientName As String
        Dim tn As TreeNode
        If Not IsNothing(folderList) Then
            ' The first entry names the client, and its first backslash segment becomes the single
            ' root node.
            clientName = folderList(0)
            tn = FoldersTVW.Nodes.Add(clientName.Split("\")(0))
            Me.Text = "Folder List For " + clientName
            flist = folderList

            For Each folder As String In folderList
                Dim tempNode As TreeNode = tn
                Dim sections() As String = folder.Split("\")
                ' Blanking the first segment skips it, since the root already stands for it;
                ' "Acme\Tax\2020" becomes root > Tax > 2020.
                sections(0) = ""
                For Each section As String In sections
                    Dim found As Boolean = False
                    If section <> "" Then
                        ' Looks for an existing child with this name so that paths sharing a
                        ' prefix merge into one branch instead of duplicating it.
                        For Each node As Object In tempNode.Nodes
                            If node.text = section Then
                                tempNode = node
                                found = True
                            End If
                        Next
                        If Not found Then
                            tempNode = tempNode.Nodes.Add(section)
                        End If
                    End If
                Next
            Next

            tn.ExpandAll()

        End If
    End Sub

    Public Sub New(S3folderList As List(Of S3FolderList), clientS3Key As String)

        ' This call is required by the designer.
        InitializeComponent()

        bIsS3 = True

        ' Add any initialization after the InitializeComponent() call.
        Dim clientName As String
        Dim tnClient As TreeNode
        If Not IsNothing(S3folderList) Then
            Dim clientS3Path As String() = clientS3Key.Split("/")
            tnClient = Nothing
            ' "acme" gives the name "acme"; "clients/acme/" splits into "clients", "acme" and "",
            ' so the second-last element is the real last segment.
            If clientS3Path.Length = 1 Then
                clientName = clientS3Path(clientS3Path.Length - 1)
                tnClient = FoldersTVW.Nodes.Add(clientName.Split("\")(0))
                tnClient.Tag = clientS3Key
            Else
                clientName = clientS3Path(clientS3Path.Length - 2)
                tnClient = FoldersTVW.Nodes.Add(clientName.Split("\")(0))
                tnClient.Tag = clientS3Key
            End If
            Me.Text = "Folder List For " + clientName

            For Each folder As S3FolderList In S3folderList
                Dim tempNode As TreeNode = tnClient
                ' Empty segments from leading, trailing or doubled slashes are skipped.
                For Each section As String In folder.FolderName.Split("/")
                    Dim found As Boolean = False
                    If section <> "" Then
                        For Each node As Object In tempNode.Nodes
                            If node.text = section Then
                                tempNode = node
                                found = True
                            End If
                        Next
                        If Not found Then
                            tempNode = tempNode.Nodes.Add(section)
                            ' A new node's key is its parent's key and its own name; an entry that
                            ' ends at a node gives it that entry's key below.
                            tempNode.Tag = CStr(tempNode.Parent.Tag).TrimEnd("/") & "/" & section & "/"
                        End If
                    End If
                Next
                ' An entry made only of empty segments leaves tempNode on the client node, whose
                ' Tag is kept.
                If tempNode IsNot tnClient Then tempNode.Tag = folder.FolderS3Key
            Next

            tnClient.ExpandAll()
        End If
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close()
    End Sub

    Private Sub UploadBTN_Click(sender As Object, e As EventArgs) Handles UploadBTN.Click
        ' Test the selection
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            ' Nodes(0) is the client root, which may not be chosen.
            If Not FoldersTVW.SelectedNode.Equals(FoldersTVW.Nodes(0)) Then
                ' InStr returns a position, so any nonzero match counts as True; this only warns
                ' and the upload still proceeds.
                If InStr(FoldersTVW.SelectedNode.FullPath.ToUpper, "OFFICE USE ONLY", CompareMethod.Text) Then
                    MsgBox("Files uploaded to 'Office Use Only' will not be visible to end clients.", vbInformation, "Internal Folder")
                End If
                If bIsS3 Then
                    sResult = CType(FoldersTVW.SelectedNode.Tag, String)
                Else
                    ' FullPath joins node texts with the TreeView's PathSeparator, a backslash by
                    ' default.
                    sResult = FoldersTVW.SelectedNode.FullPath
                End If
                Me.Close()
            Else
                MsgBox("Cannot upload to client's root folder.", vbCritical, "Invalid Folder")
            End If
        Else
            MsgBox("Please select a single folder.", vbCritical, "Select Folder")
        End If
    End Sub

    Private Sub ChangeBTN_Click(sender As Object, e As EventArgs) Handles ChangeBTN.Click
        sResult = "\CHANGE\"
        Me.Close()
    End Sub
    Private Sub PortalFolderList_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including after the buttons, so it only fills in a result when none
        ' was set, as when the window is closed from its title bar.
        If sResult = "" Then sResult = "\DONTCALL\"
    End Sub
End Class

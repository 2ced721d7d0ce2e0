Option Compare Text
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows
Imports System.Collections.Generic

''' <summary>
''' Upload folder picker. After it closes, the caller reads sResult: the chosen node's Tag, or
''' "\DONTCALL\" when no folder was chosen.
''' </summary>
Public Class PortalPrivateFolders
    Public sResult As String  'public because parent needs to read it when closing
    Dim bIsS3 As Boolean = False

    Public flist As String() 'Array of folders in the original list passed in

    ''' <summary>
    ''' folderList(0) is the name shown on the root, and the rest are backslash paths sharing the
    ''' root segment of the first path. With fewer than two entries the tree stays empty.
    ''' </summary>
    Sub New(ByVal folderList As String())
        Dim sInputPrefix As String
        Dim flist As New List(Of String)
        Dim sParentName As String = ""
        Dim iCount As Integer = 1

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bIsS3 = False
        For Each sInput As String In folderList
            If iCount = 1 Then

                sParentName = sInput 'Parent Foldername that will be displayed
            Else
                flist.Add(sInput) 'Add to list of folders
            End If
            iCount += 1
        Next

        'Since first in the list is the parent, we will strip that out and use the prefix in other items in the list.
        iCount = 1

        ' Renaming a node changes only its text. The Tag built below, which is what Upload
        ' returns, keeps the original path.
        FoldersTVW.LabelEdit = True 'so we can change folder names


        If flist.Count > 0 Then
            Dim finput As String = flist(0)


            Dim parentNode As TreeNode = FoldersTVW.Nodes.Add(finput.Split("\")(0)) 'Add first node to tree.


            'Now go through each string and try to add to treeview
            sInputPrefix = finput.Split("\")(0) & "\"
            ' This is taken before the text is replaced just below, so the root Tag is the first
            ' path segment, not the display name.
            parentNode.Tag = parentNode.FullPath 'Keep path in case we need to later

            parentNode.Text = sParentName.TrimEnd("\")

            Me.flist = flist.ToArray 'store off the folder list

            For Each sInput As String In flist
                Dim oCurrentNode As TreeNode = parentNode
                Dim bFound As Boolean
                Dim sParts() As String = sInput.Split("\")
                'Blank out the first folder, the parent node already stands for it
                sParts(0) = ""
                For Each item In sParts

                    bFound = False

                    ' Empty segments from doubled or trailing backslashes are skipped.
                    If item <> "" Then
                        'Search children
                        For Each child In oCurrentNode.Nodes
                            ' Option Compare Text makes this match case-insensitive, so "Tax" and
                            ' "tax" share one node.
                            If child.text = item Then
                                'Replace current node
                                oCurrentNode = child
                                'Make sure we don't add the node
                                bFound = True
                            End If
                        Next
                        'Add node if not found
                        If bFound = False Then
                            oCurrentNode = oCurrentNode.Nodes.Add(item)
                            ' With sParentName "Parent Name\" and first path "P01\Tax", node Tax
                            ' has FullPath "Parent Name\Tax" and gets Tag "P01\Tax". The trailing
                            ' backslash of sParentName is what matches the separator after the
                            ' root text.
                            oCurrentNode.Tag = oCurrentNode.FullPath.Replace(sParentName, sInputPrefix) 'Keep path in case we need to later
                        End If
                    End If
                Next
                iCount += 1
            Next

            parentNode.ExpandAll()
        End If
    End Sub
    ''' <summary>
    ''' The key must contain "/". With a trailing slash, as in "root/P01/", the second-to-last piece
    ''' "P01" becomes the title name. A Nothing list leaves the tree empty.
    ''' </summary>
    Sub New(ByVal S3folderList As List(Of ObroLin.S3Utilities.S3FolderList), ByVal clientS3Key As String)
        Dim sParentName As String
        Dim parentNode As TreeNode
        ' This call is required by the designer.
        InitializeComponent()
        bIsS3 = True


        ' Add any initialization after the InitializeComponent() call.
        If Not IsNothing(S3folderList) Then 'May be nothing if there was an error

            Dim sArray() As String = clientS3Key.Split("/")
            sParentName = sArray(sArray.Length - 2)

            parentNode = FoldersTVW.Nodes.Add("Private")  'Add first node to tree.

            'Now go through each S3 object in the list and try to add to treeview
            parentNode.Tag = clientS3Key.TrimEnd("/") & "/" 'Keep path in case we need to later

            Me.Text = "Folder List For " & sParentName

            For Each folderitem In S3folderList
                Dim oCurrentNode As TreeNode = parentNode
                Dim bFound As Boolean
                For Each item In folderitem.FolderName.Split("/")

                    bFound = False

                    If item <> "" Then
                        'Search children
                        For Each child In oCurrentNode.Nodes
                            If child.text = item Then
                                'Replace current node
                                oCurrentNode = child
                                'Make sure we don't add the node
                                bFound = True
                            End If
                        Next
                        'Add node if not found
                        If bFound = False Then
                            oCurrentNode = oCurrentNode.Nodes.Add(item)
                            ' A new node's key is its parent's key and its own name; an entry that
                            ' ends at a node gives it that entry's key below.
                            oCurrentNode.Tag = CStr(oCurrentNode.Parent.Tag).TrimEnd("/") & "/" & item & "/"
                        End If
                    End If
                Next
                If oCurrentNode IsNot parentNode Then
                    oCurrentNode.Tag = folderitem.FolderS3Key 'Keep path in case we need to later
                End If
            Next

            parentNode.ExpandAll()
        End If
    End Sub


    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close() 'that's it.  Calling program will determine what to do
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then
            sResult = CType(FoldersTVW.SelectedNode.Tag, String)
            ' Close on a modal form leaves DialogResult as Cancel, so the caller must check
            ' sResult rather than the dialog result.
            Me.Close()
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If


    End Sub
    Private Sub ChangeBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        sResult = "\CHANGE\"
        Me.Close()
    End Sub

    Private Sub PortalPrivateFolders_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' This covers closing from the title bar. Nothing compares equal to "" in Visual Basic, so
        ' an unset result also gets the marker.
        If sResult = "" Then
            sResult = "\DONTCALL\"
        End If
    End Sub

End Class

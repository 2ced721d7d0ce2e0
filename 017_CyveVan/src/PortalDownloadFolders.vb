Option Compare Text
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows
Imports System.Collections.Generic

''' <summary>
''' Download folder picker with three ways to build the tree. sResult holds the chosen node's Tag or
''' its displayed path, or "\DONTCALL\" on Cancel. It stays Nothing when closed from the title bar,
''' as this form has no closing handler.
''' </summary>
Public Class PortalDownloadFolders
    Public sResult As String  'public because parent needs to read it when closing
    Dim bIsS3 As Boolean = False

    Public flist As String() 'Array of folders in the original list passed in
    ''' <summary>
    ''' Read by Get Files to choose between the node's Tag and its displayed path. No constructor
    ''' assigns it, so it stays False unless the caller sets it.
    ''' </summary>
    Public bIsPrivate As Boolean = False

    ''' <summary>
    ''' Every entry, the first included, is a backslash path, and an empty array throws at
    ''' folderList(0). No Tags are set, so only the displayed-path result gives a value.
    ''' </summary>
    Sub New(ByVal folderList As String())

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim finput As String = folderList(0)


        ' The root text comes from the first entry only. The first segment of every other entry is
        ' discarded below, whatever it says.
        Dim parentNode As TreeNode = FoldersTVW.Nodes.Add(finput.Split("\")(0)) 'Add first node to tree.

        Me.flist = folderList 'store off the folder list

        'Now go through each string and try to add to treeview
        For Each sInput As String In folderList
            Dim oCurrentNode As TreeNode = parentNode
            Dim bFound As Boolean
            Dim sParts() As String = sInput.Split("\")
            'Blank out the first folder, the parent node already stands for it
            sParts(0) = ""
            For Each item In sParts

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
                    End If
                End If
            Next
        Next

        parentNode.ExpandAll()
    End Sub
    ''' <summary>
    ''' folderList(0) is the root's display name and the rest are paths. With fewer than two entries
    ''' the tree stays empty. The local flist hides the field until it is stored below.
    ''' </summary>
    Sub New(ByVal folderList As String(), ByVal bIsPrivate As Boolean)
        Dim sParentClTL As String
        Dim flist As New List(Of String)
        Dim szMsg As String = ""
        Dim iCount As Integer = 1

        ' This call is required by the designer.
        InitializeComponent()

        'Since first in the list is the parent, we will strip that out and use the prefix in other items in the list.
        iCount = 1
        For Each sInput As String In folderList
            If iCount = 1 Then
                szMsg = sInput   'Separate because we want to send the parent node name to our vault instead of the description (has a version separator)
            Else
                flist.Add(sInput) 'Add to list of folders
            End If
            iCount += 1
        Next

        'Since first in the list is the parent, we will strip that out and use the prefix in other items in the list.
        iCount = 1

        FoldersTVW.LabelEdit = True 'so we can change folder names


        If flist.Count > 0 Then
            Dim finput As String = flist(0)


            Dim parentNode As TreeNode = FoldersTVW.Nodes.Add(finput.Split("\")(0)) 'Add first node to tree.


            'Now go through each string and try to add to treeview
            sParentClTL = finput.Split("\")(0) & "\"
            ' This is read before the text is replaced, so it holds the root segment of the first
            ' path.
            parentNode.Tag = parentNode.FullPath 'Keep path in case we need to later

            parentNode.Text = szMsg.TrimEnd("\")  'Remove the trailing backslash for now.  Searches treat it like a wildcard right now.

            Me.flist = flist.ToArray 'store off the folder list

            For Each sInput As String In flist
                Dim oCurrentNode As TreeNode = parentNode
                Dim bFound As Boolean
                Dim sParts() As String = sInput.Split("\")
                'Blank out the first folder, the parent node already stands for it
                sParts(0) = ""
                For Each item In sParts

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
                            ' With szMsg "Parent Name\" and first path "P01\Tax", node Tax gets
                            ' Tag "P01\Tax" from FullPath "Parent Name\Tax".
                            oCurrentNode.Tag = oCurrentNode.FullPath.Replace(szMsg, sParentClTL) 'Keep path in case we need to later
                        End If
                    End If
                Next
                iCount += 1
            Next

            parentNode.ExpandAll()
        End If
    End Sub
    ''' <summary>
    ''' Here bIsPrivate only picks the root label.
    ''' </summary>
    Sub New(ByVal S3folderList As List(Of ObroLin.S3Utilities.S3FolderList), ByVal clientS3Key As String, ByVal bIsPrivate As Boolean)
        Dim sParentName As String


        ' This call is required by the designer.
        InitializeComponent()

        bIsS3 = True


        ' Add any initialization after the InitializeComponent() call.
        If Not IsNothing(S3folderList) Then 'May be nothing if there was an error

            Dim sArray() As String = clientS3Key.Split("/")
            ' The key needs a "/"; "root/P01/" gives "P01".
            sParentName = sArray(sArray.Length - 2)
            Dim rootNode As TreeNode = Nothing

            If bIsPrivate = True Then
                rootNode = FoldersTVW.Nodes.Add("Private") 'Add first node to tree.
            Else
                ' sParentName holds no "/", so only the part before any backslash is shown.
                rootNode = FoldersTVW.Nodes.Add(sParentName.Split("\")(0)) 'Add first node to tree.
            End If


            'Now go through each S3 object in the list and try to add to treeview
            rootNode.Tag = clientS3Key.TrimEnd("/") & "/" 'Keep path in case we need to later

            Me.Text = "Folder List For " & sParentName

            For Each folderitem In S3folderList
                Dim oCurrentNode As TreeNode = rootNode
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
                            ' Only new nodes get a key, so a segment first created by a deeper
                            ' entry keeps that entry's key.
                            oCurrentNode.Tag = folderitem.FolderS3Key
                        End If
                    End If
                Next
            Next

            rootNode.ExpandAll()
        End If
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        sResult = "\DONTCALL\"
        Me.Close() 'that's it.  Calling program will determine what to do
    End Sub

    Private Sub UploadBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBTN.Click
        If Not IsNothing(FoldersTVW.SelectedNode) Then

            If bIsPrivate = True Then
                sResult = CType(FoldersTVW.SelectedNode.Tag, String)
            Else
                ' FullPath joins node texts with "\", so it starts with the root's displayed name
                ' rather than its Tag, and it reflects any renames made in the tree.
                sResult = FoldersTVW.SelectedNode.FullPath
            End If

            Me.Close()
        Else
            MsgBox("Please select a single folder.", MsgBoxStyle.Critical, "Select Folder")
        End If


    End Sub

End Class

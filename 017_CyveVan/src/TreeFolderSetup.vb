' Shows an editable tree of customer folder names under one sample client node, loads it from and
' saves it to a DDMFLDRS.CFG file, and can then build the folders on disk. Loading and saving must
' keep the same path format: one backslash-separated path per line, starting with a fixed root
' token, with the current tax year stored as "<CURYEAR>". The add, edit and remove buttons hold
' the rules, and the context menu items only forward to them. The root node, the Tax node and the
' current-year node under Tax are protected. Option Compare Text makes every "=" and "<>" on
' strings here ignore case.
Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public Class TreeFolderSetup

    Private Sub TreeFolderSetup_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Index 0 is the cabinet image, 1 the drawer and 2 the folder; every node this form adds
        ' uses index 2 for both its normal and selected images.
        Dim imgList As New ImageList

        With imgList.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
        End With

        Me.CustTree.ImageList = imgList

        Me.LoadTree()

    End Sub

    ''' <summary>
    ''' Blocks removal of the protected folders and of any node that still has children, so folders
    ''' have to be removed from the bottom up.
    ''' </summary>
    Private Sub RemoveBTN_Click(sender As Object, e As EventArgs) Handles RemoveBTN.Click
        Dim TN As TreeNode = Me.CustTree.SelectedNode
        Dim PN As TreeNode = TN.Parent

        ' Level 0 is the sample client root, level 1 its direct children and level 2 their
        ' children, so the checks protect root, root\Tax and root\Tax\<tax year>.
        Select Case TN.Level
            Case 0
                MsgBox("You cannot edit or remove the required folders.", _
                       MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Remove Not Allowed")
                Exit Sub
            Case 1
                If UCase(TN.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", _
                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                           "Remove Not Allowed")
                    Exit Sub
                End If
            Case 2
                ' PN is never Nothing here because a level-2 node always has a parent.
                If UCase(TN.Text) = TAXYEAR And UCase(PN.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", _
                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                           "Remove Not Allowed")
                    Exit Sub
                End If

        End Select

        If TN.Nodes.Count > 0 Then
            MsgBox("You must first remove all sub items under " & TN.Text, _
                   MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                   "Remove Not Allowed")
            Exit Sub
        Else
            TN.Remove()
        End If

        Return
    End Sub

    ''' <summary>
    ''' Adds a child under the selected node after checking the name's characters and that no
    ''' sibling already has that name, ignoring case.
    ''' </summary>
    Private Sub AddBTN_Click(sender As Object, e As EventArgs) Handles AddBTN.Click
        Dim strNewName As String
        Dim newNode As TreeNode

        ' InputBox returns an empty string on Cancel, so Cancel and a blank entry both do nothing.
        strNewName = InputBox("Enter the name for the new folder.", "New Folder", "")

        If Not String.IsNullOrEmpty(strNewName) Then
            If FilePathHasInvalidChars(strNewName) Then
                MsgBox("A name cannot contain any of the following characters: " & Environment.NewLine & _
                       " \ / : * ? """" <> | ", MsgBoxStyle.Critical, "Invalid Characters")
                Exit Sub
            End If


            For Each newNode In CustTree.SelectedNode.Nodes
                If newNode.Text.ToUpper = strNewName.ToUpper Then
                    MsgBox(strNewName & " already exists.", MsgBoxStyle.Exclamation, "Folder Error")
                    ' The existing folder is selected so the user can see the name that clashed.
                    CustTree.SelectedNode = newNode
                    Exit Sub
                End If
            Next

            Try
                ' The name is used as both key and text so ContainsKey and Find can later locate
                ' the node by its name.
                newNode = CustTree.SelectedNode.Nodes.Add(strNewName, strNewName, 2, 2)
                CustTree.SelectedNode = newNode
            Catch ex As Exception
                If IsNothing(ex.InnerException) = False Then
                    MsgBox("Unable to create folder: " & ex.Message & ". ... more: " & ex.InnerException.Message, MsgBoxStyle.Critical, "Folder Error")
                Else
                    MsgBox("Unable to create folder: " & ex.Message & ".", MsgBoxStyle.Critical, "Folder Error")
                End If

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Uses the same protection rules as remove, then renames the node in place.
    ''' </summary>
    Private Sub EditBTN_Click(sender As Object, e As EventArgs) Handles EditBTN.Click
        Dim strRenamed As String
        Dim TN As TreeNode = Me.CustTree.SelectedNode
        Dim PN As TreeNode = TN.Parent

        Select Case TN.Level
            Case 0
                MsgBox("You cannot edit or remove the required folders.", _
                       MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Remove Not Allowed")
                Exit Sub
            Case 1
                If UCase(TN.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", _
                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                           "Remove Not Allowed")
                    Exit Sub
                End If
            Case 2
                If UCase(TN.Text) = TAXYEAR And UCase(PN.Text) = "TAX" Then
                    MsgBox("You cannot edit or remove the required folders.", _
                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                           "Remove Not Allowed")
                    Exit Sub
                End If

        End Select

        strRenamed = InputBox("Enter the new name for " & CustTree.SelectedNode.Text & ".", "Rename", CustTree.SelectedNode.Text)

        If Not String.IsNullOrEmpty(strRenamed) Then
            If FilePathHasInvalidChars(strRenamed) Then
                MsgBox("A name cannot contain any of the following characters: " & Environment.NewLine & _
                       " \ / : * ? """" <> | ", MsgBoxStyle.Critical, "Invalid Characters")
                Exit Sub
            End If

            Try
                ' The search runs over the node's siblings and also includes the node itself, so
                ' entering its current name is reported as already existing.
                If CustTree.SelectedNode.Parent.Nodes.ContainsKey(strRenamed) Then
                    MsgBox("A folder with the new name already exists.  Please try again.", MsgBoxStyle.Critical, "Rename Error")
                    Exit Sub
                Else
                    CustTree.SelectedNode.Text = strRenamed
                    ' Name is updated along with Text so lookups by key stay in step with what is
                    ' shown.
                    CustTree.SelectedNode.Name = strRenamed
                    CustTree.Sort()
                End If

            Catch ex As IOException

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Relabels the context menu items with the selected node's text each time the menu opens.
    ''' </summary>
    Private Sub TVWContext_Opening(sender As Object, e As CancelEventArgs) Handles TVWContext.Opening
        Dim strSelected As String = CustTree.SelectedNode.Text

        Me.AddItem.Text = "Add Folder To " & strSelected
        Me.EditItem.Text = "Edit " & strSelected
        Me.RemoveItem.Text = "Remove " & strSelected
    End Sub

    ''' <summary>
    ''' The menu items call PerformClick so all validation stays in the button handlers.
    ''' </summary>
    Private Sub AddItem_Click(sender As Object, e As EventArgs) Handles AddItem.Click
        Me.AddBTN.PerformClick()
    End Sub

    Private Sub EditItem_Click(sender As Object, e As EventArgs) Handles EditItem.Click
        Me.EditBTN.PerformClick()
    End Sub

    Private Sub RemoveItem_Click(sender As Object, e As EventArgs) Handles RemoveItem.Click
        Me.RemoveBTN.PerformClick()
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        SaveTree()

        ' When checked, the saved layout is also built as real directories under the data path.
        If Me.AddAllCHK.Checked = True Then
            Dim cfl As New CustomFolders
            cfl.BuildAllDirectory(ApplicationState.FrmMain.dataPath)

        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks the tree breadth-first by using saveNodes as a queue: each child is appended at idx
    ''' with its parent's path plus its own name. For example, with root children Tax and Letters,
    ''' and the current year under Tax, the lines are ROOT, ROOT\Tax, ROOT\Letters and
    ''' ROOT\Tax\&lt;CURYEAR&gt;.
    ''' </summary>
    Private Sub SaveTree()
        ' GetNodeCount(True) counts the nodes at every level, so the arrays hold one slot per
        ' node.
        Dim n As Long = CustTree.GetNodeCount(True)
        Dim savePaths(n - 1) As String
        Dim saveNodes(n - 1) As TreeNode

        savePaths(0) = "DDMROOTCLIENTNAMEDDM"
        saveNodes(0) = CustTree.Nodes(0)

        Dim tn As TreeNode
        Dim idx As Long
        Dim next_path As String

        ' Every node is queued before y reaches its slot, because a child is always appended after
        ' its parent.
        For y As Integer = 0 To CustTree.GetNodeCount(True) - 1
            tn = saveNodes(y).FirstNode

            Do Until IsNothing(tn) = True
                idx = idx + 1
                saveNodes(idx) = tn
                next_path = tn.Text

                ' Storing a token instead of the year lets LoadTree put these folders under
                ' whatever TAXYEAR is current when the file is read.
                If next_path = ApplicationState.TAXYEAR Then
                    next_path = "<CURYEAR>"
                End If

                savePaths(idx) = savePaths(y) & "\" & next_path

                tn = tn.NextNode

            Loop

        Next

        Dim cfgPath As String = ""

        ' This choice of path must match the one in LoadTree, or the saved layout would not be
        ' read back.
        If ApplicationState.SelectedDDM = CAMPBELL Then
            cfgPath = ApplicationState.DDMFLDRS
        Else
            ' TrimEnd stops a doubled backslash when dataPath already ends with one.
            cfgPath = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & "DDMFLDRS.CFG"
        End If

        ' WriteAllLines replaces any existing file completely.
        File.WriteAllLines(cfgPath, savePaths)

    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the config file, or builds the default root, Tax and tax year folders
    ''' when the file is missing.
    ''' </summary>
    Private Sub LoadTree()
        Dim cfgPath As String = ""

        If ApplicationState.SelectedDDM = CAMPBELL Then
            cfgPath = ApplicationState.DDMFLDRS
        Else
            cfgPath = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & "DDMFLDRS.CFG"
        End If

        If My.Computer.FileSystem.FileExists(cfgPath) Then
            Dim rootName As String
            Dim custPaths() As String
            Dim parentNode As TreeNode
            Dim newNode As TreeNode

            custPaths = File.ReadAllLines(cfgPath)
            rootName = "DDMROOTCLIENTNAMEDDM"
            parentNode = CustTree.Nodes.Add("Sample, Joe (6789)", "Sample, Joe (6789)", 2, 2)
            newNode = parentNode

            For Each custPath As String In custPaths
                ' Each line is a full path, so the walk restarts at the root for every line.
                parentNode = newNode

                For Each folderName As String In custPath.Split("\")
                    ' The root token only marks the start of a path and is mapped onto the sample
                    ' node rather than made into a folder.
                    If folderName <> rootName Then
                        If folderName = "<CURYEAR>" Then
                            folderName = TAXYEAR
                        End If

                        ' Existing levels are reused and missing ones are created, so shared
                        ' prefixes become one branch and line order does not matter.
                        If parentNode.Nodes.ContainsKey(folderName) Then
                            parentNode = parentNode.Nodes.Find(folderName, False)(0)
                        Else
                            parentNode = parentNode.Nodes.Add(folderName, folderName, 2, 2)
                        End If
                    End If
                Next

            Next

        Else
            ' The config file doesn't exist, so build the default folders
            Dim smpl As TreeNode = CustTree.Nodes.Add("Sample, Joe (6789)", "Sample, Joe (6789)", 2, 2)
            Dim tax As TreeNode = smpl.Nodes.Add("Tax", "Tax", 2, 2)
            ' Add the current tax year
            tax.Nodes.Add(TAXYEAR, TAXYEAR, 2, 2)

        End If

        ' ExpandAll shows every level so the user sees the whole layout at once.
        CustTree.ExpandAll()

    End Sub


End Class

''' <summary>
''' Sorts tree nodes by their text with the Windows shell's logical comparison, where digit runs
''' compare as numbers, so "Folder2" comes before "Folder10".
''' </summary>
Public Class TreeViewComparer : Implements IComparer
    Declare Unicode Function StrCmpLogicalW Lib "shlwapi.dll" (ByVal s1 As String, ByVal s2 As String) As Integer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' The result is negative, zero or positive, as IComparer requires.
        Return StrCmpLogicalW(TryCast(x, TreeNode).Text, TryCast(y, TreeNode).Text)
    End Function
End Class

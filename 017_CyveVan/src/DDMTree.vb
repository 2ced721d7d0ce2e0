' A WinForms TreeView that shows folders on disk as nodes and keeps a shared root prefix, ddmPath,
' which the path helpers prepend or strip, so they give useful results only after a builder or
' loadSingleClient has set it. Client trees are built from a name index: each root node gets its
' documents folder in Tag and the encryptSSN value in Name, and selection by ID and
' GetClientEncSSNFromNode rely on that. Children are filled one level at a time and reloaded from
' disk in BeforeExpand. Path walkers match node texts segment by segment, and Option Compare Text
' makes those = comparisons ignore case. Drag, drop and the drop menu hand off to DragDropDDM with
' the shared list view.
Option Compare Text

Imports System.IO
Imports System.Text
Imports Ionic.Zip
Imports ObroLin

Public Class DDMTree

    ''' <summary>
    ''' The root prefix of node paths. BuildTree and the client builders give it exactly one
    ''' trailing backslash before using it; the loadSingleClient overloads assign it without one.
    ''' </summary>
    Dim ddmPath As String
    Dim lastNode As TreeNode

    ''' <summary>
    ''' Holds Current Mouse Over Node
    ''' </summary>
    Property CurrentMouseOverNodePath As String = ""

    ''' <summary>
    ''' Mono selects a node by first expanding its closed folders, and BeforeExpand reloads a folder's
    ''' children from disk, so a node just added there drops out of the tree and Mono fails on it. There
    ''' the folders are opened here first and the reloaded node of the same path is selected.
    ''' </summary>
    Public Shadows Property SelectedNode As TreeNode
        Get
            Return MyBase.SelectedNode
        End Get
        Set(value As TreeNode)
            ' Runs only under Mono (the Mono.Runtime type resolves) and only for a node of this
            ' tree; elsewhere the value goes straight to the base setter.
            If value IsNot Nothing AndAlso value.TreeView Is Me AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' FullPath joins node texts with the tree's PathSeparator, so splitting on it
                ' gives one text per level, starting at the root.
                Dim segments As String() = value.FullPath.Split({PathSeparator}, StringSplitOptions.None)
                Dim level As TreeNodeCollection = Nodes
                Dim found As TreeNode = Nothing
                For i As Integer = 0 To segments.Length - 1
                    ' The first sibling with matching text wins, and Option Compare Text makes the
                    ' match ignore case.
                    found = level.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = segments(i))
                    If found Is Nothing Then Exit For
                    ' Every ancestor is opened but not the last segment. Expanding can raise
                    ' BeforeExpand and replace the children, so the next level is read from
                    ' found.Nodes only after expanding.
                    If i < segments.Length - 1 AndAlso Not found.IsExpanded Then found.Expand()
                    level = found.Nodes
                Next
                ' For "Smith (1234)\2019\Letters" the walk opens the first two nodes and keeps the
                ' freshly loaded "Letters" node. If a segment is missing, found is Nothing and the
                ' original node is kept.
                If found IsNot Nothing Then value = found
            End If
            MyBase.SelectedNode = value
        End Set
    End Property

    Private foundFolders() As String
    Private rightMouse As Boolean
    ''' <summary>
    ''' Cleared by EndDropMenu when the drop menu ends without a move or copy.
    ''' </summary>
    Public Property rightButton() As Boolean
        Get
            Return rightMouse
        End Get
        Set(ByVal value As Boolean)
            rightMouse = value
        End Set
    End Property
    ''' <summary>
    ''' Images are keyed and added in the order cabinet, drawer, folder, file, so ImageIndex 1 and 2
    ''' used below pick drawer and folder. An empty ddmPath makes the helpers work on unprefixed
    ''' paths until a builder runs.
    ''' </summary>
    Public Sub New()
        Dim ilist As New ImageList

        InitializeComponent()

        With ilist.Images
            .Add("cabinet", My.Resources.cabinet)
            .Add("drawer", My.Resources.drawer_2)
            .Add("folder", My.Resources.file)
            .Add("file", My.Resources.File_32x32)
        End With
        ilist.ImageSize = New Size(20, 20)
        ilist.ColorDepth = ColorDepth.Depth32Bit
        Me.ImageList = ilist

        ddmPath = ""
    End Sub

    ''' <summary>
    ''' dataPath is not stored here. The four images go in without keys, in the same order as the
    ''' other constructor, so the numeric indexes mean the same, at the ImageList's default size.
    ''' </summary>
    Public Sub New(dataPath As String)
        InitializeComponent()
        Me.ImageList = New ImageList
        With Me.ImageList.Images
            .Add(My.Resources.CABINET_16x16)
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
            .Add(My.Resources.File_32x32)
        End With
    End Sub

    ''' <summary>
    ''' Walks breadth-first from ddmPath &amp; tn.FullPath and adds every folder it reaches, the
    ''' start folder included, as a direct child of tn, not nested. Each child's key and text are
    ''' the full path. For ddmPath "C:\D\" and tn "A" the children are "C:\D\A", then "C:\D\A\x" and
    ''' so on.
    ''' </summary>
    Public Function getFolderList(tn As TreeNode) As IEnumerable

        Dim sPath As String = ""

        sPath = ddmPath & tn.FullPath


        Dim level As Integer = tn.Level
        Dim folderQueue As New Queue(Of String)
        folderQueue.Enqueue(sPath)

        While folderQueue.Count > 0
            sPath = folderQueue.Dequeue()

            ' level is fixed at tn.Level for the whole walk, so every child gets image 1 under a
            ' root node and image 2 otherwise.
            Select Case level
                Case 0
                    tn.Nodes.Add(sPath, sPath, 1, 1)
                Case 1
                    tn.Nodes.Add(sPath, sPath, 2, 2)
                Case Else
                    tn.Nodes.Add(sPath, sPath, 2, 2)
            End Select

            ' Directory.GetDirectories throws on a missing or unreadable folder, and nothing here
            ' catches it.
            For Each subfolder As String In Directory.GetDirectories(sPath)
                folderQueue.Enqueue(subfolder)
            Next

        End While

    End Function

    Public Sub BuildTree(datapath As String)

        ' Every exit of this method must reach EndUpdate and ResumeLayout, or the control stays
        ' frozen; the early Return in the Catch repeats them for that reason.
        BeginUpdate()
        Me.SuspendLayout()
        Nodes.Clear()
        ddmPath = datapath
        ' TrimEnd drops every trailing backslash before one is added, so "C:\Data\\" and "C:\Data"
        ' both become "C:\Data\".
        ddmPath = ddmPath.TrimEnd("\") & "\"
        If My.Computer.FileSystem.DirectoryExists(datapath) Then

            Dim di As DirectoryInfo = New DirectoryInfo(datapath)
            Dim children() As DirectoryInfo

            ' If the top level can't be listed, the tree is left empty.
            Try
                children = di.GetDirectories()
            Catch ex As Exception
                Me.ResumeLayout()
                EndUpdate()
                Return
            End Try

            For Each cdi As DirectoryInfo In children
                ' ToUpper makes the three excluded folder names match in any case.
                If cdi.Name.ToUpper <> "SERVPACK" And cdi.Name.ToUpper <> "DORTEMEX" And cdi.Name.ToUpper <> "WELRARIO" Then
                    Dim n As TreeNode = Nodes.Add(cdi.Name, cdi.Name)
                    ' Each top-level folder gets one level of children now; deeper levels come
                    ' from BeforeExpand.
                    ApplicationCode.PopulateTreeViewToLevel1(ddmPath & cdi.Name, n, False)
                End If
            Next

        End If
        ' Goes through the shadowed SelectedNode setter, so the Mono path applies here too.
        If IsNothing(SelectedNode) AndAlso Nodes.Count > 0 Then
            SelectedNode = Nodes(0)
        End If

        Me.ResumeLayout()
        EndUpdate()

    End Sub

    ''' <param name="bFullTree">Determines if full tree should be built or Only top level nodes plus 1 level.</param>
    Public Sub BuildTreeWC(datapath As String, dbfPath As String, bFullTree As Boolean)

        BeginUpdate()
        Me.SuspendLayout()
        Nodes.Clear()
        ddmPath = datapath
        ' A "#" marker is stripped from the end: "D:\DT#\" loses its trailing backslash, then the
        ' "#", giving "D:\DT", and a backslash is added back later.
        If ddmPath.Contains("#") Then
            ddmPath = ddmPath.TrimEnd("\")
            ddmPath = ddmPath.TrimEnd("#")
        End If


        Dim strSupportPath As String = ""

        ' For 2018 the index is "name" plus the last two digits of the year plus ".ndx" under
        ' FrmMain.dbfPath, e.g. "name18.ndx". Any other year uses "name_ndx" under the dbfPath
        ' argument.
        If ApplicationState.TAXYEAR = "2018" Then
            strSupportPath = ApplicationState.FrmMain.dbfPath & "\name" & ApplicationState.TAXYEAR.Substring(2) & ".ndx"
        Else
            strSupportPath = dbfPath & "\name_ndx"
        End If

        If My.Computer.FileSystem.FileExists(strSupportPath) Then

            Dim ntvfs As FileStream = Nothing
            Dim ntvbs As BinaryReader
            Dim sCurrent As String = ""
            Dim ByteArr1 As Char()
            Dim Bytes1 As Char()
            Dim ByteArr2 As Char()

            Try

                ' FileShare.ReadWrite lets the file open while another process still has it open
                ' for writing.
                ntvfs = New FileStream(strSupportPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ntvbs = New BinaryReader(ntvfs)

                ReDim ByteArr1(0 To 49)
                ReDim Bytes1(0 To 49)
                ReDim ByteArr2(0 To 22)

                ddmPath = ddmPath.TrimEnd("\") & "\"
                Dim at As Integer = 0

                ' The client records come from ReadNameNDXFile, which reads the same file for the
                ' current tax year, one entry per client in file order.
                Dim listOfClients As List(Of ReadNameNDX) = (New ReadNameNDX).ReadNameNDXFile(strSupportPath, ApplicationState.TAXYEAR)

                LoadingWindow.Show()
                LoadingWindow.Update()

                For Each nextClient In listOfClients
                    Dim encSSN As String = GWDownload.encryptSSN(nextClient.IDNumber.ToString)
                    Dim strIDNum As String = nextClient.IDNumber
                    Dim strName As String = New String(nextClient.TaxPayerName.Trim())

                    ' Pads the ID to nine digits and keeps characters 5 to 8, the last four:
                    ' "12345" becomes "000012345" and then "2345".
                    Dim lFolderID As String = Microsoft.VisualBasic.Right("000000000" & strIDNum, 9).Substring(5) ' Get only the last 4 digits
                    ' Client folders are grouped under the last character of the ID: an ID ending
                    ' in 9 gives ddmPath & "9\" & encSSN & "\documents".
                    Dim clientFolderPath As String = ddmPath + strIDNum.Last & "\" + encSSN & "\documents"

                    Dim sName As String = strName.Trim() & " (" & lFolderID & ")"
                    Dim n As New TreeNode(sName)
                    n.Tag = clientFolderPath
                    ' Name holds the encryptSSN value, which selectTreeNodeFromSSN matches and
                    ' GetClientEncSSNFromNode returns from the root.
                    n.Name = encSSN
                    n.ImageIndex = 2
                    Nodes.Add(n)
                    ' bFullTree fills the client's whole folder tree now; otherwise only its
                    ' direct subfolders are added and deeper levels load on expand.
                    If bFullTree = True Then
                        ApplicationCode.PopulateFullTreeView(clientFolderPath, n, 1, False)
                    Else
                        AddDirectories2(n)
                    End If
                    at += 1

                Next
                LoadingWindow.Close()
            Catch ex As Exception
                LoadingWindow.Close()
                MsgBox("There Is a problem reading the name index file. Some names may Not be In the tree list.", MsgBoxStyle.Critical, "Contoso Documents")
                If sCurrent.Trim() <> "" Then
                    MsgBox(sCurrent)
                End If
            Finally
                If ntvfs IsNot Nothing Then
                    ntvfs.Close()
                End If
            End Try

        Else
            ' With no index file the main form is closed, but this method still goes on to add the
            ' General node and select a node.
            MsgBox("The tax software has Not been Set up yet." & " Please open the tax software And choose Tools>Repair Index Files." & " On the Repair Index Files dialog screen, choose Repair all indexes.", MsgBoxStyle.Critical, "Setup Error")
            ApplicationState.FrmMain.Close()
        End If

        ' Turning sorting off keeps index-file order and lets General stay at position 0 after
        ' Insert.
        Sorted = False

        Dim genPath As String = ddmPath
        ' Derives the shared folder from the client root by upper-casing it and replacing "DT\":
        ' "D:\DT\" becomes "D:\DDM\GENERAL".
        genPath = genPath.ToUpper.Replace("DT\", "DDM\GENERAL")
        If My.Computer.FileSystem.DirectoryExists(genPath) Then
            Dim n As New TreeNode("General")
            n.Tag = genPath
            ' A fixed nine-zero Name sets General apart from the client nodes, whose Name is the
            ' encryptSSN value.
            n.Name = "000000000"
            n.ImageIndex = 2
            Nodes.Insert(0, n)
            ApplicationCode.PopulateTreeViewToLevel1(genPath, n, True)
        End If

        If IsNothing(SelectedNode) AndAlso Nodes.Count > 0 Then
            SelectedNode = Nodes(0)
        End If

        Me.ResumeLayout()
        EndUpdate()

    End Sub


    Public Sub BuildTreeWC2018(datapath As String, dbfPath As String, bFullTree As Boolean)

        BeginUpdate()
        Me.SuspendLayout()
        Nodes.Clear()
        ddmPath = datapath
        If ddmPath.Contains("#") Then
            ddmPath = ddmPath.TrimEnd("\")
            ddmPath = ddmPath.TrimEnd("#")
        End If

        ' Unlike BuildTreeWC, the index path always uses the dbfPath argument and the two-digit
        ' year form.
        Dim strSupportPath As String = dbfPath & "\name" & ApplicationState.TAXYEAR.Substring(2) & ".ndx"

        If My.Computer.FileSystem.FileExists(strSupportPath) Then

            Dim ntvfs As FileStream = Nothing
            Dim ntvbs As BinaryReader
            Dim sCurrent As String = ""
            Dim ByteArr1 As Char()
            Dim Bytes1 As Char()
            Dim ByteArr2 As Char()

            Try

                ntvfs = New FileStream(strSupportPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ntvbs = New BinaryReader(ntvfs)

                ReDim ByteArr1(0 To 49)
                ReDim Bytes1(0 To 49)
                ReDim ByteArr2(0 To 21)

                ddmPath = ddmPath.TrimEnd("\") & "\"

                Dim clientCount As Integer = 0

                ' The loop has no exit test. At end of file ReadChars returns a short array and
                ' the next ReadChar or ReadUInt32 throws EndOfStreamException, which is caught
                ' silently as the normal end.
                Do
                    ' Each record is read in order: a 50-character name, one character, an
                    ' unsigned 32-bit ID, then 50 and 22 characters that are read only to move
                    ' past them. With single-byte text a record spans 127 bytes.
                    ByteArr1 = ntvbs.ReadChars(50) 'reads full field size, not just the data.
                    Dim strName As String = New String(ByteArr1)
                    Dim a1 As Char = ntvbs.ReadChar()
                    Dim MyLong As Long = ntvbs.ReadUInt32
                    Bytes1 = ntvbs.ReadChars(50)
                    ByteArr2 = ntvbs.ReadChars(22)

                    Dim pDocDir As New StringBuilder(ddmPath, 256)

                    Dim encSSN As String = ApplicationCode.encryptSSN(MyLong.ToString)

                    ' Same layout as BuildTreeWC: the last digit of the ID picks the group folder,
                    ' then the encryptSSN value, then documents.
                    Dim clientFolderPath As String = ddmPath & MyLong.ToString.Last() & "\" & encSSN & "\documents"
                    Dim sMessage As String
                    sMessage = String.Format("strName = {0} - IDNum = {1} - clientFolderPath = {2} ", strName, MyLong.ToString(), clientFolderPath)
                    System.Diagnostics.Debug.WriteLine("In PopulateTreeViewWC - sMessage = " & sMessage)

                    ' ToString("000000000") pads to nine digits and Substring(5) keeps the last
                    ' four: 12345 shows as "(2345)".
                    Dim n As New TreeNode(strName.Trim() & " (" & MyLong.ToString("000000000").Substring(5) & ")")

                    n.Tag = clientFolderPath
                    n.Name = encSSN
                    n.ImageIndex = 2
                    Nodes.Add(n)
                    If bFullTree = True Then
                        ApplicationCode.PopulateFullTreeView(clientFolderPath, n, 1, False)
                    Else
                        AddDirectories2(n)
                    End If
                    clientCount += 1
                    ' Only when the counter reaches exactly 200, since it is never reset, the tree
                    ' is unfrozen and DoEvents lets the form repaint and process its pending
                    ' messages once in the middle of the build.
                    If clientCount = 200 Then
                        Me.ResumeLayout()
                        EndUpdate()
                        System.Windows.Forms.Application.DoEvents()
                        BeginUpdate()
                        Me.SuspendLayout()

                    End If
                Loop
            Catch EOF As EndOfStreamException
                'End of File
            Catch ex As Exception
                ' Other read errors end the build at the current record and keep the nodes added
                ' so far.
                MsgBox("There is a problem reading the name index file. Some names may not be in the tree list.", MsgBoxStyle.Critical, "Contoso Documents")
                If sCurrent.Trim() <> "" Then
                    MsgBox(sCurrent)
                End If
            Finally
                If ntvfs IsNot Nothing Then
                    ntvfs.Close()
                End If
            End Try

        Else
            MsgBox("The Tax software has not been setup yet.  Please go into the tax software and choose, Tools>Repair Index Files.  Choose Repair All, and then Replace Current Index.", MsgBoxStyle.Critical, "Setup Error")
            ApplicationState.FrmMain.Close()
        End If

        Sorted = False

        Dim genPath As String = ddmPath
        genPath = genPath.ToUpper.Replace("DT\", "DDM\GENERAL")
        If My.Computer.FileSystem.DirectoryExists(genPath) Then
            Dim n As New TreeNode("General")
            n.Tag = genPath
            n.Name = "000000000"
            n.ImageIndex = 2
            Nodes.Insert(0, n)
            ApplicationCode.PopulateTreeViewToLevel1(genPath, n, True)
        End If

        If IsNothing(SelectedNode) Then
            SelectedNode = Nodes(0)
        End If

        Me.ResumeLayout()
        EndUpdate()

    End Sub

    ''' <summary>
    ''' Replaces tn's children with one node per direct subfolder of the path in tn.Tag, each
    ''' carrying its full path in Tag.
    ''' </summary>
    Public Shared Sub AddDirectories2(ByVal tn As TreeNode)
        tn.Nodes.Clear()

        ' Starts with 101 slots; when rCount reaches the last index (100) the array grows by 200
        ' to 301 slots, and so on.
        Dim nodeList(100) As TreeNode

        Dim rCount As Integer = 0

        Try
            Dim di As DirectoryInfo = New DirectoryInfo(tn.Tag)
            For Each i As DirectoryInfo In di.GetDirectories
                If rCount = UBound(nodeList) Then
                    ReDim Preserve nodeList(UBound(nodeList) + 200)
                End If
                ' The selected image stays 0 while ImageIndex is then set to 2.
                nodeList(rCount) = New TreeNode(i.Name, 0, 0)
                nodeList(rCount).Tag = i.FullName
                nodeList(rCount).ImageIndex = 2
                rCount += 1
            Next
            ' Take(rCount) skips the unused slots, and one AddRange adds all children at once.
            tn.Nodes.AddRange(nodeList.Take(rCount).ToArray)
        Catch Ex As Exception
            'Anything that can go wrong. Just pass
        End Try
    End Sub

    ''' <summary>
    ''' Climbs to the root and returns its Name: the encryptSSN value for client nodes, "000000000"
    ''' under General, and the folder name for nodes built by BuildTree.
    ''' </summary>
    Public Function GetClientEncSSNFromNode(tn As TreeNode) As String
        'Example SelectedFilePath = 
        '     "G:\Data\Testing_2016\99701300000000001\documents\Screen Clip.png"
        ' GetClientEncSSNFromNode(e.Node) should return "99701300000000001"

        If IsNothing(tn.Parent) Then
            Return tn.Name
        End If

        While Not IsNothing(tn.Parent)
            Dim tn1 As TreeNode = tn.Parent
            tn = tn1
        End While
        Return tn.Name
    End Function

    ''' <summary>
    ''' Strips dataPath, matched in any case by upper-casing both, then splits on backslashes. Each
    ''' pass looks for the child whose text matches the segment at its own level. A match is
    ''' selected or re-handled, expanded, and its children are scanned next.
    ''' </summary>
    Public Sub selectTreeNodeFromPath(nodePath As String, Optional isSearch As Boolean = False)
        nodePath = nodePath.ToUpper.Replace(ApplicationState.FrmMain.dataPath.ToUpper, "")
        Dim fullpath As String() = nodePath.Split("\")
        Dim tnc As TreeNodeCollection = Nodes
        Dim nextlevel As TreeNodeCollection
        Dim collectionCnt As Long = fullpath.Length

        BeginUpdate()
        ' A pass that finds no match leaves tnc equal to nextlevel, which ends the loop; an empty
        ' collection ends it too. nextlevel is Nothing on the first test, so Equals is False
        ' there.
        While tnc.Count <> 0 And tnc.Equals(nextlevel) = False
            nextlevel = tnc
            For Each chld_tn As TreeNode In tnc
                ' Reaching a node one level below the last segment means the whole path has been
                ' matched.
                If (chld_tn.Level = fullpath.Length) Then
                    Exit While
                End If
                ' For dataPath "D:\DATA\" and "d:\data\Smith\2019" the segments are "SMITH" and
                ' "2019": "Smith" matches at level 0 and "2019" at level 1.
                If UCase(chld_tn.Text) = UCase(fullpath(chld_tn.Level)) Then
                    If Not IsNothing(SelectedNode) Then
                        ' When the selected node already has the matched text, the node is not
                        ' reselected; PerformAfterSelect runs on the match instead. isSearch is
                        ' passed on, and bOnLoad is cleared only when it is False.
                        If SelectedNode.Text = chld_tn.Text And Not isSearch Then
                            ApplicationState.FrmMain.bOnLoad = False
                            ApplicationState.FrmTreeView.PerformAfterSelect(chld_tn, False)
                        ElseIf SelectedNode.Text = chld_tn.Text And isSearch Then
                            ApplicationState.FrmTreeView.PerformAfterSelect(chld_tn, True)
                        Else
                            SelectedNode = chld_tn
                        End If
                    Else
                        SelectedNode = chld_tn
                    End If

                    ' Expanding can reload the children in BeforeExpand, so tnc is read after the
                    ' Expand call.
                    chld_tn.Expand()
                    tnc = chld_tn.Nodes
                    Exit For
                End If
            Next
        End While

        EndUpdate()
        If Not IsNothing(SelectedNode) Then
            SelectedNode.EnsureVisible()
        Else
            ' With nothing selected, PerformAfterSelect is still called, with Nothing.
            ApplicationState.FrmTreeView.PerformAfterSelect(SelectedNode, False)
        End If
    End Sub

    ''' <summary>
    ''' Takes the first search hit: its client name when SelectedDDM is 0, otherwise its directory,
    ''' upper-cased, as the path to select. True means the search found something, not that a node
    ''' was selected.
    ''' </summary>
    Public Function selectTreeNodeFromPortalName(nodePath As String) As Boolean
        Dim blnSuccessful As Boolean = True
        Dim searchList As List(Of DirectoryStructure) = ApplicationCode.SearchText(nodePath.ToLower, False, True)

        If searchList IsNot Nothing Then
            If searchList.Count > 0 Then
                If ApplicationState.SelectedDDM = 0 Then
                    nodePath = searchList.Item(0).ClientName.ToUpper
                Else
                    nodePath = searchList.Item(0).BuildDirectory.ToUpper
                End If
            Else
                blnSuccessful = False
                Return blnSuccessful
            End If
        Else
            blnSuccessful = False
            Return blnSuccessful
        End If
        selectTreeNodeFromPath(nodePath)
        Return blnSuccessful
    End Function

    ''' <summary>
    ''' Only when SelectedDDM is 0 is the name swapped for the first hit's client name; otherwise
    ''' the given name is walked as a path.
    ''' </summary>
    Public Function selectClientFolderFromName(name As String) As Boolean
        Dim blnSuccessful As Boolean = True
        Dim searchList As List(Of DirectoryStructure) = ApplicationCode.SearchClient(name)

        If searchList IsNot Nothing Then
            If searchList.Count > 0 Then

                If ApplicationState.SelectedDDM = 0 Then
                    name = searchList.Item(0).ClientName.ToUpper
                End If
            Else
                blnSuccessful = False
                Return blnSuccessful
            End If
        Else
            blnSuccessful = False
            Return blnSuccessful
        End If
        selectTreeNodeFromPath(name)
        Return blnSuccessful
    End Function

    ''' <summary>
    ''' In the archive cabinet node texts mirror folder names, so the path is rebuilt from ddmPath
    ''' and FullPath; other trees keep the full path in Tag, which must not be Nothing.
    ''' </summary>
    Public Function getPathFromNode(tn As TreeNode) As String
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            Return ddmPath & tn.FullPath
        Else
            Return tn.Tag.ToString
        End If
    End Function

    Protected Overrides Sub OnAfterCollapse(ByVal tvcea As System.Windows.Forms.TreeViewEventArgs)
        BeginUpdate()
        Me.SuspendLayout()
        ' Collapses each direct child once its parent has closed.
        For Each n As TreeNode In tvcea.Node.Nodes
            n.Collapse()
        Next
        Me.ResumeLayout()
        EndUpdate()
    End Sub

    Private Sub DDMTree_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles Me.BeforeCollapse

    End Sub


    Private Sub DDMTree_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles Me.BeforeExpand
        If IsNothing(e.Node) Then
            Exit Sub
        Else
            ' loadSingleClient sets this flag while it builds a path chain, so the expansions it
            ' causes don't replace those nodes with a fresh load.
            If ApplicationState.bIsSearchTree Then
                Exit Sub
            End If
            If ApplicationState.SelectedDDM = 0 Then
                BeginUpdate()
                ' Children are cleared before the reload so expanding twice doesn't add
                ' duplicates.
                e.Node.Nodes.Clear()
                ApplicationCode.PopulateTreeViewToNextLevel(CType(e.Node.Tag, String), e.Node, False)
                Me.EndUpdate()
            Else
                ' Outside mode 0, root nodes keep the children they were built with, and only
                ' deeper nodes reload on each expand.
                If Me.Nodes.Contains(e.Node) = False Then
                    BeginUpdate()
                    e.Node.Nodes.Clear()
                    ApplicationCode.PopulateTreeViewToNextLevel(CType(e.Node.Tag, String), e.Node, False)
                    Me.EndUpdate()
                End If
            End If
        End If
    End Sub

    Private Sub DDMTree_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        If ApplicationState.SelectedDDM = 0 Then
            ' Mode 0 passes False to DragDropDDM.DragDrop and every other mode passes True.
            DragDropDDM.DragDrop(sender, e, ApplicationState.FrmListView.DdmListView1, False)
        Else
            DragDropDDM.DragDrop(sender, e, ApplicationState.FrmListView.DdmListView1, True)
        End If
    End Sub

    Private Sub DDMTree_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        ' With the setting off, DragDropDDM.DragEnter is not called for this tree.
        If My.Settings.TurnDragDropOn = True Then
            DragDropDDM.DragEnter(sender, e, ApplicationState.FrmListView.DdmListView1)
        End If
    End Sub

    Private Sub DDMTree_DragLeave(sender As Object, e As EventArgs) Handles Me.DragLeave
        DragDropDDM.DragLeave(sender, e)
    End Sub

    Private Sub DDMTree_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
    End Sub

    Private Sub DDMTree_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles Me.ItemDrag
        If My.Settings.TurnDragDropOn = True Then
            ' Starts a move-only drag of the node item; QueryContinueDrag below decides when it
            ' drops or cancels.
            Me.DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Private Sub CancelDragItem_Click(sender As Object, e As EventArgs) Handles CancelDragMenuItem.Click
        EndDropMenu()
    End Sub

    ''' <summary>Undoes the drop highlight and drops the dragged files when the drop menu is left without a move or copy.</summary>
    Private Sub EndDropMenu()
        ' destinationNode is read from the drop menu's context and must be set before this runs.
        Dim dropNode As TreeNode = DragDropContext1.destinationNode
        ' The drop highlight is undone by copying the parent's colours; a root node has no parent
        ' and goes back to the tree's own colours.
        If dropNode.Parent IsNot Nothing Then
            dropNode.BackColor = dropNode.Parent.BackColor
            dropNode.ForeColor = dropNode.Parent.ForeColor
        Else
            dropNode.BackColor = Color.Empty
            dropNode.ForeColor = Color.Empty
        End If
        DragDropContext1.files = Nothing
        Me.rightButton = False
    End Sub
    Private Sub MoveDragItem_Click(sender As Object, e As EventArgs) Handles MoveDragMenuItem.Click
        DragDropDDM.MoveDragItemClick(sender, e, ApplicationState.FrmListView.DdmListView1)
    End Sub

    Private Sub CopyDragItem_Click(sender As Object, e As EventArgs) Handles CopyDragMenuItem.Click
        DragDropDDM.CopyDragItemClick(sender, e, ApplicationState.FrmListView.DdmListView1)
    End Sub

    Private Sub DDMTree_QueryContinueDrag(sender As Object, e As QueryContinueDragEventArgs) Handles Me.QueryContinueDrag
        e.Action = DragAction.Drop

        ' Escape cancels the drag. The left mouse button still held keeps it going (the right one
        ' below); it drops once both are released, whatever modifier keys are held.
        If e.EscapePressed Then
            e.Action = DragAction.Cancel
            Exit Sub
        End If
        ' Bit 1 of KeyState is the left mouse button.
        If ((e.KeyState And 1) <> 0) Then
            e.Action = DragAction.Continue
            Exit Sub
        End If


        If ((e.KeyState And 2) <> 0) Then 'The right mouse button is down.
            e.Action = DragAction.Continue
        End If

    End Sub

    Private Sub DragDropContext1_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles DragDropContext1.Closed
        ' Clicking an item already runs that item's handler (Cancel, Move or Copy), so only other
        ' closings, such as Escape or a click outside, end the drop here.
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            EndDropMenu()
        End If
    End Sub

    Private Sub DDMTree_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Delete
                ' Delete goes through the tree form's delete menu item, the same path as clicking
                ' it.
                ApplicationState.FrmTreeView.DeleteToolStripMenuItem1.PerformClick()
        End Select
    End Sub

    Public Function selectedClientFolder() As String
        ' Needs a selected node. In the archive cabinet it must be at least two levels deep:
        ' "Cab\Drawer\Smith\2019" gives "Smith"; other trees return the root text.
        Dim folderPath As String = SelectedNode.FullPath
        Dim returnString As String
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            returnString = Split(folderPath, "\")(2)
        Else
            returnString = Split(folderPath, "\")(0)
        End If
        Return returnString
    End Function

    Public Function GetClientFolderFromPath(path As String) As String
        ' Replace is ordinal and case-sensitive, so path must start with ddmPath in the same case,
        ' or the prefix stays in.
        Dim folderPath As String = path.Replace(ddmPath, "")
        Dim returnString As String
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            returnString = Split(folderPath, "\")(2)
        Else
            ' With ddmPath "D:\DT\", "D:\DT\Clients\S\Smith\DorteMex" leaves
            ' "Clients\S\Smith\DorteMex", and the check below turns "Clients" into "Smith".
            returnString = Split(folderPath, "\")(0)
            ' Batch jobs' folders are Clients\<letter>\<client>\DorteMex: the client's is the third.
            If returnString.Equals("Clients", StringComparison.OrdinalIgnoreCase) Then returnString = Split(folderPath, "\")(2)
        End If
        Return returnString
    End Function

    Public Function GetClientFolderFromPath(path As String, ByVal bGW As Boolean) As String
        Dim folderPath As String = path.Replace(ddmPath, "")
        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            ' A path with no backslash is returned whole. Two parts give the second and three or
            ' more give the third: "Cab\Smith" gives "Smith" and "Cab\Dr\Smith\x" also gives
            ' "Smith".
            If folderPath.Contains("\") Then
                Dim values = Split(folderPath, "\")
                If values.Count > 2 Then
                    Return values(2)
                ElseIf values.Count = 2 Then
                    Return values(1)
                End If
            Else
                Return folderPath
            End If
        Else
            Return Split(folderPath, "\")(0)
        End If

    End Function

    Public Function GetClientFoldersPathFromNode(tn As TreeNode) As String
        Dim folderPath As String = tn.FullPath
        Dim returnString As String = ""
        Dim tempString As String

        If ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet Then
            ' Keeps the first three levels, each followed by a backslash, so "Cab\Dr\Smith\2019"
            ' becomes ddmPath & "Cab\Dr\Smith\". The node must be at least two levels deep.
            For i = 0 To 2
                returnString += Split(folderPath, "\")(i) + "\"
            Next
            tempString = ddmPath.TrimEnd("\") + "\" + returnString
        Else
            returnString = tn.Tag.ToString
            ' Cuts Tag at its first "\documents" and puts it back, so any node under a client
            ' yields that client's documents folder. A Tag without "\documents" makes IndexOf -1
            ' and Substring throw.
            Dim index = returnString.IndexOf("\documents")
            tempString = returnString.Substring(0, index) & "\documents"
        End If
        Return tempString
    End Function

    Public Sub selectTreeNodeFromSSN(ssn As String, encrypt As Boolean)
        Dim encryptedSSN As String = ""

        If encrypt Then
            encryptedSSN = ApplicationCode.encryptSSN(ssn)
        Else
            encryptedSSN = ssn
        End If

        Dim tnc As TreeNodeCollection = Nodes
        Me.BeginUpdate()
        ' Only root nodes are checked, and Name is compared ignoring case; the first match is
        ' selected and expanded.
        For Each chld_tn As TreeNode In tnc
            If chld_tn.Name.ToUpper = encryptedSSN.ToUpper Then
                SelectedNode = chld_tn
                chld_tn.Expand()
                Exit For
            End If
        Next
        Me.EndUpdate()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Same segment walk as selectTreeNodeFromPath, but each matching node on the way is selected
    ''' and scrolled into view without calling PerformAfterSelect, and the tree takes focus at the
    ''' end.
    ''' </summary>
    Public Sub selectTreeNodeFromTreePath(nodePath As String)
        nodePath = nodePath.ToUpper.Replace(ApplicationState.FrmMain.dataPath.ToUpper, "")
        Dim fullpath As String() = nodePath.Split("\")
        Dim tnc As TreeNodeCollection = Nodes
        Dim nextlevel As TreeNodeCollection
        Dim collectionCnt As Long = fullpath.Length
        BeginUpdate()
        While tnc.Count <> 0 And tnc.Equals(nextlevel) = False
            nextlevel = tnc
            For Each chld_tn As TreeNode In tnc
                If (chld_tn.Level = fullpath.Length) Then
                    Exit While
                End If
                If UCase(chld_tn.Text) = UCase(fullpath(chld_tn.Level)) Then
                    SelectedNode = chld_tn
                    chld_tn.EnsureVisible()
                    chld_tn.Expand()
                    tnc = chld_tn.Nodes
                    Exit For
                End If
            Next
        End While
        EndUpdate()
        Me.Focus()
    End Sub

    Public Sub loadSingleClient(IDNum As String, folderName As String)
        Dim encryptedSSN As String, clientFolderPath As String

        ' The tree is emptied first, so the client appears as the only root node.
        Nodes.Clear()
        ddmPath = ApplicationState.FrmMain.dataPath
        If ddmPath.Contains("#") Then
            ddmPath = ddmPath.TrimEnd("\")
            ddmPath = ddmPath.TrimEnd("#")
        End If
        encryptedSSN = ApplicationCode.encryptSSN(IDNum.ToString)
        Dim tnc As TreeNodeCollection, foundNodes() As TreeNode
        tnc = Nodes
        foundNodes = tnc.Find(encryptedSSN, False)
        If foundNodes.Count > 0 Then
            SelectedNode = foundNodes(0)
        Else
            ' Builds the same folder layout as the client builders: last character of the ID, then
            ' the encryptSSN value, then documents.
            clientFolderPath = ddmPath.TrimEnd("\") & "\" & IDNum.Last & "\" & encryptedSSN & "\documents"
            ' Substring(5, 4) needs an ID of at least nine characters; for nine digits it is the
            ' last four.
            Dim n As New TreeNode(folderName.Trim() & " (" & IDNum.Substring(5, 4) & ")")
            If My.Computer.FileSystem.DirectoryExists(clientFolderPath) Then
                n.Tag = clientFolderPath
                n.Name = encryptedSSN
                Nodes.Add(n)
                ApplicationCode.PopulateTreeViewToLevel1(clientFolderPath, n, True)
                ' bOnLoad is cleared before selecting, just as in selectTreeNodeFromPath.
                ApplicationState.FrmMain.bOnLoad = False
                SelectedNode = n
            Else
                ' When the folder is missing, the tree stays empty after the message.
                MsgBox("There is no documents folder for " & folderName.Trim() & " (" & IDNum.Substring(5, 4) & ").  Path should be: " & clientFolderPath & ".", MsgBoxStyle.Critical, "IDM Error")
            End If

        End If


    End Sub

    Public Sub loadSingleClient(FolderPath As String, bIsArchive As Boolean)
        ddmPath = ApplicationState.FrmMain.dataPath
        If ddmPath.Contains("#") Then
            ddmPath = ddmPath.TrimEnd("\")
            ddmPath = ddmPath.TrimEnd("#")
        End If

        ' The length of dataPath, untrimmed, marks where the relative part of FolderPath starts,
        ' so FolderPath must begin with dataPath.
        Dim startindex = ApplicationState.FrmMain.dataPath.Length
        Dim tNodes As TreeNodeCollection, foundNodes() As TreeNode
        tNodes = Nodes
        ' Find looks only at root nodes (searchAllChildren False), matching their Name against the
        ' full FolderPath.
        foundNodes = tNodes.Find(FolderPath, False)
        If foundNodes.Count > 0 Then
            SelectedNode = foundNodes(0)
        Else
            If (My.Computer.FileSystem.DirectoryExists(FolderPath)) Then
                ' The flag makes BeforeExpand skip reloads while the path chain is built and
                ' expanded, and it is cleared again once the tree is refreshed.
                ApplicationState.bIsSearchTree = True
                Nodes.Clear()
                BeginUpdate()
                CollapseAll()
                Dim folderPathToSearch As String = FolderPath.Substring(startindex)
                Dim newNode As TreeNode = Nothing
                Dim foundInTracking As Boolean = False
                Dim lastFoundNode As TreeNode = Nothing

                newNode = ApplicationCode.AddFullPathToTreeView(Me, folderPathToSearch, foundInTracking, lastFoundNode)

                If newNode IsNot Nothing Then
                    ApplicationState.FrmMain.bOnLoad = False
                    Me.SelectedNode = newNode
                    ' The last node of the chain is selected and given one level of children from
                    ' its Tag.
                    ApplicationCode.PopulateTreeViewToLevel1(newNode.Tag, newNode, False)
                End If
                EndUpdate()
                Me.Refresh()
                ApplicationState.bIsSearchTree = False
            Else
                MsgBox("There is no documents folder for " & FolderPath & ".  Path should be: " & FolderPath & ".", MsgBoxStyle.Critical, "IDM Error")
            End If
        End If
    End Sub

    Private Sub DDMTree_ClientSizeChanged(sender As Object, e As EventArgs) Handles Me.ClientSizeChanged
    End Sub

    Private Sub DDMTree_Click(sender As Object, e As EventArgs) Handles Me.Click
        Try
            ' Reading the selected node first means a click with no selection throws, and the
            ' empty Catch then skips the telemetry call.
            Dim myNode = DirectCast(sender, TreeView).SelectedNode.FullPath
            Dim myTag = DirectCast(sender, TreeView).SelectedNode.Tag
            ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TreeViewSelectedClient.ToString(), "Selected Client-Tree")
        Catch ex As Exception
        End Try
    End Sub


End Class

Option Compare Text
Imports Ionic.Zip
Imports System.Runtime.InteropServices
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Data
Imports CyveVan.ApplicationState
Imports System.Reflection
Imports System.Security.Principal
Imports System.Diagnostics
Imports System.Collections.ObjectModel
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' Static helpers shared by the forms. They cover tree search and highlighting, saving dropped
''' e-mail attachments, switching views through the shared ApplicationState forms, building tree
''' nodes from relative paths, and keeping ApplicationState.DirectorySearchList in step with the
''' client folders on disk. Apart from oCallback, no state is held here; the rest lives in
''' ApplicationState.
''' </summary>
Public Class ApplicationCode
    Public Delegate Sub ShowProgressDelegate(ByVal Text As String)
    ''' <summary>
    ''' Progress sink invoked once at the end of BuildAllDirectoryBackgroundWC. It must be assigned
    ''' before that method runs, because invoking a Nothing delegate throws NullReferenceException.
    ''' </summary>
    Public Shared oCallback As ApplicationCode.ShowProgressDelegate

    ''' <summary>
    ''' Highlights in yellow every node, at any depth, whose text contains sText (ignoring case) and
    ''' makes each one visible. TheTree is late-bound, so it must expose Nodes, SelectedNode,
    ''' CollapseAll and BackColor. The selection ends on the last match in depth-first order.
    ''' Highlights left by an earlier search stay unless ClearBackColor or an empty sText runs
    ''' first.
    ''' </summary>
    Public Shared Sub FindByText(ByVal sText As String, ByRef TheTree As Object)
        Dim TreeNC As TreeNodeCollection = TheTree.Nodes
        Dim oNode As TreeNode
        ' An empty search resets the view: the tree collapses, the tree and all nodes go white,
        ' and the first root is scrolled into view, so the tree looks unsearched.
        If sText = "" Then
            TheTree.CollapseAll()
            TheTree.BackColor = Color.White
            ClearBackColor(TheTree)
            If TheTree.Nodes.Count > 0 Then
                TheTree.Nodes(0).EnsureVisible()
            End If
        Else
            For Each oNode In TreeNC
                If oNode.Text.ToLower.Contains(sText.ToLower) Then
                    oNode.BackColor = Color.Yellow
                    oNode.EnsureVisible()
                    ' A node whose Name contains "isfile" stands for a file, so its parent folder
                    ' node is selected instead of the file itself.
                    If oNode.Name.ToLower.Contains("isfile") Then
                        TheTree.SelectedNode = oNode.Parent
                    Else
                        TheTree.SelectedNode = oNode
                    End If
                End If
                ' Recursion runs for every root, matched or not, so matches below non-matching
                ' parents are still found.
                FindRecursive(oNode, sText, TheTree)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Depth-first worker for FindByText with the same matching and selection rules. It descends
    ''' into every child whether or not that child matched.
    ''' </summary>
    Public Shared Sub FindRecursive(ByVal tNode As TreeNode, ByVal sText As String, ByRef TheTree As Object)
        Dim aNode As TreeNode

        For Each aNode In tNode.Nodes
            If aNode.Text.ToLower.Contains(sText.ToLower) Then
                aNode.BackColor = Color.Yellow
                aNode.EnsureVisible()
                If aNode.Name.ToLower.Contains("isfile") Then
                    TheTree.SelectedNode = aNode.Parent
                Else
                    TheTree.SelectedNode = aNode
                End If
            End If
            FindRecursive(aNode, sText, TheTree)
        Next
    End Sub

    ''' <summary>
    ''' Resets every node at every depth to white, undoing highlights set by FindByText,
    ''' FindRecursive, ButtonFindNext_Click and ButtonFindPrev_Click. The tree's own BackColor is
    ''' left as it is.
    ''' </summary>
    Public Shared Sub ClearBackColor(ByRef TheTree As Object)
        Dim TreeNC As TreeNodeCollection = TheTree.Nodes
        Dim oNode As TreeNode
        For Each oNode In TreeNC
            oNode.BackColor = Color.White
            ClearRecursive(oNode)
        Next
    End Sub

    ''' <summary>
    ''' Recursive half of ClearBackColor; it visits the whole subtree below treeNode.
    ''' </summary>
    Public Shared Sub ClearRecursive(ByVal treeNode As TreeNode)
        Dim aNode As TreeNode

        For Each aNode In treeNode.Nodes
            aNode.BackColor = Color.White
            ClearRecursive(aNode)
        Next
    End Sub

    ''' <summary>
    ''' Handles an attachment dragged from a mail client. The file name comes from the
    ''' "FileGroupDescriptor" data and the bytes from "FileContents". The bytes are written to a
    ''' file in the temp folder, copied into SavePath and registered in DirectorySearchList, and
    ''' then the temp copy is deleted. Any exception along the way is shown in a message box and
    ''' stops the remaining steps.
    ''' </summary>
    Public Shared Sub SaveEmailAttachment(ByVal e As System.Windows.Forms.DragEventArgs, ByVal SavePath As String, ByRef TheNode As TreeNode)
        Dim theNewFile As System.IO.Stream
        Dim theFileChar As Char
        ' Holds 512 bytes, indexes 0 to 511, because VB array bounds are upper bounds rather than
        ' lengths.
        Dim theBytes(511) As Byte
        Dim AttachmentName As New System.Text.StringBuilder("")
        Dim NameCounter As Integer

        Try
            'GET THE FILENAME OF THE ATTACHMENT
            'It will be saved in a specific section of the draop
            'So break it down to get it

            'First let us create a file stream from within the DragEventArgs
            theNewFile = e.Data.GetData("FileGroupDescriptor")

            'Now pull out 512 bytes of data
            theNewFile.Read(theBytes, 0, 512)

            'Now we know where the block of data is. Iterate from there down
            'The name of the file is contained with the data. Get the whole thing
            'And put it in the theFileChar variable. We will then use that 
            'to create a file
            NameCounter = 76
            ' Bytes are taken one at a time from index 76 until a zero byte; each byte becomes one
            ' Char with code point 0 to 255. If no zero appears up to index 511, the read runs
            ' past the buffer and the resulting IndexOutOfRangeException is caught by the Catch
            ' below.
            While theBytes(NameCounter) <> 0
                theFileChar = System.Convert.ToChar(theBytes(NameCounter))
                AttachmentName.Append(theFileChar)
                NameCounter = NameCounter + 1
            End While
            'at this point we need to get rid of our file pointer, so lets Close the file
            theNewFile.Close()

            'NOTE: The MS Word drop operation uses the MemoryStream rather
            '      than the method FileGroupDescriptor. Instead we have to
            '      create a new object to get the data from the generic
            '      object passed in. We'll call that one oEvtMemoryStream
            Dim AttachmentFullName As String = System.IO.Path.GetTempPath & System.IO.Path.GetFileName(AttachmentName.ToString)

            'Lets save the file to the TEMP path
            Dim oEvtMemoryStream As System.IO.MemoryStream = e.Data.GetData("FileContents", True)
            ' The whole FileContents stream is loaded into memory. New Byte(Length - 1) gives
            ' exactly Length bytes, and an empty stream yields a zero-length array.
            Dim bBuffer() As Byte = New Byte(oEvtMemoryStream.Length - 1) {}
            ' Rewinds first, because the stream may not be at its start when it arrives; Read then
            ' fills the buffer from offset 0.
            oEvtMemoryStream.Position = 0
            oEvtMemoryStream.Read(bBuffer, 0, oEvtMemoryStream.Length)
            ' FileMode.Create overwrites any earlier temp file with the same name, so dropping the
            ' same attachment again does not fail at this step.
            Dim newFileStream As New System.IO.FileStream(AttachmentFullName, IO.FileMode.Create)
            newFileStream.Write(bBuffer, 0, bBuffer.Length)
            newFileStream.Close()

            Dim AttachmentFileInfo As New System.IO.FileInfo(AttachmentFullName)
            ' The file is checked on disk after the write and before anything is copied or
            ' registered.
            If AttachmentFileInfo.Exists Then
                'Save a copy of the file to the FileAttachments Folder in the FileFolder
                My.Computer.FileSystem.CopyFile(AttachmentFileInfo.FullName, SavePath + "\" + AttachmentFileInfo.Name)
                ' Registers the copied file so searches find it without a rebuild. SavePath is
                ' passed as both DirName and BuildDirectory, and AddToDirectorySearchList appends
                ' the file name to the latter.
                AddToDirectorySearchList(SavePath + "\" + AttachmentFileInfo.Name, AttachmentFileInfo.Name, SavePath, FileType.Filetype, SavePath)
                'Delete the temp file
                AttachmentFileInfo.Delete()
            Else
                ' Goes to trace output only; the user sees no message in this case.
                Trace.WriteLine("File was not created!")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same name extraction as SaveEmailAttachment and returns the temp-folder path the
    ''' attachment would be written to; it neither reads "FileContents" nor writes anything. On an
    ''' exception the message is shown and the function ends without a Return, so the caller
    ''' receives Nothing.
    ''' </summary>
    Public Shared Function GetEmailAttachmentPath(ByVal e As System.Windows.Forms.DragEventArgs, ByVal SavePath As String) As String
        Dim theNewFile As System.IO.Stream
        Dim theFileChar As Char
        Dim theBytes(511) As Byte
        Dim AttachmentName As New System.Text.StringBuilder("")
        Dim NameCounter As Integer

        Try
            'GET THE FILENAME OF THE ATTACHMENT
            'It will be saved in a specific section of the draop
            'So break it down to get it

            'First let us create a file stream from within the DragEventArgs
            theNewFile = e.Data.GetData("FileGroupDescriptor")

            'Now pull out 512 bytes of data
            theNewFile.Read(theBytes, 0, 512)

            'Now we know where the block of data is. Iterate from there down
            'The name of the file is contained with the data. Get the whole thing
            'And put it in the theFileChar variable. We will then use that 
            'to create a file
            NameCounter = 76
            While theBytes(NameCounter) <> 0
                theFileChar = System.Convert.ToChar(theBytes(NameCounter))
                AttachmentName.Append(theFileChar)
                NameCounter = NameCounter + 1
            End While
            'at this point we need to get rid of our file pointer, so lets Close the file
            theNewFile.Close()

            ' GetFileName drops any folder part of the descriptor name, so the result sits
            ' directly in the temp folder. For example, "report.pdf" gives GetTempPath &
            ' "report.pdf".
            Return (System.IO.Path.GetTempPath & System.IO.Path.GetFileName(AttachmentName.ToString))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Tears down the current layout before a new one is loaded. It asks both directory workers to
    ''' stop, closes the search archive form and every docked content, and clears the FrmLanraFen
    ''' reference. CancelAsync only sets a cancellation request, so a worker may still be running
    ''' when this returns.
    ''' </summary>
    Public Shared Sub CloseAllForms()
        Try
            If ApplicationState.FrmMain.BGWorkerGetDirs IsNot Nothing AndAlso ApplicationState.FrmMain.BGWorkerGetDirs.IsBusy = True Then
                ApplicationState.FrmMain.BGWorkerGetDirs.CancelAsync()
            End If
            If ApplicationState.FrmMain.BGWorkerGetDirsWC IsNot Nothing AndAlso ApplicationState.FrmMain.BGWorkerGetDirsWC.IsBusy = True Then
                ApplicationState.FrmMain.BGWorkerGetDirsWC.CancelAsync()
            End If

            ApplicationState.FrmSearchArchive.Close()
            ' The loop relies on each Close removing the content from DockPanel1.Contents, so that
            ' index 0 is always the next one. A For Each over the same collection would see it
            ' change during enumeration.
            Do While ApplicationState.FrmMain.DockPanel1.Contents.Count > 0
                DirectCast(ApplicationState.FrmMain.DockPanel1.Contents(0), DockContent).Close()
            Loop

            ' Closing alone leaves the shared field pointing at the closed form; setting it to
            ' Nothing clears that reference.
            ApplicationState.FrmLanraFen = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only tears down the current layout; it builds no panels itself.
    ''' </summary>
    Public Shared Sub LoadWCView()
        Try
            CloseAllForms()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same teardown as LoadWCView; no archive panels are built here.
    ''' </summary>
    Public Shared Sub LoadArchiveView()

        Try
            CloseAllForms()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the layout for the cabinet chosen in ApplicationState.SelectedDDM: 0 loads
    ''' working-cabinet data, any other value loads archive data. Both routes load the panels of
    ''' UserViewPrior and start filling the search list asynchronously. Neither route calls
    ''' CloseAllForms first.
    ''' </summary>
    Public Shared Sub LoadNewView()
        Try
            If ApplicationState.SelectedDDM = 0 Then
                ' The setup path is derived from the program folder. For example, exeDir "C:\DDM\"
                ' and TAXYEAR "2021" give "C:\CF\", trimmed to "C:\CF", then "C:\CF\Config.21".
                ' ToUpper runs first so that Replace, which is case-sensitive, finds "DDM" in any
                ' casing.
                Dim sTaxSetupPath As String = ApplicationState.FrmMain.exeDir.ToUpper.Replace("DDM", "CF").TrimEnd("\") + "\Config." + ApplicationState.TAXYEAR.Substring(2)
                ' The tax setup is reloaded only when that file exists; otherwise whatever setup
                ' was loaded before stays in effect.
                If My.Computer.FileSystem.FileExists(sTaxSetupPath) Then
                    ApplicationState.FrmMain.LoadTaxSetup(False)
                End If
                ApplicationState.FrmMain.bSingleClientMode = False
                ' pdataPath is pointed at the working-cabinet folder before LoadPanels and
                ' LoadSearchListAsync run.
                ApplicationState.FrmMain.pdataPath = ApplicationState.FrmMain.WCDataPath
                ApplicationState.FrmMain.LoadPanels(ApplicationState.UserViewPrior, False)
                ApplicationState.FrmMain.LoadSearchListAsync()
                ApplicationState.FrmMain.DataPathStatusBar.Text = ""
            Else
                ApplicationState.FrmMain.GetArchiveDataPath()
                ApplicationState.FrmMain.bSingleClientMode = False
                ApplicationState.FrmMain.LoadPanels(ApplicationState.UserViewPrior, False)
                ApplicationState.FrmMain.LoadSearchListAsync()
                ' Archive mode shows the upper-cased data path in the status bar, while the
                ' working-cabinet branch blanks it.
                ApplicationState.FrmMain.DataPathStatusBar.Text = ApplicationState.FrmMain.pdataPath.ToUpper
                ApplicationState.FrmMain.IntializeSFPView()
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Closes everything, then reloads the panels of UserViewBasic rather than UserViewPrior.
    ''' </summary>
    Public Shared Sub LoadTabbedView()
        Try
            CloseAllForms()
            ApplicationState.FrmMain.LoadPanels(ApplicationState.UserViewBasic, False)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' In archive mode, passes the selected node's FullPath back to selectTreeNodeFromPath; outside
    ''' archive mode nothing happens. A node must be selected, otherwise reading FullPath throws
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Sub RefreshTree(ByVal IsArchive As Boolean)
        If IsArchive Then
            Dim spath As String = ApplicationState.FrmTreeView.DdmTree1.SelectedNode.FullPath
            ApplicationState.FrmTreeView.DdmTree1.selectTreeNodeFromPath(spath, False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DdmTree1 from disk and tries to return to the node that was selected. The branch
    ''' follows ApplicationState.SelectedDDM: 0 builds the working-cabinet tree from WCDataPath and
    ''' DBFFile, and anything else builds the archive tree from dataPath. Both branches then reload
    ''' the search list synchronously, and the type filter is reset to Type_All first.
    ''' </summary>
    Public Shared Sub ReBuildFullTree(ByVal IsArchive As Boolean)
        Dim sPath As String = ""
        ApplicationState.SelectedType = ClientTypeReturn.Type_All

        If ApplicationState.SelectedDDM = 0 Then
            ' The path string is captured before the rebuild replaces the nodes; afterwards it is
            ' the only means of finding the node again.
            If ApplicationState.FrmTreeView.DdmTree1.SelectedNode IsNot Nothing Then
                sPath = ApplicationState.FrmTreeView.DdmTree1.SelectedNode.FullPath
            End If
            ApplicationState.FrmTreeView.DdmTree1.SelectedImageIndex = folderIconType.Client
            ApplicationState.FrmTreeView.DdmTree1.BuildTreeWC(ApplicationState.FrmMain.WCDataPath, ApplicationState.FrmMain.DBFFile, False)
            ' The old selection is restored only if the rebuilt tree already has a selected node;
            ' otherwise sPath goes unused.
            If ApplicationState.FrmTreeView.DdmTree1.SelectedNode IsNot Nothing Then
                ApplicationState.FrmTreeView.DdmTree1.selectTreeNodeFromPath(sPath, False)
            End If
            ApplicationState.FrmMain.LoadSearchList()
        Else
            If ApplicationState.FrmTreeView.DdmTree1.SelectedNode IsNot Nothing Then
                sPath = ApplicationState.FrmTreeView.DdmTree1.SelectedNode.FullPath
            End If
            ApplicationState.FrmTreeView.DdmTree1.SelectedImageIndex = folderIconType.TaxYear
            ApplicationState.FrmTreeView.DdmTree1.BuildTree(ApplicationState.FrmMain.dataPath)
            If ApplicationState.FrmTreeView.DdmTree1.SelectedNode IsNot Nothing Then
                ApplicationState.FrmTreeView.DdmTree1.selectTreeNodeFromPath(sPath, False)
            End If
            ApplicationState.FrmMain.LoadSearchList()
        End If
    End Sub

    Public Shared Function GetTreeNodByPath(ByVal sPath As String, ByVal bWC As Boolean) As ClientTreeList

        'HELPER Function using new Client Class


        Return Nothing
    End Function


    Public Shared Function GetTreeNodByPath(ByVal sPath As String) As System.Windows.Forms.TreeNode

        'HELPER Function

        Return Nothing
    End Function

    Public Shared Function GetClientNameList(ByVal bWC As Boolean) As List(Of String)


        Return New List(Of String)
    End Function

    Public Shared Function GetClientIDList(ByVal bWC As Boolean) As List(Of String)


        Return New List(Of String)
    End Function

    Public Shared Function GetClientData(ByVal sID As String, ByVal sLastName As String, ByVal sFirstName As String) As ClientList


        Return New ClientList
    End Function

    'MAIN CLIENT SEARCH FUNCTIONS
    Public Shared Function GetClientWithNoIDandName(ByVal sID As String, ByVal sLastName As String, ByVal sFirstName As String) As List(Of ClientTreeList)

        Return New List(Of ClientTreeList)
    End Function


    Public Shared Function GetFullPath(sSearh As String) As String


        Return ""
    End Function


    ''' <summary>
    ''' String.Contains compares ordinally, so this test is case-sensitive regardless of Option
    ''' Compare Text.
    ''' </summary>
    Public Shared Function FindInClients(ByVal Client As ClientTreeList) As Boolean

        If Client.ToSearchString.Contains(ApplicationState.SearchString) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Steps forward through FoundClients. CurrentSearchNodeIndex holds the 1-based position of the
    ''' match shown last, with 0 meaning none yet. The call shows position CurrentSearchNodeIndex +
    ''' 1 and stores that position back. All tree highlights are cleared first, so only the current
    ''' match is yellow.
    ''' </summary>
    Public Shared Sub ButtonFindNext_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef FoundClients As List(Of ClientTreeList), ByRef CurrentSearchNodeIndex As Integer, ByRef TheTree As Object, ByRef CurrentSearchNode As TreeNode, ByRef TheListView As Object, ByVal searchString As String)
        Dim CurrentIndex As Integer = 1
        ApplicationCode.ClearBackColor(TheTree)

        If FoundClients IsNot Nothing Then
            ' Wrap-around: with 3 matches and index 3, the index resets to 0, so this call shows
            ' the first match and stores 1. An empty list also resets to 0 and shows nothing.
            If CurrentSearchNodeIndex >= FoundClients.Count Then
                CurrentSearchNodeIndex = 0
                CurrentSearchNode = Nothing
            End If
            For Each Client In FoundClients
                If CurrentIndex = CurrentSearchNodeIndex + 1 Then
                    Client.ClientNode.BackColor = Color.Yellow
                    Client.ClientNode.EnsureVisible()
                    CurrentSearchNode = Client.ClientNode
                    CurrentSearchNodeIndex = CurrentIndex
                    ' For a file match, ShowFiles lists the containing folder. Every row whose
                    ' name plus the extension in column 1 contains searchString (ignoring case)
                    ' gets a yellow background and blue text.
                    If Client.ListType = ClientTreeListType.File Then
                        TheListView.ShowFiles(TheTree.getPathFromNode(CurrentSearchNode))
                        For Each lvItem As ListViewItem In TheListView.Items
                            Dim sName As String = lvItem.Text
                            Dim sExtension As String = lvItem.SubItems(1).Text
                            If (sName + sExtension).ToLower.Contains(searchString.ToLower) Then
                                ' IndexOf gives the row's position so it can be addressed through
                                ' Items; it is the same row object as lvItem.
                                Dim nFoundIndex As Integer = TheListView.Items.IndexOf(lvItem)
                                TheListView.Items(nFoundIndex).BackColor = Color.Yellow
                                TheListView.Items(nFoundIndex).ForeColor = Color.Blue
                            End If
                        Next
                        Exit Sub
                    End If
                    ' Folder and client matches only list the node's files; no rows are
                    ' highlighted.
                    TheListView.ShowFiles(TheTree.getPathFromNode(CurrentSearchNode))
                    Exit Sub
                End If
                CurrentIndex += 1
            Next
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Mirror of ButtonFindNext_Click stepping backwards: it shows position CurrentSearchNodeIndex
    ''' - 1 and stores it. From position 1 it wraps to the end; with 4 matches the index becomes 5
    ''' and this call shows match 4. With index 0, no position equals -1, so the call only clears
    ''' highlights.
    ''' </summary>
    Public Shared Sub ButtonFindPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs, ByRef FoundClients As List(Of ClientTreeList), ByRef CurrentSearchNodeIndex As Integer, ByRef TheTree As Object, ByRef CurrentSearchNode As TreeNode, ByRef TheListView As Object, ByVal searchString As String)
        Dim CurrentIndex As Integer = 1

        ApplicationCode.ClearBackColor(TheTree)

        If CurrentSearchNodeIndex = 1 AndAlso FoundClients IsNot Nothing Then
            CurrentSearchNodeIndex = FoundClients.Count + 1
            CurrentSearchNode = Nothing
        End If

        If FoundClients IsNot Nothing Then
            For Each Client In FoundClients
                If CurrentIndex = CurrentSearchNodeIndex - 1 Then
                    Client.ClientNode.BackColor = Color.Yellow
                    Client.ClientNode.EnsureVisible()
                    CurrentSearchNode = Client.ClientNode
                    CurrentSearchNodeIndex = CurrentIndex
                    If Client.ListType = ClientTreeListType.File Then
                        TheListView.ShowFiles(TheTree.getPathFromNode(CurrentSearchNode))
                        For Each lvItem As ListViewItem In TheListView.Items
                            Dim sName As String = lvItem.Text
                            Dim sExtension As String = lvItem.SubItems(1).Text
                            If (sName + sExtension).ToLower.Contains(searchString.ToLower) Then
                                Dim nFoundIndex As Integer = TheListView.Items.IndexOf(lvItem)
                                TheListView.Items(nFoundIndex).BackColor = Color.Yellow
                                TheListView.Items(nFoundIndex).ForeColor = Color.Blue
                            End If
                        Next
                        Exit Sub
                    End If
                    TheListView.ShowFiles(TheTree.getPathFromNode(CurrentSearchNode))
                    Exit Sub
                End If
                CurrentIndex += 1
            Next
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Win32 INI reader. It copies the value of lpKeyName in section lpAppName of lpFileName into
    ''' the buffer, up to nSize characters, falls back to lpDefault, and returns the number of
    ''' characters copied. Auto lets the runtime pick the ANSI or Unicode entry point.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, _
ByVal lpReturnedString As Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Reads the whole tax setup file as text and chooses the cabinet from the character at index
    ''' 3846. That character is trimmed and converted to Boolean by VB conversion rules: True yields
    ''' ArchiveCabinet and False yields WorkingCabinet. A file of 3846 characters or fewer reaches
    ''' the end without a Return, so the result is the enum's default value of zero.
    ''' </summary>
    Public Shared Function GettSelectedDDMFromTaxProg(ByVal taxsetupPath As String) As WhichDDM
        Dim iByteCountForDeductions As Integer = 3846
        Dim objStreamReader As System.IO.StreamReader
        objStreamReader = FileIO.FileSystem.OpenTextFileReader(taxsetupPath)
        Dim sTaxSetup As String = ""
        sTaxSetup = objStreamReader.ReadToEnd()
        objStreamReader.Close()
        If sTaxSetup.Length > iByteCountForDeductions Then
            If sTaxSetup.Substring(iByteCountForDeductions, 1).Trim Then
                Return ApplicationState.WhichDDM.ArchiveCabinet
            Else
                Return ApplicationState.WhichDDM.WorkingCabinet
            End If
        End If
    End Function

    ''' <summary>
    ''' Selects and expands the first direct child of tNode whose Level equals Level. Direct
    ''' children always sit at tNode.Level + 1, so any other Level value changes nothing.
    ''' </summary>
    Public Shared Sub ExpandNodeLevel(ByVal aTreeView As System.Windows.Forms.TreeView, ByVal tNode As System.Windows.Forms.TreeNode, ByVal Level As Integer)
        Dim aNode As TreeNode

        For Each aNode In tNode.Nodes
            If aNode.Level = Level Then
                aTreeView.SelectedNode = aNode
                aTreeView.SelectedNode.Expand()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Syncs two view-menu check marks with the docked forms that are actually open. Each mark is
    ''' cleared, then set again if a dock content named "FrmFindInFiles" or "FrmTVSelectView" is
    ''' present. With bWC True, both marks are left untouched.
    ''' </summary>
    Public Shared Sub SetMenuOtherViewsChecked(ByVal bWC As Boolean)

        If bWC = False Then
            Dim bFoundFI As Boolean = False
            Dim bFoundRT As Boolean = False
            ApplicationState.FrmTopMenu.TVDocumentSearchToolStripMenuItem.Checked = False
            ApplicationState.FrmTopMenu.TVChangeTreeViewToolStripMenuItem.Checked = False

            For Each f As IDockContent In ApplicationState.DockPanel1.Contents
                ' Select Case on strings follows Option Compare Text, so form names match without
                ' regard to case.
                Select Case DirectCast(f, DockContent).Name
                    Case "FrmFindInFiles"
                        bFoundFI = True
                    Case "FrmTVSelectView"
                        bFoundRT = True
                End Select
            Next
            If bFoundFI = True Then ApplicationState.FrmTopMenu.TVDocumentSearchToolStripMenuItem.Checked = True
            If bFoundRT = True Then ApplicationState.FrmTopMenu.TVChangeTreeViewToolStripMenuItem.Checked = True
        End If
    End Sub

    Public Shared Sub TVDocumentSearchToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Replaces the children of tn with one node per subfolder of the directory held in tn.Tag,
    ''' which must be a path string; only one level is read. Because Clear runs first, a missing
    ''' folder or denied access shows a message box and leaves tn with no children.
    ''' </summary>
    Public Shared Sub AddDirectories2(ByVal tn As TreeNode)

        tn.Nodes.Clear()

        'Expand the nodes
        Dim nodes(100) As TreeNode
        Dim selnode As TreeNode
        Dim nodeI As Integer = 0
        Dim level As Integer


        Try

            selnode = tn
            Dim dirInfo As New System.IO.DirectoryInfo(selnode.Tag)
            level = selnode.Level
            Dim diri As System.IO.DirectoryInfo
            For Each diri In dirInfo.GetDirectories

                ' The array starts with 101 slots and grows by 200 whenever the fill index reaches
                ' the upper bound, so there is always room for the next node.
                If nodeI = UBound(nodes, 1) Then
                    ReDim Preserve nodes(UBound(nodes, 1) + 200)
                End If

                If level = 0 Then
                    nodes(nodeI) = New TreeNode(diri.Name, 0, 0)
                    nodes(nodeI).Tag = diri.FullName
                Else
                    nodes(nodeI) = New TreeNode(diri.Name, 0, 0)
                    nodes(nodeI).Tag = diri.FullName
                End If
                nodeI = nodeI + 1

            Next
            ' Trims the array to the filled count before AddRange. With no subfolders, nodeI is 0,
            ' ReDim gives a zero-length array, and nothing is added.
            ReDim Preserve nodes(nodeI - 1)
            tn.Nodes.AddRange(nodes)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one child per subfolder of dir under parentNode, each with a "fakenode" child so the
    ''' tree shows an expand glyph before the real children are read. Keys are folder paths with the
    ''' leading dataPath removed; with dataPath "C:\Data\", folder "C:\Data\2021" gets key "2021".
    ''' Denied access adds a single "Access Denied" node instead.
    ''' </summary>
    Public Shared Sub PopulateTreeViewToLevel1(ByVal dir As String, ByVal parentNode As TreeNode, ByVal bIsWC As Boolean)
        Dim folder As String = String.Empty
        Try
            If IO.Directory.Exists(dir) Then
                Dim folders As String() = IO.Directory.GetDirectories(dir)
                If folders.Length <> 0 Then
                    Dim childNode As TreeNode = Nothing
                    Dim folderName As String = String.Empty
                    Dim nIndex As Integer
                    ' Substring(nIndex) expects every folder path to start with dataPath, so dir
                    ' must lie under it.
                    nIndex = ApplicationState.FrmMain.dataPath.Length
                    For Each folder In folders
                        folderName = IO.Path.GetFileName(folder)
                        Dim strChildName As String = folder.Substring(nIndex)
                        childNode = parentNode.Nodes.Add(strChildName, folderName)

                        If bIsWC Then
                            ' Working-cabinet trees use the client icon at every depth, while the
                            ' archive tree picks the icon from the node's depth.
                            childNode.ImageIndex = folderIconType.Client
                        Else
                            Select Case childNode.Level
                                Case eFrmLevelTypes.Year
                                    childNode.ImageIndex = folderIconType.TaxYear
                                Case eFrmLevelTypes.ClientType
                                    childNode.ImageIndex = folderIconType.ClientType
                                Case eFrmLevelTypes.ClientNumber
                                    childNode.ImageIndex = folderIconType.Client
                                Case Else
                                    childNode.ImageIndex = folderIconType.Client
                            End Select
                        End If

                        childNode.Tag = folder
                        ' Add used the relative path as the key; Name now becomes the bare folder
                        ' name, so later key lookups on this node match the folder name instead.
                        childNode.Name = folderName
                        childNode.Nodes.Add("fakenodekey", "fakenode")
                    Next


                End If
            End If
        Catch UnauthorizedEx As UnauthorizedAccessException
            parentNode.Nodes.Add("Access Denied")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the subfolders of dir under parentNode, skipping any whose relative-path key is already
    ''' present, so repeated calls on one node do not duplicate children. With bDontDoFolderCheck
    ''' True it descends through the whole folder tree at once. With False it goes one level and
    ''' gives a "fakenode" placeholder only to children that have subfolders of their own. Denied
    ''' access at dir ends the call silently.
    ''' </summary>
    Public Shared Sub PopulateTreeViewToNextLevel(ByVal dir As String, ByVal parentNode As TreeNode, ByVal bDontDoFolderCheck As Boolean)

        Dim folder As String = String.Empty
        Dim ChildNodes As New List(Of TreeNode)
        Try
            If IO.Directory.Exists(dir) Then
                Dim folders As String() = IO.Directory.GetDirectories(dir)
                If folders.Length <> 0 Then
                    Dim childNode As TreeNode = Nothing
                    Dim folderName As String = String.Empty
                    Dim nIndex As Integer

                    nIndex = ApplicationState.FrmMain.dataPath.Length
                    For Each folder In folders
                        folderName = IO.Path.GetFileName(folder)
                        Dim strChildName As String = folder.Substring(nIndex)
                        If parentNode.Nodes.ContainsKey(strChildName) = False Then
                            childNode = parentNode.Nodes.Add(strChildName, folderName)
                            ' Depth-based icons apply only to the archive cabinet; every other
                            ' cabinet gets the client icon.
                            If ApplicationState.SelectedDDM = WhichDDM.ArchiveCabinet Then
                                Select Case childNode.Level
                                    Case eFrmLevelTypes.Year
                                        childNode.ImageIndex = folderIconType.TaxYear
                                    Case eFrmLevelTypes.ClientType
                                        childNode.ImageIndex = folderIconType.ClientType
                                    Case eFrmLevelTypes.ClientNumber
                                        childNode.ImageIndex = folderIconType.Client
                                    Case Else
                                        childNode.ImageIndex = folderIconType.Client
                                End Select
                            Else
                                childNode.ImageIndex = folderIconType.Client
                            End If

                            childNode.Tag = folder
                            If bDontDoFolderCheck Then
                                PopulateTreeViewToNextLevel(childNode.Tag, childNode, True)
                            End If

                            If Not bDontDoFolderCheck Then
                                Try
                                    ' Only folders with children get the placeholder, so empty
                                    ' folders show no expand glyph. A denied subfolder shows a
                                    ' message, and the loop continues with the next folder.
                                    If IO.Directory.GetDirectories(folder).Count > 0 Then
                                        childNode.Nodes.Add("fakenodekey", "fakenode")
                                    End If
                                Catch ex As UnauthorizedAccessException
                                    'I don't know what to do with this. Its a little useless to keep running the loop.
                                    MessageBox.Show(String.Format("Access denied to {0}", folder.ToString), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End Try
                            End If
                        End If
                    Next
                End If
            End If
        Catch UnauthorizedEx As UnauthorizedAccessException
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure every segment of a path relative to dataPath exists as a node, creating missing
    ''' ones, and returns the deepest node reached. Keys are cumulative paths: "2021\Ind\123\a.pdf"
    ''' yields keys "2021", "2021\Ind", "2021\Ind\123" and "2021\Ind\123\a.pdf", and each Tag is
    ''' dataPath plus the key. The first newly added node that is an existing file is reported
    ''' through bFoundOneWithFiles and OneWithFilesTreeNode, which are left alone once the flag is
    ''' True.
    ''' </summary>
    Public Shared Function AddFullPathToTreeView(ByRef treeView As TreeView, ByVal strPath As String, ByRef bFoundOneWithFiles As Boolean, ByRef OneWithFilesTreeNode As TreeNode) As TreeNode


        Dim fullName As String = strPath
        Dim ReturnNode As TreeNode = Nothing
        Dim strPathDB As String = ApplicationState.FrmMain.dataPath

        ' A missing or disposed tree, or an empty path, returns Nothing.
        If Information.IsNothing(treeView) OrElse treeView.IsDisposed OrElse fullName = "" Then Return ReturnNode
        Dim folderArray() As String = Nothing
        folderArray = fullName.Split("\")

        ' A single-segment path becomes a root node only if no root has that key. When one already
        ' exists, Nothing is returned rather than that node.
        If fullName.Contains("\") = False Or folderArray.Length <= 1 Then


            Dim treeNodes = treeView.Nodes.Find(fullName, False)

            If treeNodes.Length > 0 Then
                Return ReturnNode
            Else
                'Add this node
                ReturnNode = treeView.Nodes.Add(fullName, fullName)
                ReturnNode.Tag = strPathDB + fullName
                Return ReturnNode
            End If
        End If


        Dim FoundNode As TreeNode = Nothing
        Dim sFolderPathSearch As String = folderArray(0)
        For FileIndex As Integer = 0 To folderArray.Length - 1
            Dim treeNodes() As TreeNode = Nothing

            If FoundNode IsNot Nothing Then
                ' FullPath joins node texts with the tree's PathSeparator. With the default "\",
                ' and each node's text being its segment, this equals the key of the next segment.
                sFolderPathSearch = FoundNode.FullPath + "\" + folderArray(FileIndex)
            End If
            ' Find with searchAllChildren True scans the whole tree for the cumulative key, so an
            ' existing node is reused wherever it sits.
            treeNodes = treeView.Nodes.Find(sFolderPathSearch, True)

            If treeNodes.Length <= 0 Then
                ' A .DAT or .DDMPSP segment is skipped when missing rather than added; existing
                ' ones are still walked into.
                If (IO.Path.GetExtension(sFolderPathSearch).ToUpper = ".DAT" Or IO.Path.GetExtension(sFolderPathSearch).ToUpper = ".DDMPSP") Then
                    Continue For
                End If
                'didn't find it, so add it.
                Dim ChildNode As New TreeNode(folderArray(FileIndex))
                If FoundNode Is Nothing Then
                    FoundNode = treeView.Nodes.Add(sFolderPathSearch, folderArray(FileIndex))
                Else
                    FoundNode = FoundNode.Nodes.Add(sFolderPathSearch, folderArray(FileIndex))
                End If

                FoundNode.Tag = strPathDB + sFolderPathSearch

                Select Case FoundNode.Level
                    Case eFrmLevelTypes.Year
                        FoundNode.ImageIndex = folderIconType.TaxYear
                    Case eFrmLevelTypes.ClientType
                        FoundNode.ImageIndex = folderIconType.ClientType
                    Case eFrmLevelTypes.ClientNumber
                        FoundNode.ImageIndex = folderIconType.Client
                        ' Nodes at client-number depth and deeper are filled at once with their
                        ' whole folder subtree, keyed relative to dataPath.
                        PopulateTreeViewToNextLevel(FoundNode.Tag, FoundNode, True)
                    Case Else
                        FoundNode.ImageIndex = folderIconType.Client
                        PopulateTreeViewToNextLevel(FoundNode.Tag, FoundNode, True)
                End Select

                ' File nodes get the shell icon for their extension, cached in SearchTree1's
                ' ImageList under that extension so each extension is extracted only once.
                ' ImageIndex and SelectedImageIndex both point at it.
                If IO.File.Exists(FoundNode.Tag) Then
                    'Here is where we assign the icon to the node
                    Dim sKey As String = IO.Path.GetExtension(sFolderPathSearch)
                    If ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.ContainsKey(sKey) = False Then
                        Dim objIcon As System.Drawing.Icon
                        objIcon = System.Drawing.Icon.ExtractAssociatedIcon(FoundNode.Tag)
                        ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.Add(sKey, objIcon)
                    End If
                    FoundNode.ImageIndex = ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.IndexOfKey(sKey)
                    FoundNode.SelectedImageIndex = ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.IndexOfKey(sKey)
                    If bFoundOneWithFiles = False Then
                        bFoundOneWithFiles = True
                        OneWithFilesTreeNode = FoundNode
                    End If
                End If

            Else
                FoundNode = treeNodes(0)
            End If
        Next
        ' FoundNode is the node of the last segment that was found or added; if every segment was
        ' skipped, Nothing is returned.
        If FoundNode IsNot Nothing Then
            ReturnNode = FoundNode
        End If
        Return ReturnNode
    End Function

    ''' <summary>
    ''' Working-cabinet variant of AddFullPathToTreeView, driven by a DirectoryStructure entry. A
    ''' client root node is found or created for the client's documents folder. Then the part of
    ''' Client.FullName below that folder is walked segment by segment, adding missing nodes. A
    ''' BuildDirectory without "\" only adds a root node and returns Nothing.
    ''' </summary>
    Public Shared Function AddFullPathToTreeViewWC(ByRef treeView As TreeView, ByRef Client As DirectoryStructure, ByRef bFoundOneWithFiles As Boolean, ByRef OneWithFilesTreeNode As TreeNode) As TreeNode


        Dim fullName As String = ""
        Dim ReturnNode As TreeNode = Nothing
        Dim strPathDB As String = ApplicationState.FrmMain.dataPath
        fullName = Client.BuildDirectory

        If Information.IsNothing(treeView) OrElse treeView.IsDisposed OrElse fullName = "" Then Return ReturnNode
        Dim iddmpathLen As Integer = ApplicationState.FrmMain.dataPath.Length
        Dim folderArray() As String = Nothing
        folderArray = fullName.Split("\")

        If fullName.Contains("\") = False Or folderArray.Length <= 1 Then
            Dim treeNodes = treeView.Nodes.Find(fullName, True)

            If treeNodes.Length > 0 Then
                Return ReturnNode
            Else
                'Add this node
                treeView.Nodes.Add(fullName, fullName)
                Return ReturnNode
            End If
        End If

        ' The client documents folder is dataPath, the last digit of the 9-digit ID, the encoded
        ' SSN, then "documents". IDNum 12345 formats as "000012345", giving
        ' dataPath\5\<encSSN>\documents, the same layout built in BuildAllDirectoryBackgroundWC.
        Dim ClientSName = strPathDB.TrimEnd("\") + "\" + Client.IDNum.ToString("000000000").Last + "\" + Client.encSSN + "\documents"
        Dim MainNode As TreeNode = Nothing
        ' The client root is found by its Name, which is set to encSSN below, so there is one root
        ' per client whatever its display text.
        Dim treeNodesM() As TreeNode = treeView.Nodes.Find(Client.encSSN, True)
        If treeNodesM.Length <= 0 Then
            MainNode = treeView.Nodes.Add(ClientSName, Client.ClientName)
            MainNode.Name = Client.encSSN
            MainNode.Tag = ClientSName
            ' A new client root is filled with its whole documents subtree immediately.
            PopulateTreeViewToNextLevel(MainNode.Tag, MainNode, True)
            MainNode.ImageIndex = folderIconType.Client

        Else
            MainNode = treeNodesM(0)
        End If

        Dim FoundNode As TreeNode = Nothing
        Dim sFolderPathSearch As String = ClientSName

        MainNode.Tag = ClientSName
        FoundNode = MainNode

        Dim sNewSearch As String
        Dim SplitN As Integer
        ' Equal lengths mean FullName is the documents folder itself, so the client root is the
        ' answer. Otherwise the remainder after the folder and its separator is taken;
        ' "...\documents\tax\a.pdf" leaves "tax\a.pdf".
        If ClientSName.Trim.Length = Client.FullName.Trim.Length Then
            Return FoundNode
        Else
            SplitN = ClientSName.Trim.Length
            If Client.FullName.Length > SplitN Then
                fullName = Client.FullName.Substring(SplitN + 1)
            Else
                fullName = Client.FullName
            End If
            folderArray = fullName.Split("\")
            ' A one-segment remainder is an item directly inside documents. .DAT and .DDMPSP
            ' entries add nothing. Anything else is added under the client root, keyed by FullName
            ' minus dataPath, with ImageIndex 3.
            If fullName.Contains("\") = False And folderArray.Length = 1 Then
                If (IO.Path.GetExtension(Client.FullName).ToUpper = ".DAT" Or IO.Path.GetExtension(Client.FullName).ToUpper = ".DDMPSP") Then
                    Return FoundNode
                End If


                Dim sFilePath As String = ""
                If Client.FullName.Length > iddmpathLen Then
                    sFilePath = Client.FullName.Substring(iddmpathLen)
                Else
                    sFilePath = Client.FullName
                End If

                If FoundNode.Nodes.ContainsKey(sFilePath) Then
                    Return FoundNode
                Else
                    'Add this node
                    FoundNode = FoundNode.Nodes.Add(sFilePath, folderArray(0))
                    FoundNode.Tag = Client.FullName
                    FoundNode.ImageIndex = 3

                    Return FoundNode
                End If
            ElseIf fullName.Contains("\") = False Or folderArray.Length <= 1 Then
                Dim treeNodes = treeView.Nodes.Find(fullName, True)
                If treeNodes IsNot Nothing Then
                    Return ReturnNode
                Else
                    If fullName.Length > iddmpathLen Then
                        Dim sSplit As String = fullName.Substring(iddmpathLen)
                        treeView.Nodes.Add(sSplit, fullName)
                    Else
                        treeView.Nodes.Add(fullName, fullName)
                    End If

                    Return ReturnNode
                End If
            End If

            sFolderPathSearch = folderArray(0)
            For FileIndex As Integer = 0 To folderArray.Length - 1
                Dim treeNodes As Windows.Forms.TreeNode() = Nothing

                If FoundNode IsNot Nothing Then
                    ' While still at the client root, the path restarts from the documents folder;
                    ' below it, each segment is appended to the running path, so sFolderPathSearch
                    ' stays absolute.
                    If FoundNode.Tag = ClientSName Then
                        sFolderPathSearch = ClientSName + "\" + folderArray(FileIndex)
                    Else
                        sFolderPathSearch = sFolderPathSearch + "\" + folderArray(FileIndex)

                    End If
                End If
                ' The lookup key is that path without the dataPath prefix; dataPath "C:\WC\" and
                ' "C:\WC\5\X\documents\tax" give "5\X\documents\tax".
                sNewSearch = sFolderPathSearch.Substring(iddmpathLen)
                treeNodes = treeView.Nodes.Find(sNewSearch, True)
                If treeNodes.Length <= 0 Then
                    'didn't find it, so add it.
                    Dim ChildNode As New TreeNode(folderArray(FileIndex))
                    If FoundNode Is Nothing Then
                        FoundNode = treeView.Nodes.Add(sFolderPathSearch, folderArray(FileIndex))
                    Else
                        'here we need to make sure we don't add a file if the blue line goes away
                        If IO.Path.GetExtension(Client.FullName).ToUpper = ".DAT" Or IO.Path.GetExtension(Client.FullName).ToUpper = ".DDMPSP" Then
                            Continue For
                        End If
                        FoundNode = FoundNode.Nodes.Add(sFolderPathSearch, folderArray(FileIndex))
                    End If

                    FoundNode.Tag = sFolderPathSearch

                    ' Every depth gets the client icon. At the two depths marked ssn and
                    ' documents, the new node is also filled with its full folder subtree.
                    Select Case FoundNode.Level
                        Case eFrmLevelTypes.Year 'iddm
                            FoundNode.ImageIndex = folderIconType.Client
                        Case eFrmLevelTypes.ClientType 'ssn
                            FoundNode.ImageIndex = folderIconType.Client
                            PopulateTreeViewToNextLevel(FoundNode.Tag, FoundNode, True)
                        Case eFrmLevelTypes.ClientNumber 'documents
                            FoundNode.ImageIndex = folderIconType.Client
                            PopulateTreeViewToNextLevel(FoundNode.Tag, FoundNode, True)
                        Case Else
                            FoundNode.ImageIndex = folderIconType.Client

                    End Select

                    ' Same icon caching and first-file reporting as AddFullPathToTreeView, testing
                    ' the absolute path directly since it is what Tag holds here.
                    If IO.File.Exists(sFolderPathSearch) Then
                        'Here is where we assign the icon to the node
                        Dim sKey As String = IO.Path.GetExtension(sFolderPathSearch)
                        If ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.ContainsKey(sKey) = False Then
                            Dim objIcon As System.Drawing.Icon
                            objIcon = System.Drawing.Icon.ExtractAssociatedIcon(sFolderPathSearch)
                            ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.Add(sKey, objIcon)
                        End If
                        FoundNode.ImageIndex = ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.IndexOfKey(sKey)
                        FoundNode.SelectedImageIndex = ApplicationState.FrmSearchArchive.SearchTree1.ImageList.Images.IndexOfKey(sKey)

                        If bFoundOneWithFiles = False Then
                            bFoundOneWithFiles = True
                            OneWithFilesTreeNode = FoundNode
                        End If
                    End If

                Else
                    FoundNode = treeNodes(0)
                End If
            Next
            If FoundNode IsNot Nothing Then
                ReturnNode = FoundNode
            End If
            Return ReturnNode
        End If
    End Function

    ''' <summary>
    ''' Extends the main tree for a "\"-separated path, but only under root nodes whose text equals
    ''' the first segment, compared without case under Option Compare Text. Each later segment is
    ''' matched among the current node's children by FullPath and added when absent, keyed by that
    ''' FullPath and tagged with dataPath plus it. If no root matches, nothing is added and Nothing
    ''' is returned.
    ''' </summary>
    Public Shared Function AddFullPathToMainTreeView(ByRef treeView As TreeView, ByVal strPath As String) As TreeNode


        Dim fullName As String = strPath
        Dim ReturnNode As TreeNode = Nothing
        Dim strPathDB As String = ApplicationState.FrmMain.dataPath
        If Information.IsNothing(treeView) OrElse treeView.IsDisposed OrElse fullName = "" Then Return ReturnNode
        Dim folderArray() As String = Nothing
        folderArray = fullName.Split("\")

        If fullName.Contains("\") = False Or folderArray.Length <= 1 Then


            ' A single segment adds a root, keyed and labelled with the path, only if no node
            ' anywhere has that key; either way Nothing is returned.
            If treeView.Nodes.Find(strPath, True).Length > 0 Then
                Return ReturnNode
            Else
                treeView.Nodes.Add(strPath, strPath)
                Return ReturnNode
            End If
        End If


        Dim FoundNode As TreeNode = Nothing

        For Each Node As TreeNode In treeView.Nodes
            Dim sFolderPathSearch As String = folderArray(0)
            If Node.Text <> folderArray(0) Then Continue For
            FoundNode = Node
            For FileIndex As Integer = 1 To folderArray.Length - 1
                Dim treeNodes As Windows.Forms.TreeNode() = Nothing

                If FoundNode IsNot Nothing Then
                    sFolderPathSearch = FoundNode.FullPath + "\" + folderArray(FileIndex)
                End If
                ' Only direct children are searched here, unlike the whole-tree Find in
                ' AddFullPathToTreeView.
                treeNodes = FoundNode.Nodes.Cast(Of TreeNode).Where(Function(r) r.FullPath = sFolderPathSearch).ToArray

                If treeNodes.Length <= 0 Then
                    Dim ChildNode As New TreeNode(folderArray(FileIndex))
                    If FoundNode Is Nothing Then
                        FoundNode = Node.Nodes.Add(sFolderPathSearch, folderArray(FileIndex))
                    Else
                        FoundNode = FoundNode.Nodes.Add(sFolderPathSearch, folderArray(FileIndex))
                    End If


                    FoundNode.Tag = strPathDB + sFolderPathSearch
                    ' Icon by depth: 0 is tax year, 1 is client type, 2 and deeper are client.
                    Select Case FoundNode.Level
                        Case 0
                            FoundNode.ImageIndex = folderIconType.TaxYear
                        Case 1
                            FoundNode.ImageIndex = folderIconType.ClientType
                        Case 2
                            FoundNode.ImageIndex = folderIconType.Client
                        Case Else
                            FoundNode.ImageIndex = folderIconType.Client
                    End Select


                Else
                    FoundNode = treeNodes(0)
                End If
            Next
        Next
        ' If several roots share the first segment, each is extended, and the node reached under
        ' the last of them is returned.
        If FoundNode IsNot Nothing Then
            ReturnNode = FoundNode
        End If
        Return ReturnNode
    End Function

    ''' <summary>
    ''' Returns the node for a "\"-separated path, creating missing ancestors first by recursing on
    ''' the parent path. For "a\b\c" it recurses to "a\b" and then "a". Each level is keyed and
    ''' labelled with its own segment and looked up only among its siblings, so repeated calls reuse
    ''' existing nodes.
    ''' </summary>
    Public Shared Function AddNodeWithPath(nodes As TreeNodeCollection, path As String) As TreeNode
        Dim name = IO.Path.GetFileName(path)

        If path <> name Then
            nodes = AddNodeWithPath(nodes, IO.Path.GetDirectoryName(path)).Nodes
        End If

        Dim treeNode = nodes.Find(name, False).FirstOrDefault()

        If treeNode Is Nothing Then
            treeNode = nodes.Add(name, name)
        End If

        Return treeNode
    End Function
    Public Shared Sub ShowProgress(ByVal Text As String)

    End Sub
    ''' <summary>
    ''' Adds one entry for FullName to ApplicationState.DirectorySearchList without checking for an
    ''' existing entry with the same path. The FileType argument is overwritten: an existing file
    ''' gives Filetype plus its extension, and anything else gives Dirtype with no extension.
    ''' </summary>
    Public Shared Sub AddToDirectorySearchList(ByVal FullName As String, ByVal FileName As String, ByVal DirName As String, ByVal FileType As FileType, ByVal BuildDirectory As String)
        Dim sType As String = ""
        If IO.File.Exists(FullName) Then
            FileType = CyveVan.FileType.Filetype
            sType = IO.Path.GetExtension(FullName)
        Else
            FileType = CyveVan.FileType.Dirtype
            sType = ""
        End If

        ' A blank FileName is replaced by the name taken from FullName, leaving BuildDirectory as
        ' passed. A non-blank one is appended to BuildDirectory, so "Docs" plus "a.pdf" gives
        ' "Docs\a.pdf".
        If String.IsNullOrWhiteSpace(FileName) Then
            FileName = IO.Path.GetFileName(FullName)
        ElseIf FileName.Trim <> "" Then
            BuildDirectory = BuildDirectory + "\" + FileName
        End If

        Dim ClientName As String = ""
        Dim sSSN As String = ""
        Dim nID As Long = 0
        ' In the working cabinet, the first segment of BuildDirectory names the client. The first
        ' existing entry with that ClientName, compared without case, supplies IDNum and encSSN;
        ' with no match they stay 0 and empty.
        If ApplicationState.SelectedDDM = 0 Then
            Dim Adresser() As String = BuildDirectory.Split("\")
            ClientName = Adresser(0)
            For Each dir As DirectoryStructure In ApplicationState.DirectorySearchList.FindAll(Function(s) s.ClientName.ToLower = ClientName.ToLower)

                nID = dir.IDNum
                sSSN = dir.encSSN
                Exit For

            Next
        End If

        Dim Client As New DirectoryStructure With {
            .FullName = FullName,
                    .FileName = FileName,
                    .DirName = IO.Path.GetDirectoryName(FullName),
                    .FileType = FileType,
                    .FileExt = sType,
                    .ClientNameSearch = "",
                    .ClientName = ClientName,
                    .IDNum = nID,
                    .encSSN = sSSN,
                    .BuildDirectory = BuildDirectory}
        ApplicationState.DirectorySearchList.Add(Client)
    End Sub

    ''' <summary>
    ''' Removes the first entry found by GetSearchClient, that is, one whose FullName contains the
    ''' lower-cased FullName and is not .dat, .ddmpsp or .cfg. Only FullName takes part in matching.
    ''' With no match, the list is unchanged.
    ''' </summary>
    Public Shared Sub RemoveFromDirectorySearchList(ByVal FullName As String, ByVal FileName As String, ByVal DirName As String, ByVal FileType As FileType, ByVal BuildDirectory As String)

        Dim Client As DirectoryStructure = GetSearchClient(FullName.ToLower, False, True)
        If Client IsNot Nothing Then
            ApplicationState.DirectorySearchList.Remove(Client)
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the working-cabinet search data from the tax program's client index file. Each
    ''' index record becomes a client root entry in DirectorySearchList and a Client in
    ''' ApplicationState.ClientList. PopulateTreeViewWC then adds every file and folder under that
    ''' client's documents folder. oCallback is invoked at the end whether or not the index file
    ''' existed.
    ''' </summary>
    Public Shared Sub BuildAllDirectoryBackgroundWC()

        If ApplicationState.FrmMain.BGWorkerGetDirs IsNot Nothing AndAlso ApplicationState.FrmMain.BGWorkerGetDirs.IsBusy = True Then
            ApplicationState.FrmMain.BGWorkerGetDirs.CancelAsync()
        End If
        ' Cleared before reading, so entries added earlier through AddToDirectorySearchList are
        ' dropped as well.
        ApplicationState.DirectorySearchList.Clear()
        Dim nIndex As Integer = ApplicationState.FrmMain.dataPath.Length
        Dim WCPath As String = ApplicationState.FrmMain.dataPath
        ' A data path containing "#" has a trailing "\" and then any trailing "#" removed, so
        ' "C:\WC#\" becomes "C:\WC".
        If WCPath.Contains("#") Then
            WCPath = WCPath.TrimEnd("\")
            WCPath = WCPath.TrimEnd("#")
        End If
        ' The index file name uses the last two digits of TAXYEAR; "2021" gives
        ' dbfPath\name21.ndx.
        Dim DBFFilePath As String = ApplicationState.FrmMain.dbfPath + "\name" + ApplicationState.TAXYEAR.Substring(2) + ".ndx"
        If My.Computer.FileSystem.FileExists(DBFFilePath) = True Then


            Dim fIn As System.IO.FileStream = Nothing


            Dim str As String = ""

            Try
                ' Opened read-only with ReadWrite sharing, so the file can be read while another
                ' process has it open for writing.
                fIn = New IO.FileStream(DBFFilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)

                Dim br As IO.BinaryReader = New IO.BinaryReader(fIn)
                Dim charBuf As Char() = New Char(49) {}
                Dim charBuf2 As Char() = New Char(49) {}
                Dim chartext34 As Char() = New Char(21) {}
                Dim sAllName As String
                Dim SingleZ As Char
                Dim nIDNum As Long
                Dim sEmail As String
                ' Records are fixed-size: 50 characters of name, one type letter, a 4-byte
                ' unsigned ID, 50 characters of e-mail, and 22 characters read only to reach the
                ' next record. With single-byte characters, each record is 127 bytes. A partial
                ' last record raises EndOfStreamException, which is caught and ends the read
                ' quietly.
                Do While fIn.Position < fIn.Length
                    charBuf = br.ReadChars(50)
                    sAllName = New String(charBuf)
                    SingleZ = br.ReadChar
                    nIDNum = br.ReadUInt32
                    charBuf2 = br.ReadChars(50)
                    sEmail = New String(charBuf2)
                    chartext34 = br.ReadChars(22)


                    ' The numeric ID is turned into the folder code by encryptSSN, and the folder
                    ' uses the last digit of the zero-padded ID; ID 123456789 gives
                    ' WCPath\9\<code>\documents.
                    Dim sSSN = encryptSSN(nIDNum.ToString)
                    Dim pDataFile As String = WCPath.TrimEnd("\") + "\" + nIDNum.ToString("000000000").Last + "\" + sSSN + "\documents"

                    Dim oDS As New DirectoryStructure
                    oDS.FullName = pDataFile
                    oDS.FileName = IO.Path.GetFileName(pDataFile)
                    oDS.DirName = IO.Path.GetDirectoryName(pDataFile)
                    If IO.File.Exists(pDataFile) Then
                        oDS.FileType = FileType.Filetype
                        oDS.FileExt = IO.Path.GetExtension(pDataFile)
                    Else
                        oDS.FileType = FileType.Dirtype
                        oDS.FileExt = ""
                    End If

                    ' The display name is the trimmed name plus the last four digits of the
                    ' 9-digit ID; "NAME" with ID 123456789 gives "NAME (6789)". Only these root
                    ' entries get a non-empty ClientNameSearch, which SearchText and SearchClient
                    ' match on.
                    oDS.ClientName = sAllName.Trim + " (" + nIDNum.ToString("000000000").Substring(5) + ")"
                    oDS.ClientNameSearch = sAllName.Trim + " (" + nIDNum.ToString("000000000").Substring(5) + ")"
                    If IsNothing(oDS.ClientNameSearch) Then
                        oDS.ClientNameSearch = ""
                    End If
                    oDS.encSSN = sSSN
                    oDS.IDNum = nIDNum
                    oDS.BuildDirectory = pDataFile.Substring(nIndex)

                    Dim oClient As New Client
                    oClient.ClientNodeName = oDS.ClientName
                    oClient.ClientName = sAllName
                    oClient.ClientId = nIDNum.ToString("000000000")
                    oClient.IDNum = nIDNum
                    oClient.ClientEncryptSSN = sSSN
                    oClient.ClientEmail = sEmail
                    ' The type letter is upper-cased and mapped to a return type; any other letter
                    ' leaves ClientTypeReturn at its default.
                    Dim sToChar As String = SingleZ.ToString.ToUpper
                    If sToChar = "I" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_1040_I
                    ElseIf sToChar = "C" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_1120_C
                    ElseIf sToChar = "S" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_1120S_S
                    ElseIf sToChar = "P" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_1065_P
                    ElseIf sToChar = "F" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_1041_F
                    ElseIf sToChar = "T" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_990_T
                    ElseIf sToChar = "E" Then
                        oClient.ClientTypeReturn = ClientTypeReturn.Type_706_F
                    End If
                    ApplicationState.ClientList.Add(oClient)
                    ApplicationState.DirectorySearchList.Add(oDS)

                    ' Each record's documents folder is walked right away, so the list holds the
                    ' client entry followed by all of its files and subfolders.
                    PopulateTreeViewWC(pDataFile, nIndex, oDS)
                Loop

            Catch ex As IO.EndOfStreamException
            Catch ex2 As Exception
                MsgBox("ERROR: " + ex2.Message)
                MsgBox(str)
            Finally
                ' Runs on every exit, including the quiet end-of-stream one, so the index file is
                ' never left open.
                If fIn IsNot Nothing Then fIn.Close()
            End Try


        Else

            ' Without the index file, only this message is shown; the search list stays empty, and
            ' oCallback still runs below.
            MsgBox("The Tax software has not been setup yet.  Please go into the tax software and choose, Tools>Repair Index Files.  Choose Repair All, and then Replace Current Index.", MsgBoxStyle.Critical, "Setup Error")

        End If
        oCallback("Done with diretory enumerable!")
    End Sub

    ''' <summary>
    ''' Returns every entry whose FullName equals sName. Under Option Compare Text, this String
    ''' comparison ignores case.
    ''' </summary>
    Public Shared Function GetSViewBySearchName(ByVal sName As String, ByVal bWC As Boolean) As List(Of DirectoryStructure)

        Dim Clients As New List(Of DirectoryStructure)

        If bWC = True Then
            For Each Client In ApplicationState.DirectorySearchList.FindAll(Function(s) s.FullName = sName)
                Clients.Add(Client)
            Next
        Else
            For Each Client In ApplicationState.DirectorySearchList.FindAll(Function(s) s.FullName = sName)
                Clients.Add(Client)
            Next
        End If

        Return Clients
    End Function

    ''' <summary>
    ''' Free-text search over DirectorySearchList, case-insensitive through ToLower. In the working
    ''' cabinet (SelectedDDM 0), an entry matches when its file name contains the text and it is not
    ''' .dat or .ddmpsp, or when its ClientNameSearch contains the text. Because And binds tighter
    ''' than Or, the client-name test bypasses the extension filter. Elsewhere only the file name
    ''' counts, and .cfg is also excluded. An empty text matches every entry the filters allow.
    ''' </summary>
    Public Shared Function SearchText(ByVal SearchString As String, ByVal bWC As Boolean, ByVal bIsForSV As Boolean) As List(Of DirectoryStructure)

        Dim Clients As New List(Of DirectoryStructure)

        If ApplicationState.SelectedDDM = 0 Then
            For Each Client In ApplicationState.DirectorySearchList.FindAll(Function(s) s.FileName.ToLower.Contains(SearchString.ToLower) = True And s.FileExt.ToLower <> ".dat" And s.FileExt.ToLower <> ".ddmpsp" Or s.ClientNameSearch.ToLower.Contains(SearchString.ToLower) = True)
                Clients.Add(Client)
            Next
        Else
            For Each Client In ApplicationState.DirectorySearchList.FindAll(Function(s) s.FileName.ToLower.Contains(SearchString.ToLower) = True And s.FileExt.ToLower <> ".dat" And s.FileExt.ToLower <> ".ddmpsp" And s.FileExt.ToLower <> ".cfg")
                Clients.Add(Client)
            Next
        End If

        Return Clients
    End Function

    ''' <summary>
    ''' Returns at most one entry: the first match in list order. In the working cabinet, that is a
    ''' .ddmpsp file whose name contains the text, or an entry whose ClientNameSearch contains it.
    ''' In other cabinets it is a .ddmpsp name match, or an entry whose folder path contains the
    ''' text. An empty result means no match.
    ''' </summary>
    Public Shared Function SearchClient(ByVal SearchString As String) As List(Of DirectoryStructure)

        Dim Clients As New List(Of DirectoryStructure)

        If ApplicationState.SelectedDDM = 0 Then
            For Each Client In ApplicationState.DirectorySearchList.FindAll(Function(s) (s.FileName.ToLower.Contains(SearchString.ToLower) = True And s.FileExt.ToLower = ".ddmpsp") Or s.ClientNameSearch.ToLower.Contains(SearchString.ToLower) = True)
                Clients.Add(Client)
                Exit For
            Next
        Else
            For Each Client In ApplicationState.DirectorySearchList.FindAll(Function(s) (s.FileName.ToLower.Contains(SearchString.ToLower) = True And s.FileExt.ToLower = ".ddmpsp") Or s.DirName.ToLower.Contains(SearchString.ToLower) = True)
                Clients.Add(Client)
                Exit For
            Next

        End If
        Return Clients
    End Function

    ''' <summary>
    ''' Returns the first entry whose FullName contains SearchString (ignoring case) and is not
    ''' .dat, .ddmpsp or .cfg, or Nothing. The list is copied with ToArray first, so the scan runs
    ''' over a snapshot. Errors show a message box, except an InvalidOperationException about a
    ''' modified collection, which returns Nothing quietly.
    ''' </summary>
    Public Shared Function GetSearchClient(ByVal SearchString As String, ByVal bWC As Boolean, ByVal bIsForSV As Boolean) As DirectoryStructure

        Dim Client As DirectoryStructure = Nothing
        Dim Clients As New List(Of DirectoryStructure)

        Dim tempArray = ApplicationState.DirectorySearchList.ToArray
        Try
            ' The test is containment, not equality, so "c:\x\a.pdf" also matches an entry for
            ' "c:\x\a.pdf.bak" if that entry comes first.
            Client = tempArray.FirstOrDefault(Function(s) s.FullName.ToLower.Contains(SearchString.ToLower) = True And s.FileExt.ToLower <> ".dat" And s.FileExt.ToLower <> ".ddmpsp" And s.FileExt.ToLower <> ".cfg")
        Catch ex As InvalidOperationException
            If ex.Message.ToLower.Contains("collection was modified") = False Then
                MsgBox("A problem has occurred: " + ex.Message)
            End If
        Catch ex As Exception
            MsgBox("A problem has occurred: " + ex.Message)
        End Try
        Return Client
    End Function


    ''' <summary>
    ''' Records every file and, recursively, every subfolder under dir in DirectorySearchList; no
    ''' TreeNode is created. Each entry copies ClientName, IDNum and encSSN from fInItem, so all of
    ''' a client's items carry its identity. Files get their containing folder as BuildDirectory and
    ''' folders get their own path, both with the first iDDMPathLength characters removed. Denied
    ''' access ends that folder's walk silently, and the caller's loop continues with the next
    ''' sibling.
    ''' </summary>
    Public Shared Sub PopulateTreeViewWC(ByVal dir As String, ByVal iDDMPathLength As Integer, ByVal fInItem As DirectoryStructure)
        Dim folder As String = String.Empty
        Try
            If IO.Directory.Exists(dir) Then
                Dim folders As String() = IO.Directory.GetFiles(dir)
                If folders.Length <> 0 Then
                    For Each file In folders
                        Dim Client As New DirectoryStructure
                        Client.FullName = file
                        Client.FileName = IO.Path.GetFileName(file)
                        Client.DirName = IO.Path.GetDirectoryName(file)
                        Client.FileType = FileType.Filetype
                        Client.FileExt = IO.Path.GetExtension(file)
                        Client.ClientName = fInItem.ClientName
                        Client.ClientNameSearch = ""
                        Client.IDNum = fInItem.IDNum
                        Client.encSSN = fInItem.encSSN
                        Client.BuildDirectory = dir.Substring(iDDMPathLength)
                        ApplicationState.DirectorySearchList.Add(Client)

                    Next
                End If
                Dim folders2 As String() = IO.Directory.GetDirectories(dir)
                If folders2.Length <> 0 Then
                    Dim childNode As TreeNode = Nothing
                    Dim folderName As String = String.Empty
                    For Each folder2 In folders2
                        folderName = IO.Path.GetFileName(folder2)
                        Dim Client As New DirectoryStructure
                        Client.FullName = folder2
                        Client.FileName = IO.Path.GetFileName(folder2)
                        Client.DirName = IO.Path.GetDirectoryName(folder2)
                        If IO.File.Exists(folder2) Then
                            Client.FileType = FileType.Filetype
                            Client.FileExt = IO.Path.GetExtension(folder2)
                        Else
                            Client.FileType = FileType.Dirtype
                            Client.FileExt = ""
                        End If
                        Client.ClientName = fInItem.ClientName
                        Client.ClientNameSearch = ""
                        Client.IDNum = fInItem.IDNum
                        Client.encSSN = fInItem.encSSN
                        Client.BuildDirectory = folder2.Substring(iDDMPathLength)
                        ApplicationState.DirectorySearchList.Add(Client)
                        PopulateTreeViewWC(folder2, iDDMPathLength, fInItem)
                    Next
                End If
            End If
        Catch UnauthorizedEx As UnauthorizedAccessException
            'I don't know what to do with this. Its a little useless to keep running the loop.
        End Try
    End Sub

    ''' <summary>
    ''' Adds the full subfolder tree of dir under parentNode, every node with the client icon.
    ''' iCount only gates the first call: 0 or less adds nothing, and any positive value walks to
    ''' full depth because the recursion passes 1. Denied access adds an "Access Denied" child under
    ''' the folder concerned.
    ''' </summary>
    Public Shared Sub PopulateFullTreeView(ByVal dir As String, ByVal parentNode As TreeNode, ByVal iCount As Integer, ByVal bIsInClientFolder As Boolean)
        Dim folder As String = String.Empty
        Try
            If IO.Directory.Exists(dir) AndAlso iCount > 0 Then
                Dim folders As String() = IO.Directory.GetDirectories(dir)
                If folders.Length <> 0 Then
                    Dim childNode As TreeNode = Nothing
                    Dim folderName As String = String.Empty
                    Dim nIndex As Integer
                    nIndex = ApplicationState.FrmMain.dataPath.Length
                    For Each folder In folders
                        folderName = IO.Path.GetFileName(folder)
                        Dim strChildName As String = folder.Substring(nIndex)

                        ' Added with the relative-path key, after which Name is set to the bare
                        ' folder name, so later key lookups match the folder name.
                        childNode = parentNode.Nodes.Add(strChildName, folderName)
                        childNode.ImageIndex = folderIconType.Client
                        childNode.Tag = folder
                        childNode.Name = folderName
                        PopulateFullTreeView(folder, childNode, 1, bIsInClientFolder)

                    Next


                End If
            End If
        Catch UnauthorizedEx As UnauthorizedAccessException
            parentNode.Nodes.Add("Access Denied")
        End Try
    End Sub

    ''' <summary>
    ''' True when path is Nothing, empty, or contains any character from either invalid set.
    ''' IndexOfAny returns -1 when nothing is found, so +1 turns "absent" into 0, and a zero sum
    ''' means neither set was hit. The file-name set includes "\" and ":", so "a.txt" gives False
    ''' while "C:\a.txt" gives True.
    ''' </summary>
    Public Shared Function FilePathHasInvalidChars(ByVal path As String) As Boolean
        If Not String.IsNullOrEmpty(path) Then
            Dim nPathIndex As Integer = path.IndexOfAny(IO.Path.GetInvalidPathChars) + 1
            Dim nFileIndex As Integer = path.IndexOfAny(IO.Path.GetInvalidFileNameChars) + 1
            Return nPathIndex + nFileIndex <> 0
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns a numeric string into an 8-character code. Val reads the leading number, 235 is added,
    ''' and the sum is written in hex, left-padded with zeros to 8 digits and reversed. For example,
    ''' "10" gives 245, hex "F5", padded "000000F5", returned "5F000000". A sum needing more than 8
    ''' hex digits is not padded and keeps all its digits.
    ''' </summary>
    Public Shared Function encryptSSN(ByVal ssn As String) As String
        Dim s = Hex(CLng(Val(ssn) + 235)).PadLeft(8, "0").ToCharArray
        Array.Reverse(s)
        Return New String(s)
    End Function

End Class

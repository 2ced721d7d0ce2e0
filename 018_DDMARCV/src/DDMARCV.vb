' Lets the user tick client nodes copied from a caller's tree and archive their folders to a path
' returned by NETTOPB.DLL, on a BackgroundWorker. OKBTN_Click collects the ticked nodes and starts
' bkWorker. bkWorker_DoWork turns each node's Name into an id with decryptSSN, asks GetDMPath for
' a target path, and copies the node's Tag folder, and through RecursiveDDMExport each child's Tag
' folder, into matching subfolders. DDMFileExport copies the files and keeps copies with other
' dates under numbered names. totalFolders and currentFolder are shared between the UI handlers
' and the worker, which update ProgressLBL and switch CLOSEBTN between closing and cancelling.
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms

Public Class DDMARCV

    Private cancelFlag As Boolean
    ''' <summary>
    ''' Number of ticked clients, set in OKBTN_Click before the worker starts and read by the
    ''' progress and completion handlers.
    ''' </summary>
    Private totalFolders As Long
    ''' <summary>
    ''' Written only by the worker thread. The completion handler reads it to show how many clients
    ''' were reached, counting the one in progress when a cancel was seen.
    ''' </summary>
    Private currentFolder As Long
    ''' <summary>
    ''' Node whose text matched selectedName in the second constructor. DDMARCV_Shown applies it
    ''' once the form is visible.
    ''' </summary>
    Private SetSelectedNode As TreeNode = Nothing

    Declare Function GetHelp Lib "..\FT\NETTOPB.DLL" (<MarshalAs(UnmanagedType.I4)> ByVal lAttachmentCount As Integer, <MarshalAs(UnmanagedType.U4)> ByVal NetWindowHandle As Integer) As Integer
    Declare Function GetDMPathBStr Lib "..\FT\NETTOPB.DLL" Alias "GetDMPath" (ByRef idNum As String, ByRef sPassStringToDLL As String) As Integer
    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="GetDMPath")>
    Private Shared Function GetDMPathLPStr(<MarshalAs(UnmanagedType.LPStr)> ByRef idNum As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sPassStringToDLL As String) As Integer
    End Function

    ' NETTOPB.DLL takes ANSI BSTRs, which Mono cannot marshal; under Mono the strings go as char**
    ' (to its native stand-in).
    Public Shared Function GetDMPath(ByRef idNum As String, ByRef sPassStringToDLL As String) As Integer
        ' Type.GetType returns Nothing for "Mono.Runtime" outside Mono, so .NET uses the Declare
        ' (BSTR) import.
        If Type.GetType("Mono.Runtime") Is Nothing Then Return GetDMPathBStr(idNum, sPassStringToDLL)
        Return GetDMPathLPStr(idNum, sPassStringToDLL)
    End Function

    Private Sub CLOSEBTN_Click(sender As Object, e As EventArgs) Handles CLOSEBTN.Click
        ' The button text holds the state. It reads "&Close" when idle and "&Cancel" while the
        ' worker runs (set in OKBTN_Click and bkWorker_RunWorkerCompleted).
        If CLOSEBTN.Text.ToUpper = "&CLOSE" Then
            Me.Close()
        Else
            ' CancelAsync only raises CancellationPending. The worker checks it after finishing a
            ' whole client, so the current client is still copied before the worker stops.
            bkWorker.CancelAsync()
        End If
    End Sub

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        If bkWorker.IsBusy Then
            MsgBox("Process is currently running.", MsgBoxStyle.Information, "Archive")
            Exit Sub
        End If
        Dim tmpClients As Long = 0
        ' Only top-level nodes count. Ticks on child nodes are never looked at.
        For Each tn As TreeNode In ClientTVW.Nodes
            If tn.Checked = True Then
                tmpClients += 1
            End If
        Next
        If tmpClients = 0 Then
            MsgBox("Please select at least one client to be archived.", MsgBoxStyle.Critical, "No Client Selected")
            Exit Sub
        End If

        ProgressLBL.Text = ""
        CLOSEBTN.Text = "&Cancel"
        cancelFlag = False
        ' Must be set before RunWorkerAsync, because ProgressChanged shows "n of totalFolders".
        totalFolders = 0
        Dim allSelected As Boolean = True
        Dim checkedNodes As New List(Of TreeNode)
        For Each tn As TreeNode In ClientTVW.Nodes
            If tn.Checked = False Then
                allSelected = False
            Else
                totalFolders += 1
                checkedNodes.Add(tn)
            End If
        Next

        ' The list is a snapshot, so the worker never enumerates ClientTVW.Nodes itself.
        bkWorker.RunWorkerAsync(checkedNodes)
    End Sub

    Private Sub DDMARCV_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sCmd As String = Command.ToUpper
        If sCmd = "SILENT" Then

        End If
    End Sub

    Private Sub SelAllBTN_Click(sender As Object, e As EventArgs) Handles SelAllBTN.Click
        For Each tn As TreeNode In ClientTVW.Nodes
            tn.Checked = True
        Next
    End Sub

    Private Sub UnselAllBTN_Click(sender As Object, e As EventArgs) Handles UnselAllBTN.Click
        For Each tn As TreeNode In ClientTVW.Nodes
            tn.Checked = False
        Next
    End Sub

    Public Sub New(ddmNodes As TreeNodeCollection)
        InitializeComponent()
        ' TreeNode.Clone also copies the child nodes, so each client keeps the folder tree that
        ' RecursiveDDMExport later walks. Nodes named "GENERAL", in any case, are left out.
        For Each tn As TreeNode In ddmNodes
            If tn.Text.ToUpper <> "GENERAL" Then
                Dim tnNew As TreeNode =
                    CType(tn.Clone(), System.Windows.Forms.TreeNode)
                ClientTVW.Nodes.Add(tnNew)
            End If
        Next
        ClientTVW.ShowPlusMinus = False
        ' When only one client is present, it is ticked so OK can be pressed at once.
        If ClientTVW.Nodes.Count = 1 Then
            ClientTVW.Nodes.Item(0).Checked = True
        End If
    End Sub

    Public Sub New(ddmNodes As TreeNodeCollection, selectedName As String)
        InitializeComponent()
        For Each tn As TreeNode In ddmNodes
            If tn.Text.ToUpper <> "GENERAL" Then
                Dim tnNew As TreeNode =
                    CType(tn.Clone(), System.Windows.Forms.TreeNode)
                ClientTVW.Nodes.Add(tnNew)
                ' The comparison is case-sensitive. If several nodes match, the last one is kept.
                If tnNew.Text = selectedName Then
                    SetSelectedNode = tnNew
                End If
            End If
        Next
        ClientTVW.ShowPlusMinus = False
        If ClientTVW.Nodes.Count = 1 Then
            ClientTVW.Nodes.Item(0).Checked = True
        End If
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub bkWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles bkWorker.DoWork

        currentFolder = 0
        For Each tn As TreeNode In CType(e.Argument, List(Of TreeNode))
            If tn IsNot Nothing Then
                currentFolder += 1
                ' currentFolder goes in as the "percentage". ProgressChanged shows it as a count,
                ' and the node as UserState.
                bkWorker.ReportProgress(currentFolder, tn)

                Dim idNum As String = decryptSSN(tn.Name)
                ' A four-space buffer passed by reference. GetDMPath writes the target path, or
                ' "No Path", back into it.
                Dim passToDLL = "    "
                Dim rvInt = GetDMPath(idNum, passToDLL)
                Dim extPath As String = passToDLL
                ' When the lookup returns "No Path", nothing of the client is copied.
                If tn.Nodes.Count > 0 And extPath <> "No Path" Then
                    RecursiveDDMExport(tn, extPath)
                End If

                If extPath <> "No Path" Then
                    ' The client node's own Tag folder is copied into the root of extPath, after
                    ' its subfolders.
                    DDMFileExport(tn.Tag, extPath)
                End If

                If bkWorker.CancellationPending = True Then
                    e.Cancel = True
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub bkWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkWorker.ProgressChanged
        ProgressLBL.Text =
            "Archiving: " & e.ProgressPercentage.ToString & " of: " & totalFolders.ToString & vbCrLf &
            "Current folder: " + e.UserState.text

        'de-select item
        e.UserState.checked = False
    End Sub

    Private Sub bkWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bkWorker.RunWorkerCompleted
        If e.Cancelled = True Then
            ProgressLBL.Text = "Archiving: " & currentFolder.ToString & " of: " & totalFolders.ToString & vbCrLf & _
                "Process Canceled"
        ElseIf e.Error IsNot Nothing Then
            ProgressLBL.Text = "Archiving: " & currentFolder.ToString & " of: " & totalFolders.ToString & vbCrLf & _
                "Process Stopped: " & e.Error.Message
        Else
            ProgressLBL.Text = "Archiving: " & currentFolder.ToString & " of: " & totalFolders.ToString & vbCrLf & _
                "Process Complete"
        End If
        ' Restores the window if it was minimised while archiving.
        Me.WindowState = FormWindowState.Normal
        CLOSEBTN.Text = "&Close"
    End Sub

    Public Shared Function decryptSSN(encSSN As String) As String
        'create a char array of the encrypted SSN, 
        'reverse the array and create a new string
        Dim carray As Char() = encSSN.ToCharArray()
        Array.Reverse(carray)
        Dim temp As String = New String(carray)
        'create hex couterpart of encrypted SSN
        Dim hexSSN As String = "&H" & temp
        'convert hex to dec and subtract $EB, ensure there are nine numbers
        'eg. 99 -> 000000099
        Dim decSSN As String = (Val(hexSSN) - 235).ToString("000000000")
        'return string can be passed to GetDMPath
        Return decSSN
    End Function

    Private Sub RecursiveDDMExport(tn As TreeNode, extPath As String)
        ' Exceptions from creating the folder are caught and ignored, so the walk still goes on to
        ' the children.
        If Not My.Computer.FileSystem.DirectoryExists(extPath) Then
            Try
                ' A path containing "fakenode" ends this branch without creating a folder or
                ' visiting any children.
                If extPath.Contains("fakenode") Then
                    Exit Sub
                End If
                My.Computer.FileSystem.CreateDirectory(extPath)
            Catch ex As Exception
            End Try
        End If

        For Each tnSub As TreeNode In tn.Nodes
            ' Each child's target is the parent target plus the child's text, and its source is
            ' the child's Tag. Depth-first, so deeper folders are copied before this child's own
            ' files.
            RecursiveDDMExport(tnSub, extPath & "\" & tnSub.Text)
            DDMFileExport(tnSub.Tag, extPath & "\" & tnSub.Text)
        Next
    End Sub

    Private Sub DDMFileExport(intPath As String, extPath As String)
        If My.Computer.FileSystem.DirectoryExists(intPath) Then
            ' Only files directly inside intPath are copied. Subfolders are reached through the
            ' node tree, not the disk.
            For Each fi As String In My.Computer.FileSystem.GetFiles(intPath)
                Dim f As String = extPath & "\" & Path.GetFileName(fi)
                Dim fiDate As Date = My.Computer.FileSystem.GetFileInfo(fi).LastWriteTime

                If My.Computer.FileSystem.FileExists(f) Then
                    Dim fDate As Date = My.Computer.FileSystem.GetFileInfo(f).LastWriteTime
                    ' An existing target with the same LastWriteTime counts as already archived
                    ' and is skipped.
                    If fiDate <> fDate Then
                        Dim i As Long = 1
                        Dim fn As String = f
                        ' Probes f, then name(1).ext, name(2).ext and so on. Example: if
                        ' report.doc and report(1).doc both exist with other dates, the loop stops
                        ' at the missing report(2).doc and copies to it. If any probed copy has
                        ' the same date, nothing is copied.
                        While My.Computer.FileSystem.FileExists(fn)
                            fDate = My.Computer.FileSystem.GetFileInfo(fn).LastWriteTime
                            If fiDate = fDate Then
                                Exit While
                            End If

                            fn = extPath & "\" & Path.GetFileNameWithoutExtension(f) _
                                & "(" & i.ToString & ")" & Path.GetExtension(f)
                            i += 1
                        End While
                        ' fDate still holds the last existing file's date, so it equals fiDate
                        ' only when the loop broke on a match.
                        If fiDate <> fDate Then
                            ' (FileIO.FileSystem: Mono's My.Computer.FileSystem.CopyFile with UI options copies a folder.)
                            FileIO.FileSystem.CopyFile(fi, fn, UIOption.OnlyErrorDialogs, UICancelOption.DoNothing)
                        End If
                    End If
                Else
                    FileIO.FileSystem.CopyFile(fi, f, UIOption.OnlyErrorDialogs, UICancelOption.DoNothing)
                End If
            Next
        Else
        End If
    End Sub

    Private Sub HLPBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HLPBTN.Click
        Dim AppStartupPath = Application.StartupPath
        Dim lAttachment = 10611
        Dim NetWindowHandle As UInteger = Me.Handle
        ' Passes the fixed value 10611 and this window's handle to GetHelp. The result is not
        ' used.
        Dim intOutcome = GetHelp(lAttachment, NetWindowHandle)
    End Sub

    Private Sub ClientTVW_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles ClientTVW.BeforeExpand
        ' Expansion is always refused, so the tree shows a flat list of clients. Their children
        ' serve only as the export structure.
        e.Cancel = True
    End Sub

    Private Sub DDMARCV_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Applied here rather than in the constructor, once the tree is visible, so that scrolling
        ' and focus take effect.
        If SetSelectedNode IsNot Nothing Then
            ClientTVW.SelectedNode = SetSelectedNode
            ClientTVW.SelectedNode.Checked = True
            ClientTVW.SelectedNode.EnsureVisible()
            ClientTVW.Focus()
        End If
    End Sub
End Class

Option Compare Text

Imports System.IO
Imports DBACC
Imports Belritec.Acrobat
Imports CyveVan.CreateFilePassword
Imports CyveVan.My.Resources
Imports System.Net.Mail
Imports System.Configuration.DPAPIProtectedConfigurationProvider
Imports System.Security.Principal
Imports System.Data.OleDb
Imports CyveVan.SendFileTo
Imports Belritec.CommonConfigLib
Imports DDMTelemetryLogger
Imports Imapi2.Interop

Partial Public Class FrmTopMenu
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Lets other panes start the copy-to-location command through its menu item, so the same Click
    ''' handler runs as when the user picks it.
    ''' </summary>
    Public Sub Run_CopyToLocation_LVW()
        Me.CopyToLocation_LVW.PerformClick()
    End Sub
    Public Sub Run_RenameDocumentToolStripMenuItem()
        Me.RenameDocumentToolStripMenuItem.PerformClick()
    End Sub
    ''' <summary>
    ''' Renames one document and its .dat record beside it, appends a rename entry to that record,
    ''' swaps the search-list entry, and reloads the list for the selected tree node.
    ''' </summary>
    Private Sub RenameDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameDocumentToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("This procedure can only be performed on one document at a time.  Please select a single file.", MsgBoxStyle.Exclamation, "Rename Document")
            Exit Sub
        End If

        Dim strFileName As String
        Dim sPath As String
        Dim CurrentPassword As Long
        ' Column 5 of a list row holds the document's full path; every command in this file reads
        ' the file from there.
        sPath = DdmListView1.SelectedItems(0).SubItems(5).Text
        ' CheckPassword returns -1 (no password line) or 0 (correct password given) to let the
        ' command go on; any positive result (removed, failed or canceled) stops it here.
        CurrentPassword = CheckPassword(sPath)
        If CurrentPassword > 0 Then Exit Sub

        ' The prompt is filled with the row's display text, and an empty or canceled answer skips
        ' the rename. The extension is always kept from the old path, so typing "Return" for
        ' "C:\Data\Smith\W2.pdf" gives "<selected folder>\Return.pdf".
        strFileName = InputBox("Enter the new name for this file.", "Rename Document", DdmListView1.SelectedItems(0).Text)
        If Not String.IsNullOrEmpty(strFileName) Then

            Try
                Dim strNewPath As String = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & strFileName & System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text)
                Dim strFoldername As String = DdmTree1.getPathFromNode(DdmTree1.SelectedNode)

                Dim CurrentItemName As String = strFileName & System.IO.Path.GetExtension(DdmListView1.SelectedItems(0).SubItems(5).Text)

                ' The new path is built from the selected tree node's folder rather than from the
                ' file's own folder.
                Rename(DdmListView1.SelectedItems(0).SubItems(5).Text, strNewPath)

                'rename attached dat file
                Dim strDatname As String
                ' The .dat record shares the document's base name, so it has to be renamed too, or
                ' the history and password line would stay with the old name.
                strDatname = System.IO.Path.ChangeExtension(sPath, "dat")
                If My.Computer.FileSystem.FileExists(strDatname) Then
                    Rename(strDatname, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & strFileName & ".dat")
                End If

                ' Action 0 appends a line with the message, the time and the user. If no .dat
                ' exists yet, AddDatInfo first writes its two header lines.
                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & strFileName & ".dat", 0, "Document Renamed from " & System.IO.Path.GetFileName(DdmListView1.SelectedItems(0).SubItems(5).Text))

                ' The old entry is keyed by the node's Tag plus the old file name, and the new one
                ' by the full new path, so the search pane finds the file under its new name.
                ApplicationCode.RemoveFromDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + System.IO.Path.GetFileName(DdmListView1.SelectedItems(0).SubItems(5).Text),
                                                    System.IO.Path.GetFileName(DdmListView1.SelectedItems(0).SubItems(5).Text),
                                                    DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.filetype, DdmTree1.SelectedNode.FullPath)

                ApplicationCode.AddToDirectorySearchList(strNewPath, CurrentItemName, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.filetype, DdmTree1.SelectedNode.FullPath)

                DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
            Catch ex As Exception
                MsgBox("An error occurred trying to perfrom this operation.  " & ex.Message, MsgBoxStyle.Critical, "Rename Document")
            End Try
        End If

        ' Runs whether the rename went through, was canceled or failed, so the list always matches
        ' the disk afterwards.
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub
    Public Sub Run_DeleteDocumentToolStripMenuItem_Click()
        Me.DeleteDocumentToolStripMenuItem.PerformClick()
    End Sub
    ''' <summary>
    ''' Deletes every selected document to the Recycle Bin and drops each one from the search list.
    ''' </summary>
    Private Sub DeleteDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteDocumentToolStripMenuItem.Click
        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to delete.", MsgBoxStyle.Exclamation, "Delete Document")
            Exit Sub
        End If
        Dim sPath As String
        Dim CurrentPassword As Long
        ' The first selected file is checked before the loop, and a positive result cancels the
        ' whole delete.
        sPath = DdmListView1.SelectedItems(0).SubItems(5).Text
        CurrentPassword = CheckPassword(sPath)
        If CurrentPassword > 0 Then Exit Sub

        For Each objItem As ListViewItem In DdmListView1.SelectedItems
            Dim strFilename As String = objItem.SubItems(5).Text
            ' The other files are checked one by one; a protected file whose password is not given
            ' is skipped, and the rest are still deleted.
            If strFilename <> sPath AndAlso CheckPassword(strFilename) > 0 Then Continue For
            ' A .DLF is only a pointer file written by the Link button, so deleting it leaves the
            ' target alone. Answering No ends the whole command, so later items are not deleted
            ' and the list is not reloaded.
            If strFilename.Substring(Len(strFilename) - 3, 3).ToUpper = "DLF" Then
                If MsgBox("This will only delete the DDM reference to this file.  The original file will NOT be deleted.  Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete Linked File") = MsgBoxResult.No Then Exit Sub
            End If
            Try
                ' AllDialogs lets the system ask for confirmation. With DoNothing, a canceled
                ' prompt raises no exception, so the search-list entry is still removed.
                My.Computer.FileSystem.DeleteFile(strFilename, FileIO.UIOption.AllDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)

                ApplicationCode.RemoveFromDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + System.IO.Path.GetFileName(strFilename),
                                            System.IO.Path.GetFileName(strFilename),
                                            DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.filetype, DdmTree1.SelectedNode.FullPath)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Next

        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub
    ''' <summary>
    ''' The list-view context item and the Delete item forward to the document menu commands, so
    ''' every route shares one handler.
    ''' </summary>
    Private Sub RenameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rename_LVW.Click
        Call RenameDocumentToolStripMenuItem.PerformClick()
    End Sub
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Call DeleteDocumentToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Creates a pointer (.DLF) file in the selected folder for each chosen file, so documents
    ''' stored elsewhere show up in the cabinet without being copied.
    ''' </summary>
    Private Sub TSB_Link_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Link_File.Click
        Dim selectFileDialog As New OpenFileDialog
        ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TopMenu_Link.ToString, "TopMenu Link File")
        With selectFileDialog

            .CheckFileExists = True
            .CheckPathExists = True
            .Multiselect = True
            .Title = "Link File"
        End With


        If selectFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim strFileName, pointerName As String
            Dim intFile As Long
            For Each f In selectFileDialog.FileNames
                strFileName = f
                ' The pointer keeps the full original name, e.g. "a.pdf" becomes "a.pdf.DLF", so
                ' its own extension is ".DLF".
                pointerName = Path.GetFileName(strFileName) & ".DLF"
                intFile = FreeFile()
                FileOpen(intFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & pointerName, OpenMode.Output)
                ' Print adds no separator, so the pointer holds the extension without its dot
                ' followed by the full path, e.g. "pdfC:\Docs\a.pdf". GetDLFName depends on this
                ' layout to strip the prefix.
                Print(intFile, Path.GetExtension(strFileName).TrimStart("."c) & strFileName)


                FileClose(intFile)


                ApplicationCode.AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + pointerName,
                               pointerName,
                               DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.filetype, DdmTree1.SelectedNode.FullPath)
            Next
        End If
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub
    ''' <summary>
    ''' Reads the first line of the document's .dat record. When it starts with the password key, it
    ''' shows EnterFilePassword and, after a correct entry, applies the decrypted line to the file
    ''' by type.
    ''' </summary>
    Function CheckPassword(ByVal filename As String) As Long


        Dim sDatName As String
        sDatName = System.IO.Path.ChangeExtension(filename, "dat")
        ' Stays -1 when there is no .dat file or no password line, which callers treat the same as
        ' a granted password.
        Dim result As Long = -1
        If My.Computer.FileSystem.FileExists(sDatName) Then
            'open dat file and check for first line
            Dim lineNum As Long
            lineNum = FreeFile()
            Dim checkLine As String = ""
            Try
                FileOpen(lineNum, sDatName, OpenMode.Input)
                If Not EOF(lineNum) Then
                    checkLine = LineInput(lineNum)
                End If
                FileClose(lineNum)
            Catch ex As Exception
                MsgBox("Unable to open " & sDatName & ".  Error: " & ex.Message, MsgBoxStyle.Critical, "Access Error")
            End Try


            'determine if first line has pwd info, if so ask for password
            If checkLine.StartsWith(ApplicationState.filePasswordStartKey) Then
                ' The dialog gets the raw password line and decrypts it itself; decryptLine is
                ' called again below to pass the plain text on.
                Dim ck As New EnterFilePassword(filename, checkLine)
                ck.ShowDialog()
                result = ck.GetResult() '0 = give password, 1 = password removed, 2 = failed password entries, 3 = canceled
                ' Only a correct entry (0) changes the file; 1, 2 and 3 are returned unchanged for
                ' the caller to stop on.
                If result = 0 Then
                    Dim ext As String = System.IO.Path.GetExtension(filename.ToUpper)
                    Select Case ext
                        Case ".PDF"
                            Dim tPwd As TypePassword = New TypePassword(filename, ApplicationState.FileType.PDF)
                            tPwd.SetPDFPwd(filename, "", ck.decryptLine(checkLine).Trim)
                            Dim cPwd As CreateFilePassword = New CreateFilePassword(filename)
                            cPwd.SetOldPassword(filename, "", 1)
                        Case ".DOC", ".DOCX", ".DOCM"
                            Dim tPwd As TypePassword = New TypePassword(filename, ApplicationState.FileType.DOC)
                            tPwd.SetDOCPwd(filename, "", ck.decryptLine(checkLine).Trim)
                            Dim cPwd As CreateFilePassword = New CreateFilePassword(filename)
                            cPwd.SetOldPassword(filename, "", 1)
                        Case ".XLS", ".XLSX", ".XLSM"
                            Dim tPwd As TypePassword = New TypePassword(filename, ApplicationState.FileType.XLS)
                            tPwd.SetXLSPwd(filename, "", ck.decryptLine(checkLine).Trim)
                            Dim cPwd As CreateFilePassword = New CreateFilePassword(filename)
                            cPwd.SetOldPassword(filename, "", 1)
                        Case ".DLF"
                            ' The local filename is passed ByRef, so it is replaced by the linked
                            ' target's path, and the next extension test uses the target's type.
                            ApplicationState.FrmTopMenu.GetDLFName(filename)
                            Dim fname As String = System.IO.Path.GetExtension(filename.ToUpper)
                            ' For a linked file, the password line is removed from the pointer's
                            ' .dat (sDatName was derived from the .DLF path before the
                            ' replacement).
                            Select Case fname
                                Case ".PDF"
                                    Dim tPwd As TypePassword = New TypePassword(filename, ApplicationState.FileType.PDF)
                                    tPwd.SetPDFPwd(filename, "", ck.decryptLine(checkLine).Trim)
                                    DeleteDataFilePasswordLine(sDatName)
                                Case ".DOC", ".DOCX", ".DOCM"
                                    Dim tPwd As TypePassword = New TypePassword(filename, ApplicationState.FileType.DOC)
                                    tPwd.SetDOCPwd(filename, "", ck.decryptLine(checkLine).Trim)
                                    DeleteDataFilePasswordLine(sDatName)
                                Case ".XLS", ".XLSX", ".XLSM"
                                    Dim tPwd As TypePassword = New TypePassword(filename, ApplicationState.FileType.XLS)
                                    tPwd.SetXLSPwd(filename, "", ck.decryptLine(checkLine).Trim)
                                    DeleteDataFilePasswordLine(sDatName)
                                Case Else
                                    ' no other file types have passwords set via DDM
                            End Select
                    End Select
                End If
            End If
        End If
        Return result

    End Function


    ''' <summary>
    ''' Rewrites a .dat file without any line that starts with the password key. On a failure it
    ''' only writes to the console and leaves the file as it was.
    ''' </summary>
    Sub DeleteDataFilePasswordLine(ByVal datfile As String)
        If My.Computer.FileSystem.FileExists(datfile) Then

            Try
                Dim tmp As String = System.IO.Path.GetTempFileName()

                ' GetTempFileName has already created an empty file, so opening it in append mode
                ' starts with no content.
                Dim writer As New System.IO.StreamWriter(tmp, True)
                For Each line As String In File.ReadLines(datfile)
                    If Not line.StartsWith(ApplicationState.filePasswordStartKey) Then
                        writer.WriteLine(line)
                    End If
                Next
                writer.Close()

                ' Copying over the original rather than moving keeps the .dat file's own path in
                ' place; the temporary file is deleted after.
                FileCopy(tmp, datfile)
                Kill(tmp)

            Catch e As Exception
                Console.WriteLine("The file could not be read:")
                Console.WriteLine(e.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps the comma-separated, quoted history of a document in its .dat file: the first line is
    ''' the description record (after an optional password line), and later lines are events.
    ''' </summary>
    Sub AddDatInfo(ByVal filename As String, ByVal datAction As Long, ByVal datMSG As String)
        Dim fileNo As Long = FreeFile()
        Dim datFormat = "M-d-yyy hh:mm:ss"
        Dim entryPoint As Long = 0
        Dim DATLines() As String = {}
        Dim datName As String = System.IO.Path.ChangeExtension(filename, "dat")
        ' A new record gets a description line and a "New File" line, so cases 1 and 2 always find
        ' a line to edit.
        If Not My.Computer.FileSystem.FileExists(datName) Then
            FileOpen(fileNo, datName, OpenMode.Append)
            WriteLine(fileNo, "Description", "Right click and go to Properties to enter Description", "")
            WriteLine(fileNo, "New File", DateAndTime.Now.ToString(datFormat), Environment.UserName)
            FileClose(fileNo)
        End If

        ' The action chooses the edit: 1 sets the description text, 2 sets the description line's
        ' third field, 3 only makes sure the file exists, and anything else appends an event line.
        Select Case datAction
            ' The first line that is not the password line is rewritten, keeping its first and
            ' third fields. With message "Client letter", the header becomes "Description",
            ' "Client letter", "".
            Case 1
                ' edit last added info
                fileNo = FreeFile()
                'open dat file and load array
                FileOpen(fileNo, datName, OpenMode.Input)
                Do Until EOF(fileNo)
                    ReDim Preserve DATLines(UBound(DATLines) + 1)
                    DATLines(UBound(DATLines)) = LineInput(fileNo)
                Loop
                FileClose(fileNo)
                'edit appropriate line and save
                If DATLines(entryPoint).StartsWith(ApplicationState.filePasswordStartKey) Then entryPoint += 1
                DATLines(entryPoint) = DATLines(entryPoint).Split(",")(0) & ", """ & datMSG & """, " & DATLines(entryPoint).Split(",")(2)
                fileNo = FreeFile()
                FileOpen(fileNo, datName, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)
                For i As Integer = 0 To UBound(DATLines)
                    PrintLine(fileNo, DATLines(i))
                Next
                FileClose(fileNo)
            ' Keeps the first two fields of the description line and replaces the third. On the
            ' header line with message "X" the result is "Description", "Right click and go to
            ' Properties to enter Description","X".
            Case 2
                fileNo = FreeFile()
                'open dat file and load array
                FileOpen(fileNo, datName, OpenMode.Input)
                Do Until EOF(fileNo)
                    ReDim Preserve DATLines(UBound(DATLines) + 1)
                    DATLines(UBound(DATLines)) = LineInput(fileNo)
                Loop
                FileClose(fileNo)
                'edit appropriate line and save
                If DATLines(entryPoint).StartsWith(ApplicationState.filePasswordStartKey) Then entryPoint += 1
                ' When the file holds only the password line, the array is grown by one, and the
                ' empty slot then gets a full description line built below.
                If UBound(DATLines) < entryPoint Then
                    ReDim Preserve DATLines(entryPoint)
                End If
                If IsNothing(DATLines(entryPoint)) Then
                    DATLines(entryPoint) = """" & "Description" & """, """ & "Right click and go to Properties to enter Description" & """, """ & datMSG & """"
                Else
                    DATLines(entryPoint) = DATLines(entryPoint).Split(",")(0) & ", " & DATLines(entryPoint).Split(",")(1) & ",""" & datMSG & """"
                End If
                fileNo = FreeFile()
                FileOpen(fileNo, datName, OpenMode.Output, OpenAccess.Default, OpenShare.LockWrite)
                For i As Integer = 0 To UBound(DATLines)
                    PrintLine(fileNo, DATLines(i))
                Next
                FileClose(fileNo)
            ' Action 3 adds nothing beyond the file that was created above.
            Case 3
            ' WriteLine quotes each value and separates them with commas, giving "Document
            ' E-mailed","<time>","<user>".
            Case Else
                fileNo = FreeFile()
                FileOpen(fileNo, datName, OpenMode.Append)
                WriteLine(fileNo, datMSG, DateAndTime.Now.ToString(datFormat), Environment.UserName)
                FileClose(fileNo)
        End Select

    End Sub

    ''' <summary>
    ''' Sends the selected documents either through the EmailControl dialog (SMTP setting on) or
    ''' through a MAPI mail popup, and logs each attached file in its .dat record.
    ''' </summary>
    Private Sub Email()
        'message will automatically be added to DAT info
        If My.Settings.emailusesmtp Then
            Dim emailAttachments(DdmListView1.SelectedItems.Count - 1) As String
            Dim emailAttachmentList As List(Of String)
            ' With nothing selected the dialog gets Nothing instead of an empty list.
            If DdmListView1.SelectedItems.Count > 0 Then
                emailAttachmentList = New List(Of String)
                For i As Integer = 0 To DdmListView1.SelectedItems.Count - 1
                    Dim Path As String = DdmListView1.SelectedItems(i).SubItems(5).Text
                    ' A password check is made only for paths containing ".txt". A failed entry
                    ' (2) on a lone selection ends the command, and any other positive result
                    ' skips just that file.
                    If Path.ToLower.Contains(".txt") Then
                        Dim protectStatus As Long = CheckPassword(Path)
                        If (protectStatus = 2) And (DdmListView1.SelectedItems.Count = 1) Then
                            Exit Sub
                        ElseIf protectStatus > 0 Then
                            Continue For 'cancel email this current file
                        End If
                    End If
                    ' Path is passed ByRef, so a .DLF is replaced by its target before it is
                    ' attached, and the following AddDatInfo then writes beside the target rather
                    ' than the pointer.
                    If Path.Substring(Len(Path) - 3, 3).ToUpper = "DLF" Then
                        GetDLFName(Path)
                    End If
                    emailAttachmentList.Add(Path)
                    AddDatInfo(Path, 0, "Document E-mailed")
                Next
            Else
                emailAttachmentList = Nothing
            End If

            Dim frm As New EmailControl(emailAttachmentList)
            frm.ShowDialog()
        Else

            ' The MAPI popup is shown even when every file was skipped; any error is shown in a
            ' message box.
            Try
                Dim mapiMailer As New CyveVan.SendFileTo.MAPI()

                Dim attCount As Integer = 0
                For Each objItem As ListViewItem In DdmListView1.SelectedItems
                    Dim Path As String = objItem.SubItems(5).Text
                    If Path.ToLower.Contains(".txt") Then
                        Dim protectStatus As Long = CheckPassword(Path)
                        If (protectStatus = 2) And (DdmListView1.SelectedItems.Count = 1) Then
                            Exit Sub
                        ElseIf protectStatus > 0 Then
                            Continue For 'cancel email this current file
                        End If
                    End If

                    If Path.Substring(Len(Path) - 3, 3).ToUpper = "DLF" Then
                        GetDLFName(Path)
                    End If
                    mapiMailer.AddAttachment(Path)
                    attCount += 1
                    AddDatInfo(Path, 0, "Document E-mailed")
                Next
                mapiMailer.SendMailPopup("", "")

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If


    End Sub

    Public Sub RefreshListView()
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
    End Sub

    ''' <summary>
    ''' Turns the contents of a .DLF pointer into the target path by dropping the extension prefix
    ''' that the Link button wrote. The ByRef argument receives the result.
    ''' </summary>
    Public Sub GetDLFName(ByRef filename)
        Dim fileNo As Long = FreeFile()

        FileOpen(fileNo, filename, OpenMode.Input)
        Dim path As String = LineInput(fileNo)
        FileClose(fileNo)
        ' IndexOf is zero-based and Mid is one-based, so Mid starts one character before the
        ' colon, at the drive letter: for "pdfC:\a.pdf" the colon is at 4 and Mid(path, 4) gives
        ' "C:\a.pdf".
        Dim index As Integer = path.IndexOf(":") 'tests for drive letter
        If index > 0 Then
            filename = Mid(path, index)
        Else
            ' For a UNC or "/" path, index + 1 starts at the first separator: for
            ' "pdf\\srv\a.pdf", IndexOf gives 3 and Mid(path, 4) gives "\\srv\a.pdf".
            index = path.IndexOf("\\") 'tests for UNC name
            If index < 0 Then index = path.IndexOf("/") 'a rooted path on Mono
            filename = Mid(path, index + 1)
        End If

    End Sub

    ''' <summary>
    ''' Merges two PDFs into "&lt;first file without extension&gt;2.PDF". It returns 0 on refusal or
    ''' failure, 1 when merged in the order given, and 2 when the second file had to go first.
    ''' </summary>
    Function PDFMergeFiles(ByVal firstPDF As String, ByVal secondPDF As String) As Integer
        Dim returnInt As Integer
        Dim swapOrder As Integer = 0
        Dim PDFO As DebenuPDFLibraryDLL1011.PDFLibrary

        PDFO = New DebenuPDFLibraryDLL1011.PDFLibrary(Application.StartupPath.TrimEnd("\"c) & "\QuickPDF10.dll")
        Dim rc As Long = PDFO.UnlockKey("YOUR_QUICKPDF_LICENSE_KEY")

        ' A file protected in either position stops the merge before anything is loaded.
        If TypePassword.hasPassword(firstPDF, ApplicationState.FileType.PDF) Or TypePassword.hasPassword(secondPDF, ApplicationState.FileType.PDF) Then
            MsgBox("Encrypted files cannot be merged.", MsgBoxStyle.Exclamation, "Invalid Selection")
            returnInt = 0
        Else
            'check to see if either file is portfolio, to make that the first file
            Dim firstFile As String
            Dim secondFile As String
            ' The file that has outlines (bookmarks) goes first; when both have outlines the given
            ' order is kept, and when neither has them it is kept as well.
            PDFO.LoadFromFile(firstPDF, "") 'load to get outline count
            If PDFO.OutlineCount > 0 Then
                firstFile = firstPDF
                secondFile = secondPDF
            Else
                PDFO.LoadFromFile(secondPDF, "") 'reset by loading in the second file to get outline count
                If PDFO.OutlineCount > 0 Then
                    firstFile = secondPDF
                    secondFile = firstPDF
                    swapOrder = 1
                Else
                    firstFile = firstPDF
                    secondFile = secondPDF
                End If
            End If
            ' The output is named after whichever file goes first: for "C:\A\Return.pdf" it is
            ' "C:\A\Return2.PDF".
            Dim RetVal As Integer = PDFO.MergeFiles(firstFile, secondFile, System.IO.Path.ChangeExtension(firstFile, Nothing) & "2.PDF")
            If RetVal = 0 Then
                MsgBox("An error occurred during Merge Files.  Error: " & PDFO.LastErrorCode().ToString, MsgBoxStyle.Exclamation, "Invalid Selection")
            End If
            ' Reporting 2 tells the caller which file now heads the merged output.
            If (RetVal = 1) And (swapOrder = 1) Then RetVal = 2  ' order was swapped so set retval as 2 to be recognized by client.
            returnInt = RetVal
        End If
        Return returnInt

    End Function



    ''' <summary>
    ''' Opens the archiving window with a separate, freshly built working-cabinet tree and the
    ''' top-level name of the currently selected node.
    ''' </summary>
    Private Sub ARCHIVERBTN_Click(sender As System.Object, e As System.EventArgs) Handles ARCHIVERBTN.Click
        ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.TopMenu_Archive.ToString, "TopMenu Archive")
        Dim tempTree As DDMTree = Nothing
        tempTree = New DDMTree
        ' A new DDMTree is filled here so that the archive form gets its own nodes, independent of
        ' the visible cabinet tree; the True argument differs from the False used when the visible
        ' tree is loaded.
        tempTree.BuildTreeWC(ApplicationState.FrmMain.WCDataPath, ApplicationState.FrmMain.DBFFile, True)
        Dim currentNode As System.Windows.Forms.TreeNode = ApplicationState.FrmTreeView.DdmTree1.SelectedNode
        Dim hold As String = ""
        If currentNode IsNot Nothing Then
            ' Both separators are split on and empty parts dropped, so "Smith, John\2023\Returns"
            ' gives "Smith, John". With no selection, an empty string is passed.
            Dim pathStr As String() = currentNode.FullPath.Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)


            If pathStr.Length > 0 Then
                hold = pathStr(0)
            End If
        End If
        ' The form is shown modeless and owned by this menu pane.
        Dim myArchiveForm As DDMARCV.DDMARCV = New DDMARCV.DDMARCV(tempTree.Nodes, hold)
        myArchiveForm.Show(Me)
    End Sub
End Class

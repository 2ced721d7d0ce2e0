' Menu and toolbar handlers that act on the folder selected in DdmTree1 and the files selected in
' DdmListView1: creating new Word, Excel and text files, copying, cutting and pasting files
' through the Windows clipboard, copying to a chosen folder and importing. Most of them resolve
' the target folder with DdmTree1.getPathFromNode, act on the disk, write a history note through
' AddDatInfo, register the file with AddToDirectorySearchList and finally refresh the list with
' ShowFiles. Cut and Copy talk to Paste only through the clipboard: each stores the file paths
' plus a "Preferred DropEffect" value, and Paste reads that value back to choose between moving
' and copying. Option Compare Text makes the = and <> string tests in this file case-insensitive.
Option Compare Text

Imports DDMTelemetryLogger
Imports DDMARCV
Imports LanraFen
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Collections.Specialized


Partial Public Class FrmTopMenu
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

#Region "Variables"

#End Region

#Region "Properties"

#End Region


#Region "Handlers"

    Private Sub PublicDownloadTSMI_Click(sender As Object, e As EventArgs) Handles PublicDownloadTSMI.Click

    End Sub

    Private Sub PrivateDownloadTSMI_Click(sender As Object, e As EventArgs) Handles PrivateDownloadTSMI.Click

    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree. The True argument is passed on unchanged to ReBuildFullTree.
    ''' </summary>
    Private Sub RefreshFullTreeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshFullTreeToolStripMenuItem.Click
        ReBuildFullTree(True)

    End Sub

    Private Sub TVTabOnlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TVTabOnlyToolStripMenuItem.Click
        ' The three layout items only forward to the main form, which owns the tab, horizontal and
        ' vertical arrangements.
        ApplicationState.FrmMain.SetTabView()

    End Sub

    Private Sub TVHorizontalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TVHorizontalToolStripMenuItem.Click
        ApplicationState.FrmMain.SetHorizontalView()

    End Sub

    Private Sub TVVerticalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TVVerticalToolStripMenuItem.Click
        ApplicationState.FrmMain.SetVerticalView()

    End Sub

    Private Sub TVDocumentSearchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TVDocumentSearchToolStripMenuItem.Click
        ' Forwards to a method of the same name without the underscore, passing the original
        ' sender and event arguments.
        TVDocumentSearchToolStripMenuItemClick(sender, e)

    End Sub

    Private Sub NewWordFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewWordFileToolStripMenuItem.Click

        ' Every path built below comes from the selected node, so nothing can be created without a
        ' selection.
        If IsNothing(DdmTree1.SelectedNode) = True Then
            MsgBox("Please select a directory from the tree view first!", MsgBoxStyle.Exclamation, "File Error")
            Exit Sub
        End If

        Dim sFilename As String
        sFilename = InputBox("Enter the name for the new Word document.", "New Word Document")


        ' InputBox returns an empty string when the user cancels, so this test covers both cancel
        ' and a blank entry.
        If sFilename = "" Then
            Exit Sub
        End If

        ' The extension is appended in upper case only when it is missing. For example, "report"
        ' becomes "report.DOCX", while "Notes.docx" is left as it is because of the ToUpper test.
        If sFilename.ToUpper.EndsWith(".DOCX") = False Then
            sFilename = sFilename & ".DOCX"
        End If

        ' The check is made before Word is started, so an existing document is never overwritten
        ' by SaveAs.
        If File.Exists(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFilename) Then
            MsgBox(sFilename & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
            Exit Sub
        End If

        Try

            Dim oDoc As Microsoft.Office.Interop.Word.Application
            ' Starts a separate Word instance and adds a blank document to its Documents
            ' collection, then makes the instance visible so the user can edit the new file
            ' straight away.
            oDoc = New Microsoft.Office.Interop.Word.Application

            Dim ODocData As New Microsoft.Office.Interop.Word.Document
            Dim oDocs As Microsoft.Office.Interop.Word.Documents
            oDocs = oDoc.Documents
            Dim oDocument As Microsoft.Office.Interop.Word.Document
            oDocument = oDocs.Add()
            oDoc.Visible = True

            Dim FileName As Object = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFilename
            ' Each optional COM parameter is passed as Type.Missing, so Word uses its own defaults
            ' for format, passwords, encoding and line endings. Only FileName carries a real
            ' value.
            Dim LockComments As Object = Type.Missing
            Dim AddToRecent As Object = Type.Missing
            Dim ReadOnlyRecommended As Object = Type.Missing
            Dim EmbedTrueTypeFonts As Object = Type.Missing
            Dim SaveNativePictureFormat As Object = Type.Missing
            Dim SaveFormData As Object = Type.Missing
            Dim SaveAsAOCELetter As Object = Type.Missing
            Dim WordFileFormatType As Object = Type.Missing
            Dim Password As Object = Type.Missing
            Dim WriteResPassword As Object = Type.Missing
            Dim ReadOnlyPassword As Object = Type.Missing
            Dim Encoding As Object = Type.Missing
            Dim InsertLineBreaks As Object = Type.Missing
            Dim AllowSubstitutions As Object = Type.Missing
            Dim LineEnding As Object = Type.Missing

            ODocData = oDocument
            ' SaveAs binds its arguments by position, not by the names of these variables. Because
            ' everything except FileName is Type.Missing, their order has no effect here. Any
            ' value given later must go in Word's own parameter position.
            ODocData.SaveAs(FileName, WordFileFormatType, LockComments, Password, AddToRecent,
                                 WriteResPassword, ReadOnlyRecommended, EmbedTrueTypeFonts, SaveNativePictureFormat, SaveFormData,
                                 SaveAsAOCELetter, Encoding, InsertLineBreaks, AllowSubstitutions, LineEnding, ReadOnlyPassword)

            ' The search-list entry builds its key from the node's Tag, but the folder argument
            ' comes from getPathFromNode, so the key and the disk path come from different
            ' sources.
            AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFilename, sFilename, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)

            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

            oDoc = Nothing

        Catch ex As FileNotFoundException
            ' A FileNotFoundException is reported as Word being unreachable. Any other failure is
            ' reported as a file-creation error.
            MsgBox("Unable to access Microsoft Word: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
        Catch ex As Exception
            MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
        End Try


    End Sub

    Private Sub NewExcelFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewExcelFileToolStripMenuItem.Click

        If IsNothing(DdmTree1.SelectedNode) = True Then
            MsgBox("Please select a directory from the tree view first!", MsgBoxStyle.Exclamation, "File Error")
            Exit Sub
        End If

        Dim sFilename As String
        sFilename = InputBox("Enter the name for the new Excel spreadsheet.", "New Excel Spreadsheet")


        If sFilename = "" Then
            Exit Sub
        End If

        ' Uses the same name rules as the Word handler, with ".XLSX" as the appended extension.
        If sFilename.ToUpper.EndsWith(".XLSX") = False Then
            sFilename = sFilename & ".XLSX"
        End If

        If File.Exists(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFilename) Then
            MsgBox(sFilename & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
            Exit Sub
        End If

        Try
            Dim oDoc As Microsoft.Office.Interop.Excel.Application
            oDoc = New Microsoft.Office.Interop.Excel.Application

            Dim oDocs As Microsoft.Office.Interop.Excel.Workbooks
            oDocs = oDoc.Workbooks
            Dim oDocument As Microsoft.Office.Interop.Excel.Workbook
            oDocument = oDocs.Add()
            oDoc.Visible = True

            Dim FileName As Object = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFilename.TrimEnd("."c)

            ' Only the file name is passed, so Excel applies its defaults to every other SaveAs
            ' option.
            oDocument.SaveAs(FileName)

            AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFilename, sFilename, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
            DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

            oDocument = Nothing

        Catch ex As FileNotFoundException
            MsgBox("Unable to access Microsoft Word: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
        Catch ex As Exception
            MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")

        End Try


    End Sub

    Private Sub NewTextFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewTextFileToolStripMenuItem.Click

        If IsNothing(DdmTree1.SelectedNode) = True Then
            MsgBox("Please select a directory from the tree view first!", MsgBoxStyle.Exclamation, "File Error")
            Exit Sub
        End If

        Dim sFilename As String
        Dim snName As String
        Dim iFile As Long
        sFilename = InputBox("Enter the name for the new text file.", "New Text File")


        If sFilename = "" Then
            Exit Sub
        End If

        If sFilename.ToUpper.EndsWith(".TXT") = False Then
            sFilename = sFilename & ".TXT"
        End If

        snName = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & sFilename

        If File.Exists(snName) Then
            MsgBox(sFilename & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
            Exit Sub
        End If

        ' Records a history note for the new file before the file itself is written.
        AddDatInfo(snName, 0, "New Text File " & sFilename)

        Try
            ' FreeFile returns an unused file number. Opening in Output mode and closing at once
            ' leaves an empty file on disk that the external editor can then open.
            iFile = FreeFile()
            FileOpen(iFile, snName, OpenMode.Output)
            FileClose(iFile)

            ' Opened in the editor the system keeps for text files.
            ObroLin.Desktop.OpenDocument(snName)
        Catch ex As Exception
            MsgBox("Unable to create file: " & ex.Message & ".", MsgBoxStyle.Critical, "File Error")
        End Try

        AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + sFilename, sFilename, DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub

    Private Sub CopyToLocationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToLocation_LVW.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to copy.", MsgBoxStyle.Exclamation, "Copy To Location")
            Exit Sub
        End If

        Dim File2 As String
        File2 = ""

        ' A save dialog is used to pick a folder. The placeholder FileName lets the user accept
        ' without typing, and only the directory part of the returned path is used.
        Dim SaveFldr As New SaveFileDialog()
        SaveFldr.CheckPathExists = True
        SaveFldr.InitialDirectory = DdmTree1.getPathFromNode(DdmTree1.SelectedNode)
        SaveFldr.Title = "Select Location To Copy Files To:"
        SaveFldr.FileName = "Original File Name(s) Will Be Used"

        Dim NewFolder As String

        If SaveFldr.ShowDialog() = Windows.Forms.DialogResult.OK Then

            NewFolder = System.IO.Path.GetDirectoryName(SaveFldr.FileName)

            Dim strFileName As String

            For Each DLFLVI As ListViewItem In DdmListView1.SelectedItems
                ' Sub-item 5 of each row holds the full path of the file, and this path is used as
                ' the copy source.
                strFileName = DLFLVI.SubItems(5).Text
                ' Items whose path ends in "DLF" (in any case) are passed to GetDLFName before the
                ' path is used.
                If strFileName.Substring((Len(strFileName) - 3), 3).ToUpper = "DLF" Then
                    GetDLFName(strFileName)
                End If

                File2 = strFileName

                Try
                    ' AllDialogs shows the shell's progress and overwrite dialogs. With
                    ' UICancelOption.DoNothing, cancelling in those dialogs does not throw.
                    FileIO.FileSystem.CopyFile(File2, NewFolder & "\" & System.IO.Path.GetFileName(strFileName), FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                    ' If a companion .dat file sits next to the source, it is copied as well,
                    ' keeping the same base name in the target folder.
                    If My.Computer.FileSystem.FileExists(System.IO.Path.ChangeExtension(strFileName, "dat")) Then
                        Dim str3 As String

                        str3 = NewFolder & "\" & System.IO.Path.GetFileNameWithoutExtension(strFileName) & ".dat"

                        FileIO.FileSystem.CopyFile(System.IO.Path.ChangeExtension(strFileName, "dat"), str3, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)

                        ' Both ends receive a history note: the source records where the file was
                        ' exported to, and the copy records where it came from.
                        AddDatInfo(strFileName, 0, "Exported to " & NewFolder & "\" & System.IO.Path.GetFileName(strFileName))
                        AddDatInfo(str3, 0, "Imported from " & File2)

                    End If
                Catch ex As Exception
                    ' A failure on one item shows this message, and the loop then goes on to the
                    ' remaining selected items.
                    MsgBox("An error occurred trying to copy the file may already exist in that location.", MsgBoxStyle.Exclamation, "Copy To Location")
                End Try

            Next
        End If

    End Sub

    Private Sub OpenDocumentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenDocumentToolStripMenuItem.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to open.", MsgBoxStyle.Exclamation, "Open Document")
            Exit Sub
        End If

        ' Opening reuses the list form's double-click behaviour, passing this form's DdmListView1
        ' as the sender.
        ApplicationState.FrmListView.Run_DdmListView1_DoubleClick(DdmListView1, e)

    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to open.", MsgBoxStyle.Exclamation, "Open Document")
            Exit Sub
        End If

        ' Does the same as the Open Document item.
        ApplicationState.FrmListView.Run_DdmListView1_DoubleClick(DdmListView1, e)

    End Sub

    Private Sub CopyToClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToClipboardToolStripMenuItem.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to copy.", MsgBoxStyle.Exclamation, "Copy to clipboard")
            Exit Sub
        End If

        ' The array has one slot per selected row and is filled in selection order by the loop
        ' below.
        Dim aFiles(DdmListView1.SelectedItems.Count - 1) As String
        Dim dao As New DataObject
        Dim bytes As Byte() = New Byte(3) {}
        Dim I As Long

        Dim ms As Stream = New MemoryStream(4)

        I = 0
        For Each DLFLVI As ListViewItem In DdmListView1.SelectedItems
            Dim strFileName As String
            strFileName = DLFLVI.SubItems(5).Text
            If strFileName.Substring((Len(strFileName) - 3), 3).ToUpper = "DLF" Then
                GetDLFName(strFileName)
            End If
            aFiles(I) = strFileName
            I += 1
        Next

        ' "Preferred DropEffect" is a four-byte shell value whose first byte here is 5, the copy
        ' flag combined with the link flag. Paste treats any value other than 2 as a copy.
        bytes(0) = 5

        ms.Write(bytes, 0, bytes.Length)
        ' FileDrop with auto-conversion lets Explorer and other programs paste the files. The True
        ' passed to SetDataObject keeps the clipboard data after this application exits.
        dao.SetData(DataFormats.FileDrop, True, aFiles)
        dao.SetData("Preferred DropEffect", ms)
        Clipboard.SetDataObject(dao, True)

    End Sub

    ''' <summary>
    ''' Public entry point so other forms can run the Cut handler through the button's own click.
    ''' </summary>
    Public Sub Run_TSB_Cut()
        TSB_Cut.PerformClick()
    End Sub

    Private Sub TSB_Cut_Click(sender As Object, e As EventArgs) Handles TSB_Cut.Click

        If DdmListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file to cut.", MsgBoxStyle.Exclamation, "Cut")
            Exit Sub
        End If

        ' Builds the same clipboard data as Copy to Clipboard. The only difference is the
        ' drop-effect byte.
        Dim aFiles(DdmListView1.SelectedItems.Count - 1) As String
        Dim dao As New DataObject
        Dim bytes As Byte() = New Byte(3) {}
        Dim I As Long

        Dim ms As Stream = New MemoryStream(4)

        I = 0
        For Each DLFLVI As ListViewItem In DdmListView1.SelectedItems
            Dim strFileName As String
            strFileName = DLFLVI.SubItems(5).Text
            If strFileName.Substring((Len(strFileName) - 3), 3).ToUpper = "DLF" Then
                GetDLFName(strFileName)
            End If
            aFiles(I) = strFileName
            I += 1
        Next

        ' The value 2 is the shell's move effect. Paste checks for exactly this value to decide on
        ' a move, and Explorer also treats it as a cut.
        bytes(0) = 2

        ms.Write(bytes, 0, bytes.Length)
        dao.SetData(DataFormats.FileDrop, True, aFiles)
        dao.SetData("Preferred DropEffect", ms)
        Clipboard.SetDataObject(dao, True)

    End Sub

    ''' <summary>
    ''' Public entry point so other forms can trigger Paste.
    ''' </summary>
    Public Sub Run_TSB_Paste()
        TSB_Paste.PerformClick()
    End Sub

    Private Sub TSB_Paste_Click(sender As Object, e As EventArgs) Handles TSB_Paste.Click

        Dim ms As Object
        Dim bytes As Byte() = New Byte(3) {}

        ' When the clipboard holds no drop-effect entry, bytes stays all zero and every item below
        ' is treated as a copy.
        ms = Clipboard.GetData("Preferred DropEffect")

        If ms IsNot Nothing Then
            ' Mono hands back the very stream Cut wrote, still at its end: read it from the start.
            ms.Position = 0
            ms.Read(bytes, 0, bytes.Length)
        End If

        Dim test As System.Collections.Specialized.StringCollection
        ' Paths of the files on the clipboard. When the list is empty, the code falls back to
        ' folders held by the files form.
        test = DragDropDDM.FileList(Clipboard.GetDataObject())

        If test.Count = 0 Then

            If ApplicationState.FrmLanraFen.frmFiles IsNot Nothing Then

                ' Fallback for an empty file list. Only entries containing "firms/" are passed on
                ' to ProcessSFPDrop. If frmFiles is Nothing the handler exits. If ClipFolders is
                ' Nothing, execution falls through with an empty list, so nothing is pasted and
                ' the file list is simply refreshed.
                Dim SFPDrops As List(Of String) = ApplicationState.FrmLanraFen.frmFiles.ClipFolders

                If SFPDrops IsNot Nothing Then

                    Dim DroppedFilesinner As New List(Of String)

                    For Each FilePath As String In SFPDrops
                        If FilePath.Contains("firms/") Then
                            DroppedFilesinner.Add(FilePath)
                        End If

                    Next
                    ApplicationState.FrmListView.DdmListView1.ProcessSFPDrop(DroppedFilesinner)
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        Dim sItem As String
        Dim newfileName As String

        For Each sItem In test

            ' The test is against 2 alone. For example, a byte of 5 from Copy, 1, or 0 when no
            ' entry was present all take the copy path, and only 2 from Cut moves.
            If bytes(0) <> 2 Then 'copy
                newfileName = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileName(sItem)

                Try
                    ' Both copies share one Try with an empty Catch. If the main file fails, its
                    ' .dat copy is skipped and no message is shown, yet the note and registration
                    ' below still run.
                    FileIO.FileSystem.CopyFile(sItem, newfileName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                    FileIO.FileSystem.CopyFile(System.IO.Path.ChangeExtension(sItem, ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sItem) & ".dat", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                Catch
                End Try

                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sItem) & ".dat", 0, "Copied from " & sItem)

                AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + System.IO.Path.GetFileName(sItem), System.IO.Path.GetFileName(sItem), DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)

            Else 'move
                newfileName = DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileName(sItem)

                Try
                    ' Moves the file and its .dat companion. As in the copy path, a failure is
                    ' silent and skips the .dat move.
                    My.Computer.FileSystem.MoveFile(sItem, newfileName, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                    My.Computer.FileSystem.MoveFile(System.IO.Path.ChangeExtension(sItem, ".dat"), DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sItem) & ".dat", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                Catch
                End Try

                AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(sItem) & ".dat", 0, "Cut from " & sItem)

                ' The moved file's old entry is removed from the search list, with the source path
                ' passed for every path argument, before the new location is added.
                RemoveFromDirectorySearchList(sItem, System.IO.Path.GetFileName(sItem),
                             sItem, FileType.Filetype, sItem)

                AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + System.IO.Path.GetFileName(sItem), System.IO.Path.GetFileName(sItem), DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)
                ' The clipboard is cleared after a move, so pasting again does not try to move
                ' files that are gone. The list being looped over was read earlier and is not
                ' affected.
                Clipboard.Clear()
            End If

        Next
        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))

    End Sub

    ''' <summary>
    ''' Public entry point so other forms can start an import.
    ''' </summary>
    Public Sub Run_TSB_Import()
        TSB_Import.PerformClick()
    End Sub

    Private Sub TSB_Import_Click(sender As Object, e As EventArgs) Handles TSB_Import.Click

        ' Logs the click through the main form's telemetry logger under the current session before
        ' the dialog opens.
        ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid,
                                                                 DDMTelemetryLogger.Enumerations.MenuMapper.ImportRibbonNavBtn_Click.ToString, "TopMenu Import")


        Dim impFiles As OpenFileDialog = New OpenFileDialog

        ' The Using block disposes the dialog once the selected files have been handled.
        Using impFiles

            impFiles.CheckFileExists = True
            impFiles.CheckPathExists = True
            impFiles.Multiselect = True
            impFiles.Title = "Import File"

            If impFiles.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                For Each strImportFile As String In impFiles.FileNames

                    ' Each chosen file is copied into the selected folder under its own name. The
                    ' .dat note and the search-list entry are then added for the copy.
                    FileIO.FileSystem.CopyFile(strImportFile, DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileName(strImportFile), FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)

                    AddDatInfo(DdmTree1.getPathFromNode(DdmTree1.SelectedNode) & "\" & System.IO.Path.GetFileNameWithoutExtension(strImportFile) & ".dat", 0, "Imported from " & strImportFile)

                    AddToDirectorySearchList(DdmTree1.SelectedNode.Tag + "\" + System.IO.Path.GetFileName(strImportFile), System.IO.Path.GetFileName(strImportFile), DdmTree1.getPathFromNode(DdmTree1.SelectedNode), FileType.Filetype, DdmTree1.SelectedNode.FullPath)

                Next

            End If

        End Using
        ' Forces a full collection and waits for pending finalizers before the list is refreshed.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        DdmListView1.ShowFiles(DdmTree1.getPathFromNode(DdmTree1.SelectedNode))
        FrmMain.Activate()
    End Sub

    Private Sub ImportDocumentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportDocumentToolStripMenuItem.Click

        ' Logs its own telemetry entry and then clicks TSB_Import, which logs again. One import
        ' from this menu item therefore produces two entries.
        ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid,
                                                                 DDMTelemetryLogger.Enumerations.MenuMapper.ImportDocumentToolStripMenuItem_Click.ToString, "Main Window")

        TSB_Import.PerformClick()
    End Sub

    Private Sub CoppyToAnotherLocationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CoppyToAnotherLocationToolStripMenuItem.Click
        ' Runs the Copy To Location handler by clicking its list-view menu item.
        CopyToLocation_LVW.PerformClick()
    End Sub

#End Region

End Class

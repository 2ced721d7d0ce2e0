' Fills a details-mode file list for one folder and handles its keyboard shortcuts, column sizing
' and drag-and-drop, including pulling files from S3-backed portal rows into the folder selected
' in the tree. ShowFiles builds one row per file: a sibling .dat file supplies the description and
' status, a .dlf file's first line supplies a linked type, and a PDF check adds a signed or
' encrypted label. Column widths flow from CurrentColWidths through SetColWidths and are raised to
' minimums, and the Description column then takes the width left over. A portal drop runs
' ProcessSFPDrop, which sets up the API context and temporary credentials, calls DownloadFileS3,
' and then reloads both the portal table and this list. Much of the state lives on
' ApplicationState forms, so those forms must exist before these handlers run. Option Compare Text
' makes every = and <> string comparison in the file case-insensitive.
Option Compare Text

Imports ApiServices.Models
Imports ObroLin
Imports System.ServiceModel

Public Class DDMListView
    ' #Region "Properties"
    Public Enum ListViewColumns
        ''' <summary>
        ''' The values are column indexes, in the same order ShowFiles adds sub-items: name, type,
        ''' modified time, description, status, full path and size.
        ''' </summary>
        Name = 0
        Extension = 1
        LastWriteTime = 2
        Description = 3
        Status = 4
        FullName = 5
        FileSize = 6
    End Enum

    ''' <summary>
    ''' Field selectors for AddDatInfo; ShowFiles passes DAT_DESCRIPTION when it writes the reset
    ''' message into a rebuilt .dat file.
    ''' </summary>
    Public Const DAT_DESCRIPTION As Long = 1
    Public Const DAT_STATUS As Long = 2
    Public Const DAT_VERIFY As Long = 3

    ''' <summary>
    ''' Minimum widths in pixels that ShowFiles enforces on the name, type and modified columns
    ''' after it restores the saved widths.
    ''' </summary>
    Private docNameMin As Long = 120
    Private typeMin As Long = 50
    Private lastMin As Long = 130
    Private descMin As Long = 0
    ''' <summary>
    ''' Set by ShowFiles once its refresh guard passes, so it names the last folder asked for even
    ''' if the listing then fails or the folder is the clients folder.
    ''' </summary>
    Public currentFolder As String
    ''' <summary>
    ''' Cleared when the drag menu is cancelled or closed without an item being chosen.
    ''' </summary>
    Private draggedFiles As Specialized.StringCollection

    ' #End Region
    Public Property moveFlag As Boolean
        Get
            Return moveDragFlag
        End Get
        Set(value As Boolean)
            moveDragFlag = value
        End Set
    End Property
    Private moveDragFlag As Boolean
    ' #Region "shows file contents of directory List View"

    <Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    End Function
    ''' <summary>
    ''' The window-style index and scroll-bar bits that the two scroll-visibility checks read
    ''' through GetWindowLong.
    ''' </summary>
    Private Const GWL_STYLE As Integer = -16
    Private Const WS_HSCROLL As Integer = &H100000
    Private Const WS_VSCROLL As Integer = &H200000

    Public Sub New()
        InitializeComponent()
        ' Double buffering cuts flicker while rows are rebuilt. The 18 by 18, 32-bit image list
        ' starts with one generic file image under the key "file", and ShowFiles adds one icon per
        ' extension to it.
        Dim fileImages As New ImageList()
        DoubleBuffered = True
        fileImages.ColorDepth = ColorDepth.Depth32Bit
        fileImages.ImageSize = New Size(18, 18)
        fileImages.Images.Add("file", My.Resources.File_32x32)
        SmallImageList = fileImages
    End Sub

    Friend Shared Function IsVScrollVisible(
            ByVal ctl As Control) As Boolean
        ' Reads the live window style of the control's handle and tests the vertical scroll bit,
        ' so the result is what Windows currently shows.
        Return (GetWindowLong(ctl.Handle, GWL_STYLE) And WS_VSCROLL) <> 0
    End Function

    Friend Shared Function IsHScrollVisible(
            ByVal ctl As Control) As Boolean
        Return (GetWindowLong(ctl.Handle, GWL_STYLE) And WS_HSCROLL) <> 0
    End Function
    ''' <summary>
    ''' Show file contents of directory.  This function reads the contents of a directory and is used for searches as well.
    ''' </summary>
    ''' <param name="passedFolder"></param>
    ''' <remarks></remarks>
    Public Sub ShowFiles(ByVal passedFolder As String)

        Dim extMark, extLen As Integer
        Dim statusText As String
        Dim lvItm As ListViewItem
        Dim listUpdating As Boolean = False

        ' Nothing happens when the control is already disposed or when the application has asked
        ' to freeze the file list.
        If Not IsDisposed Then
            If Not ApplicationState.bDontRefreshFileList Then
                Try
                    currentFolder = passedFolder

                    'start show files
                    Items.Clear()
                    ' Refresh paints the emptied list before BeginUpdate suspends drawing for the
                    ' rebuild.
                    Refresh()

                    BeginUpdate()
                    ' listUpdating tells the outer Catch whether EndUpdate still has to be called
                    ' to resume drawing.
                    listUpdating = True

                    ' The clients folder directly under the data path is left empty. The trailing
                    ' backslash is trimmed before "\CLIENTS" is added, so a data path of
                    ' "c:\data\" or "C:\DATA" matches either way.
                    If passedFolder.ToUpper <> (ApplicationState.FrmMain.dataPath.ToUpper().TrimEnd("\"c) + "\CLIENTS") Then
                        Dim NetDirectory As New IO.DirectoryInfo(passedFolder)
                        Dim lNetFile As IO.FileInfo
                        Dim NetFiles() As IO.FileInfo

                        Try
                            ' If the folder cannot be read, drawing resumes and the list stays
                            ' empty without any message.
                            NetFiles = NetDirectory.GetFiles
                        Catch ex As Exception
                            EndUpdate()
                            Exit Sub
                        End Try

                        For Each lNetFile In NetFiles
                            'If the file extension is the current document, we don't want to see it
                            If Not ((IO.Path.GetExtension(lNetFile.Name).ToUpper = ".DAT") Or (IO.Path.GetExtension(lNetFile.Name).ToUpper = ".DDMPSP")) Then
                                ' Takes the last three characters as the extension. For example,
                                ' "memo.dlf" (length 8) gives extMark 5 and "dlf". A name with no
                                ' extension is compared as a whole.
                                If IO.Path.HasExtension(lNetFile.Name) Then
                                    Select Case IO.Path.HasExtension(lNetFile.Name)
                                        Case True
                                            extMark = Len(lNetFile.Name) - 3
                                            extLen = 3
                                    End Select
                                Else
                                    extMark = 0
                                    extLen = Len(lNetFile.Name)
                                End If
                                Dim ext As String

                                If lNetFile.Name.Substring(extMark, extLen).ToUpper = "DLF" Then
                                    ' A .dlf file's first line starts with a three-letter type,
                                    ' shown as "Linked - " plus those letters. FreeFile gives an
                                    ' unused file number, and Finally closes it even if the read
                                    ' fails.
                                    Dim fnum As Integer = FreeFile()

                                    FileOpen(fnum, lNetFile.FullName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                                    Try
                                        ext = "Linked - " & LineInput(fnum).Substring(0, 3)
                                    Finally
                                        FileClose(fnum)
                                    End Try
                                Else
                                    ext = lNetFile.Extension.ToString()
                                End If

                                Dim datFieldName As String = ""
                                Dim datCaption As String = ""
                                Dim datValue As String = ""
                                Dim corruptDatFile As Boolean = False
                                ' Looks for a .dat file with the same base name; for example,
                                ' memo.pdf pairs with memo.dat. The .dat file holds records of
                                ' three values: field name, caption and value.
                                If IO.Path.HasExtension(lNetFile.FullName) AndAlso My.Computer.FileSystem.FileExists(IO.Path.ChangeExtension(lNetFile.FullName, ".dat")) Then
                                    Dim fnum As Integer = FreeFile()
                                    FileOpen(fnum, IO.Path.ChangeExtension(lNetFile.FullName, ".dat"), OpenMode.Input, OpenAccess.Default, OpenShare.Default)

                                    ' Reads records until one has the field name Description; its
                                    ' caption becomes the Description column and its value the
                                    ' status index. If no record has that name, the last record
                                    ' read stays in these variables.
                                    While EOF(fnum) = False
                                        Try
                                            Input(fnum, datFieldName)
                                            Input(fnum, datCaption)
                                            Input(fnum, datValue)
                                            If datFieldName = "Description" AndAlso datFieldName = "Description" Then Exit While
                                        Catch ex As Exception
                                            Dim cfile As String = IO.Path.ChangeExtension(lNetFile.FullName, ".dat")
                                            Dim backupFileName As String = System.IO.Path.GetFileNameWithoutExtension(lNetFile.Name) & "_datFileBackup.dat"
                                            Dim datFileToDelete As String = lNetFile.FullName.Replace(lNetFile.Name, backupFileName)
                                            Dim vbCritLine As String = "Property history file reset. Please view this file: " & backupFileName & " Press F10 and open the file in a text editor."

                                            If My.Computer.FileSystem.FileExists(datFileToDelete) Then My.Computer.FileSystem.DeleteFile(datFileToDelete)
                                            ' The file number must be closed before the rename, so
                                            ' the close after the loop is skipped in this case.
                                            FileClose(fnum)
                                            My.Computer.FileSystem.RenameFile(cfile, backupFileName)
                                            ApplicationState.FrmTopMenu.AddDatInfo(cfile, DDMListView.DAT_DESCRIPTION, vbCritLine)
                                            datCaption = vbCritLine
                                            datValue = ""
                                            corruptDatFile = True
                                            Exit While
                                        End Try
                                    End While

                                    ' corruptDatFile shows that the Catch has already closed the
                                    ' file number.
                                    If corruptDatFile = False Then
                                        FileClose(fnum)
                                    Else
                                        corruptDatFile = False
                                    End If

                                End If
                                Dim ImageListFromIcon As Icon
                                Dim KeyValueForField As String
                                Dim ImageIndexForField As Integer
                                ' Icons are cached by extension. The first file of each extension
                                ' extracts its shell-associated icon, and later files reuse the
                                ' same image index.
                                If Not SmallImageList Is Nothing Then
                                    KeyValueForField = System.IO.Path.GetExtension(lNetFile.FullName)

                                    'Extract the icon for the container and add it to the imagelist.
                                    If Not SmallImageList.Images.ContainsKey(KeyValueForField) Then
                                        ImageListFromIcon = System.Drawing.Icon.ExtractAssociatedIcon(lNetFile.FullName)
                                        SmallImageList.Images.Add(KeyValueForField, ImageListFromIcon)
                                    End If

                                    'Get the index of the icon so as to display it next to the container in the tree.
                                    ImageIndexForField = SmallImageList.Images.IndexOfKey(KeyValueForField)
                                    lvItm = New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(lNetFile.Name), ImageIndexForField)
                                Else
                                    lvItm = New ListViewItem(System.IO.Path.GetFileNameWithoutExtension(lNetFile.Name))
                                End If

                                ' Tag keeps the full path, because the visible text drops the
                                ' extension.
                                lvItm.Tag = lNetFile.FullName

                                ' isSigned runs for every listed file. A result of 1 prefixes
                                ' "Signed " and 2 prefixes "Encrypted ", giving for example
                                ' "Signed .pdf File".
                                Select Case isSigned(lNetFile.FullName)
                                    Case 1
                                        ext = "Signed " & ext
                                    Case 2
                                        ext = "Encrypted " & ext
                                End Select

                                lvItm.SubItems.Add(ext & " File")
                                lvItm.SubItems.Add(lNetFile.LastWriteTime.ToString)

                                lvItm.SubItems.Add(datCaption)
                                ' The status value indexes the Status menu's drop-down items; for
                                ' example, "2" shows the third item's text. An empty or missing
                                ' value gives Val 0 and so the first item. An index outside the
                                ' item count leaves the column blank.
                                statusText = ""
                                If ApplicationState.FrmListView.StatusToolStripMenuItem.DropDownItems.Count > CInt(Val(datValue)) And Val(datValue) >= 0 Then
                                    statusText = ApplicationState.FrmListView.StatusToolStripMenuItem.DropDownItems(CInt(Val(datValue))).Text
                                End If

                                lvItm.SubItems.Add(statusText)
                                ' Sub-items are added in ListViewColumns order, so each one lands
                                ' in its matching column.
                                lvItm.SubItems.Add(lNetFile.FullName)
                                lvItm.SubItems.Add(FormatFileSize(lNetFile.Length).ToString)
                                Items.Add(lvItm)

                            End If

                        Next lNetFile
                        NetDirectory = Nothing
                        lNetFile = Nothing
                        NetFiles = Nothing

                        ' Saved widths are applied first and then raised to the minimums. The full
                        ' path column is set to width 0, though its text stays in the row.
                        SetColWidths()

                        'make sure the column widths are at least AT minimum
                        If Me.Columns.Item(0).Width < docNameMin Then Me.Columns.Item(0).Width = docNameMin
                        If Me.Columns.Item(1).Width < typeMin Then Me.Columns.Item(1).Width = typeMin
                        If Me.Columns.Item(2).Width < lastMin Then Me.Columns.Item(2).Width = lastMin
                        ' The status and file size columns share statusMin as their minimum.
                        If Me.Columns.Item(4).Width < statusMin Then Me.Columns.Item(4).Width = statusMin
                        If Me.Columns.Item(6).Width < statusMin Then Me.Columns.Item(6).Width = statusMin
                        Me.Columns.Item(5).Width = 0

                        ' adjust description column width '
                        Dim sizeArgs As New EventArgs()
                        ' Calling the size handler directly gives Description the width the other
                        ' columns leave free.
                        DDMListView_SizeChanged(Me, sizeArgs)

                        ' Sort uses the control's current sort settings.
                        Sort()
                    End If

                    EndUpdate()
                    listUpdating = False
                    ' Turning Scrollable off and back on after EndUpdate makes the control reapply
                    ' its scroll-bar style for the new rows.
                    Scrollable = False
                    Scrollable = True
                Catch ex As Exception
                    ' Any failure while rows are being built ends the update if it is still open
                    ' and shows the message. Rows added before the failure remain.
                    If listUpdating Then EndUpdate()
                    MsgBox(ex.Message)
                End Try

            End If
        End If

    End Sub
    '#End Region

    '#Region "Misc functions"
    Private Function FormatFileSize(ByVal length As Long) As String

        ' Get the file size in the appropriate units.
        Dim size_names() As String = {"B", "KB", "MB", "GB"}
        ' Divides by 1024, rounding to two decimals, while the value exceeds 1024, and stops at
        ' GB. For example, 1572864 gives 1536 and then 1.5, shown as "1.5 MB"; exactly 1024 stays
        ' "1024 B".
        Dim total_size As Decimal = length
        Dim i As Integer = 0
        Do While total_size > 1024
            total_size = Math.Round(total_size / 1024, 2)
            i += 1
            If i >= size_names.Length - 1 Then Exit Do
        Loop
        Return total_size.ToString & " " & size_names(i)

    End Function
    '#End Region
    '******************************************
    '          Drag Drop functionality
    '******************************************
    '#Region "Drag Drop Events"

    Private Sub DDMTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        ' Drag-and-drop onto the list is off entirely unless the TurnDragDropOn setting is set.
        If My.Settings.TurnDragDropOn Then

            ' Shell file drops and file-group descriptors are accepted as copies and then passed
            ' to DragEnterLV along with the tree.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Or e.Data.GetDataPresent("FileGroupDescriptor") Then
                e.Effect = DragDropEffects.Copy
                DragDropDDM.DragEnterLV(sender, e, ApplicationState.FrmTreeView.DdmTree1)
            ElseIf e.Data.GetDataPresent(GetType(DataGridViewSelectedRowCollection)) Then
                ' Rows dragged from the portal grid also go to DragEnterLV, but only when the data
                ' casts to a row collection.
                Dim SelectedRow As DataGridViewSelectedRowCollection = _
                    TryCast(e.Data.GetData(GetType(DataGridViewSelectedRowCollection)), _
                    DataGridViewSelectedRowCollection)

                Dim filesToTransfer As List(Of String) = New List(Of String)

                If Not SelectedRow Is Nothing Then
                    DragDropDDM.DragEnterLV(sender, e, ApplicationState.FrmTreeView.DdmTree1)
                End If

            End If

        End If

    End Sub
    Private Sub DDMListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Try

            ' Portal rows carry S3 keys. Folder rows are skipped, and the keys of the remaining
            ' rows are downloaded into the tree's selected folder.
            If e.Data.GetDataPresent(GetType(DataGridViewSelectedRowCollection)) Then 'drag and drop from portal
                Dim SelectedRow As DataGridViewSelectedRowCollection = _
                    TryCast(e.Data.GetData(GetType(DataGridViewSelectedRowCollection)), _
                    DataGridViewSelectedRowCollection)

                Dim filesToTransfer As List(Of String) = New List(Of String)

                If Not SelectedRow Is Nothing Then
                    For Each lRow In SelectedRow
                        If lRow.Cells(ApplicationState.SFPTableColumns.Type).Value.ToString.ToLower <> "folder" Then
                            Dim filePath = lRow.Cells(ApplicationState.SFPTableColumns.S3Key).Value
                            filesToTransfer.Add(filePath)
                        End If
                    Next
                    ProcessSFPDrop(filesToTransfer)
                Else
                    If SelectedRow.Count > 0 Then
                        For Each lRow In SelectedRow
                            If lRow.Cells(ApplicationState.SFPTableColumns.Type).Value.ToString.ToLower <> "folder" Then
                                Dim filePath = lRow.Cells(ApplicationState.SFPTableColumns.S3Key).Value
                                filesToTransfer.Add(filePath)
                            End If
                        Next
                        ProcessSFPDrop(filesToTransfer)
                    End If
                End If

            ElseIf ApplicationState.SelectedDDM = ApplicationState.DDMSelected.Local Then

                ' A local drop only needs a tree node to be selected.
                If IsNothing(ApplicationState.FrmTreeView.DdmTree1.SelectedNode) Then
                    MsgBox("Please select a folder from the tree.", vbExclamation, "Drag And Drop Message")
                Else
                    DragDropDDM.DragDropLV(sender, e, ApplicationState.FrmTreeView.DdmTree1)
                End If

            Else

                If IsNothing(ApplicationState.FrmTreeView.DdmTree1.SelectedNode) Then
                    MsgBox("Please select a folder from the tree.", vbExclamation, "Drag And Drop Message")
                Else
                    ' Otherwise the target must be below level 1. Cabinets (level 0) and drawers
                    ' (level 1) get a message naming them instead of a copy.
                    If ApplicationState.FrmTreeView.DdmTree1.SelectedNode.Level > 1 Then
                        DragDropDDM.DragDropLV(sender, e, ApplicationState.FrmTreeView.DdmTree1)
                    Else
                        Dim masterString As New System.Text.StringBuilder
                        Select Case ApplicationState.FrmTreeView.DdmTree1.SelectedNode.Level
                            Case 0
                                masterString.Append("Please note that this Is a Cabinet level ")
                                masterString.Append(vbCrLf)
                                masterString.Append("(Cabinet name:  " & ApplicationState.FrmTreeView.DdmTree1.SelectedNode.Text & ")")
                                masterString.Append(vbCrLf)
                                masterString.Append("Please create or select a folder to copy this item to.")
                            Case 1
                                masterString.Append("Please note that this is a Drawer level ")
                                masterString.Append(vbCrLf)
                                masterString.Append("(Drawer name: " & ApplicationState.FrmTreeView.DdmTree1.SelectedNode.Text & ")")
                                masterString.Append(vbCrLf)
                                masterString.Append("Please create or select a folder to copy this item to.")
                        End Select

                        MessageBox.Show(masterString.ToString(), "Belritec Documents", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    End If
                End If
            End If
        Catch ex As Exception
            ' Builds one message from the exception text, the inner exception text and the stack
            ' trace.
            Dim s As String = ""
            If Not IsNothing(ex.Message) Then s = s & "message = " & ex.Message & " - "
            If Not IsNothing(ex.InnerException) Then s = s & " inner message = " & ex.InnerException.Message
            If Not IsNothing(ex.StackTrace) Then s = s & " stack trace message = " & ex.StackTrace

            MsgBox(s)

        End Try
    End Sub

    Public Sub ProcessSFPDrop(filesList As List(Of String))
        ' Downloads the given S3 keys into the tree's selected folder, then refreshes the portal
        ' table and this list. Any error ends in a message box.
        Dim ddmTree As DDMTree = ApplicationState.FrmTreeView.DdmTree1

        Try

            ' The API context, suggested path, access key, token and user id are set up first, and
            ' GetTempCredentials runs with them already in place.
            ApiServices.ApiOperations.SetBaseApiCall(
                ApplicationState.FrmLanraFen.BaseApiUrl,
                ApplicationState.FrmLanraFen.oConnect.AccountNumber,
                ApplicationState.FrmLanraFen.oApiGlobals.oUserToken.UserName,
                ApplicationState.FrmLanraFen.oConnect.loggedInPreparer,
                ApplicationState.FrmLanraFen.Handle)

            ApplicationState.FrmTreeView.GetSuggestedPath()

            ApplicationState.FrmLanraFen.oConnect.AccessKey = ApplicationState.FrmLanraFen.oApiGlobals.oUserToken.AccessKeyId
            ApplicationState.FrmLanraFen.UpdateSFPApiToken()

            ApplicationState.FrmLanraFen.oApiGlobals.oAPISettings.UserId = ApplicationState.FrmLanraFen.oConnect.unique_userid

            Dim progressArray As UploadData
            Dim lastDirectorySelected As String = ApplicationState.FrmLanraFen.oFileControllerFrom.CurrentTableS3Key
            ' The credential scope is "firms" followed by the portal folder currently shown; for
            ' example, a folder key "/x/y" gives "firms/x/y".
            Dim s3ObjectKey As String = "firms" & lastDirectorySelected
            Dim userName As String = ApplicationState.FrmLanraFen.oApiGlobals.LoggedInUserUserName
            Dim s3Model As S3TempCredentialsModel = ApiServices.ApiOperations.GetTempCredentials(s3ObjectKey, userName)

            ' Without credentials, nothing is downloaded and nothing is refreshed.
            If s3Model Is Nothing Then Exit Sub

            'Use model values that were returned
            Dim s3Temp = s3Model.s3TempCredentials
            Dim sbBucket = s3Model.s3bucket

            Dim s3Utils As New ObroLin.S3Utilities(s3Temp, sbBucket)

            ' The result of DownloadFileS3 is read but does not change what happens next.
            progressArray = DownloadFileS3(filesList.ToArray, ApplicationState.FrmLanraFen.oApiGlobals.LoggedInUserDomainName, s3Utils)

            If Not progressArray Is Nothing Then
                Dim status As Double = progressArray.Status
            End If

            ' Both views are reloaded so the new files appear in the list and the portal table is
            ' current for its folder.
            ApplicationState.FrmLanraFen.frmFiles.PopulateSFPTable(ApplicationState.FrmLanraFen.frmFiles.GetS3FolderContent(lastDirectorySelected))
            ShowFiles(ddmTree.getPathFromNode(ddmTree.SelectedNode))

            ' Telemetry records the number of keys requested, not the number that succeeded.
            ApplicationState.FrmMain._telemetryLogger.LogAddTag("Files Downloaded", $"Files Downloaded count = {filesList.Count.ToString}")
            ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, DDMTelemetryLogger.Enumerations.MenuMapper.Download.ToString, "Portals-Download")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub DDMListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles Me.ItemDrag
        ' Dragging rows out of the list is handled by DragDropDDM, with the tree as context.
        DragDropDDM.ItemDragLV(sender, e, ApplicationState.FrmTreeView.DdmTree1)
    End Sub
    Private Sub DDMListView_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Shortcuts fire the existing menu items with PerformClick, so they run the same code as
        ' the menus.
        Select Case e.KeyCode
            Case Keys.Enter
                ApplicationState.FrmTopMenu.OpenDocumentToolStripMenuItem.PerformClick()
            Case Keys.Delete
                ApplicationState.FrmListView.DeleteToolStripMenuItem2.PerformClick()
            Case Keys.C And e.Control
                ApplicationState.FrmTopMenu.CopyToClipboardToolStripMenuItem.PerformClick()
            Case Keys.V And e.Control
                ApplicationState.FrmListView.PasteToolStripMenuItem.PerformClick()
            Case Keys.X And e.Control
                ApplicationState.FrmListView.CutToolStripMenuItem.PerformClick()
            Case Keys.A And e.Control
                ' Ctrl+A selects all rows by marking each item as selected.
                For Each lItm As ListViewItem In Items
                    lItm.Selected = True
                Next
        End Select
    End Sub
    '#End Region
    '#Region "Description Column Width Auto change"

    Private Sub DDMListView_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' try to resize description column
        Dim lwTotal As Integer = Me.Width - SystemInformation.VerticalScrollBarWidth - 5
        ' Description gets the list width, less the scroll bar width and 5 pixels, minus the sum
        ' of all other columns. For example, 800 - 17 - 5 = 778, and 600 used by the others leaves
        ' 178.
        Dim ch As ColumnHeader
        Dim wid As Long
        For Each ch In Me.Columns
            If ch.Text <> "Description" Then wid += ch.Width
        Next
        ' Both branches set the same width; when the vertical bar is showing, the control is also
        ' repainted at once.
        If IsVScrollVisible(Me) Then
            Me.Columns.Item(3).Width = lwTotal - wid
            Me.Refresh()
        Else
            Me.Columns.Item(3).Width = lwTotal - wid
        End If
        ' The computed width is saved so the next SetColWidths restores it.
        CurrentColWidths.Description = Me.Columns(3).Width

    End Sub
    '#End Region
    Private Shared Sub AdjustViewColumns(ByVal view As ListView)
        ' Compute the width available for the items.
        Dim max_width As Integer = view.Size.Width - _
            SystemInformation.VerticalScrollBarWidth

        ' Allow for the control's borders.
        Select Case view.BorderStyle
            Case BorderStyle.FixedSingle : max_width -= 2
            Case BorderStyle.Fixed3D : max_width -= 4
        End Select

        ' Give the columns their normal widths.
        Dim i As Integer
        ' Columns keep their widths while they fit. The first column that does not fit is cut to
        ' what remains, and every later column gets width 0. For example, 500 wide less 17 for the
        ' scroll bar and 4 for a 3D border leaves 479, and widths 200, 200, 150 become 200, 200,
        ' 79. If all columns fit, the last one is widened by the leftover.
        For i = 0 To view.Columns.Count - 1
            ' See if there's enough room for this column.
            If view.Columns(i).Width < max_width Then
                ' Yes, take it.
                max_width -= view.Columns(i).Width
            Else
                ' No room left for this column.
                view.Columns(i).Width = max_width

                ' This column uses the rest of the space.
                For j As Integer = i + 1 To view.Columns.Count - 1
                    view.Columns(j).Width = 0
                Next

                ' We have filled the remaining width. Stop.
                Return
            End If
        Next i

        ' Let the last column take the remaining space.
        view.Columns(view.Columns.Count - 1).Width += max_width
    End Sub

    ''' <summary>
    ''' Column widths that SetColWidths applies; they are updated while the user drags a column edge
    ''' and when the list is resized.
    ''' </summary>
    Private _CurrentColWidths As PersistColWidth = New PersistColWidth()

    Property CurrentColWidths() As PersistColWidth
        Get
            Return _CurrentColWidths
        End Get
        Set(ByVal value As PersistColWidth)
            _CurrentColWidths = value
        End Set
    End Property

    ''' <summary>
    ''' Minimum width shared by the status and file size columns.
    ''' </summary>
    Private statusMin As Long = 60

    Private Sub CancelDragItem_Click(sender As Object, e As EventArgs) Handles CancelDragItem.Click
        ' Cancelling the drag menu drops the remembered files and clears the right-button flag.
        Me.draggedFiles = Nothing
        rightButton = False
    End Sub

    Private rightMouse As Boolean
    Public Property rightButton() As Boolean

        Get
            Return rightMouse
        End Get
        Set(ByVal value As Boolean)
            rightMouse = value
        End Set
    End Property

    Private Sub DragDropMenu_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) _
    Handles DragDropMenu.Closed
        ' Closing the menu any way other than choosing an item counts as a cancel. After an item
        ' click the state is left in place for the move or copy handler.
        If e.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then
            Me.draggedFiles = Nothing
            rightButton = False
        End If
    End Sub

    Private Sub MoveDragItem_Click(sender As Object, e As EventArgs) Handles MoveDragItem.Click
        ' Move and copy choices from the drag menu go to DragDropDDM, with the tree as context.
        DragDropDDM.MoveDragItemClickList(sender, e, ApplicationState.FrmTreeView.DdmTree1)
    End Sub

    Private Sub CopyDragItem_Click(sender As Object, e As EventArgs) Handles CopyDragItem.Click
        DragDropDDM.CopyDragItemClickList(sender, e, ApplicationState.FrmTreeView.DdmTree1)
    End Sub

    ''' <summary>
    ''' The drag goes on while the left or right button is held and drops once both are released.
    ''' Escape cancels it.
    ''' </summary>
    ' The drag key-state bits of the mouse buttons.
    Private Const vbLeftButton As Integer = 1
    Private Const vbRightButton As Integer = 2

    Private Sub DDMListView_QueryContinueDrag(sender As Object, e As QueryContinueDragEventArgs) Handles Me.QueryContinueDrag
        ' The default is to drop; holding either button keeps the drag going.
        e.Action = DragAction.Drop
        If e.KeyState And vbLeftButton Then
            e.Action = DragAction.Continue
        ElseIf e.KeyState And vbRightButton Then
            e.Action = DragAction.Continue
        End If
        ' Escape is tested last, so it cancels the drag even while a button is held.
        If e.EscapePressed Then e.Action = DragAction.Cancel
    End Sub

    ''' <summary>
    ''' Returns 2 when TypePassword reports a password, and checks this before the PDF is loaded.
    ''' Otherwise it loads the file and returns 1 at the first form field whose type code is 6, or 0
    ''' if none has it.
    ''' </summary>
    Private Function isSigned(ByVal fileName As String) As Long
        ' return 1 - pdf signed
        ' return 2 - encrypted
        ' return 0 - neither
        Dim lPdfLib1011 As DebenuPDFLibraryDLL1011.PDFLibrary

        isSigned = 0
        Dim LRes As Long
        ' A new library instance is created and unlocked on each call, which means once per listed
        ' file.
        lPdfLib1011 = New DebenuPDFLibraryDLL1011.PDFLibrary("QuickPDF10.dll")
        LRes = lPdfLib1011.UnlockKey("YOUR_QUICKPDF_LICENSE_KEY")
        If TypePassword.hasPassword(fileName, ApplicationState.FileType.PDF) Then
            isSigned = 2
            Exit Function
        End If

        lPdfLib1011.LoadFromFile(fileName, "")
        Dim iCount As Integer = lPdfLib1011.FormFieldCount
        For x As Integer = 0 To iCount
            Dim i = lPdfLib1011.GetFormFieldType(x)
            If i = 6 Then
                isSigned = 1
                Exit Function
            End If
        Next
        lPdfLib1011 = Nothing


    End Function

    Private Sub DDMListView_DragLeave(sender As Object, e As EventArgs) Handles Me.DragLeave
        DragDropDDM.DragLeaveLV(sender, e)
    End Sub

    Private Sub DDMListView_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
    End Sub

    ''' <summary>
    ''' Row height follows the small image height, so a 1-pixel-wide image list of the given height
    ''' sets it. This replaces SmallImageList, so the icons from the constructor and ShowFiles are
    ''' no longer attached.
    ''' </summary>
    Public Sub SetRowHeight(ByVal listView As ListView, ByVal height As Integer)
        ' Make an ImageList.
        Dim image_list As New ImageList()
        image_list.ImageSize = New Size(1, height)

        ' Display it.
        listView.SmallImageList = image_list
    End Sub

    ''' <summary>
    ''' Applies each saved width by column index through the ListViewColumns values. Columns whose
    ''' index is not in the enum keep their width.
    ''' </summary>
    Public Sub SetColWidths()
        For Each column As ColumnHeader In Me.Columns

            Select Case column.Index
                Case ListViewColumns.Name
                    column.Width = CurrentColWidths.Name

                Case ListViewColumns.Extension
                    column.Width = CurrentColWidths.Extension

                Case ListViewColumns.FileSize
                    column.Width = CurrentColWidths.FileSize

                Case ListViewColumns.LastWriteTime
                    column.Width = CurrentColWidths.LastWriteTime

                Case ListViewColumns.Description
                    column.Width = CurrentColWidths.Description

                Case ListViewColumns.Status
                    column.Width = CurrentColWidths.Status

                Case ListViewColumns.FullName
                    column.Width = CurrentColWidths.FullName

            End Select
        Next column
    End Sub

    Private Sub DDMListView_ColumnWidthChanging(sender As Object, e As ColumnWidthChangingEventArgs) Handles Me.ColumnWidthChanging

        ' Saves the width while the user drags a column edge, so the next ShowFiles restores it.
        Select Case e.ColumnIndex
            Case ListViewColumns.Name
                CurrentColWidths.Name = e.NewWidth
            Case ListViewColumns.Extension
                CurrentColWidths.Extension = e.NewWidth
            Case ListViewColumns.FileSize
                CurrentColWidths.FileSize = e.NewWidth
            Case ListViewColumns.LastWriteTime
                CurrentColWidths.LastWriteTime = e.NewWidth
            Case ListViewColumns.Description
                CurrentColWidths.Description = e.NewWidth
            Case ListViewColumns.Status
                CurrentColWidths.Status = e.NewWidth
            Case ListViewColumns.FullName
                CurrentColWidths.FullName = e.NewWidth
            Case Else

        End Select

    End Sub


    ''' <summary>
    ''' Builds one download entry per S3 key, each with a destination in the tree's selected folder,
    ''' runs them as one batch, and turns each entry's outcome into an UploadData summary. Returns
    ''' Nothing when the key list is empty.
    ''' </summary>
    Private Function DownloadFileS3(filePath As String(), domainName As String, Optional s3 As S3Utilities = Nothing) As UploadData
        Dim results As UploadData = Nothing
        Dim gridDatas As New List(Of GridProgressData)
        Dim ddmTree As DDMTree = ApplicationState.FrmTreeView.DdmTree1
        Dim dataRowIndex As Integer

        Dim ddmPortalPath As String = ApplicationState.FrmTreeView.DdmTree1.getPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode).TrimEnd("\"c) & "\"

        For Each lFileName As String In filePath
            Dim fName As String = System.IO.Path.GetFileName(lFileName)
            Dim copyVersion As Integer = 0
            Dim newName As String = fName

            ' Avoids overwriting: if memo.pdf exists, memo(0).pdf is tried, then memo(1).pdf, and
            ' so on until a free name is found.
            While My.Computer.FileSystem.FileExists(ApplicationState.FrmTreeView.DdmTree1.getPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode).TrimEnd("\"c) & "\" & newName)
                newName = System.IO.Path.GetFileNameWithoutExtension(fName) & "(" & copyVersion.ToString & ")" & System.IO.Path.GetExtension(fName)
                copyVersion = copyVersion + 1
            End While

            Dim lPath As String = ddmPortalPath & newName

            Dim s3path As String = lFileName
            Dim fInfo As System.IO.FileInfo = New System.IO.FileInfo(lPath)
            Dim uFileLength As Integer = 0

            ' FileName keeps the source name, while FilePath holds the destination, which may be
            ' renumbered. SizeInBytes is passed as 0.
            Dim g As New GridProgressData With {.S3Key = s3path, .FileName = fName, .FilePath = lPath, .SizeInBytes = uFileLength}
            gridDatas.Add(g)
            dataRowIndex = dataRowIndex + 1

        Next

        If gridDatas.Count > 0 Then

            ' DownLoadFilePB fills in Result for each entry, and the loop below reads those
            ' results.
            s3.DownLoadFilePB(gridDatas, False)
            For Each j As GridProgressData In gridDatas
                Select Case j.Result
                    Case TransmissionResultState.Success

                        Dim s3path As String = j.S3Key

                        ApiServices.ApiOperations.SetBaseApiCall(
                            ApplicationState.FrmLanraFen.BaseApiUrl,
                            ApplicationState.FrmLanraFen.oConnect.AccountNumber,
                            ApplicationState.FrmLanraFen.oApiGlobals.oUserToken.UserName,
                            ApplicationState.FrmLanraFen.oConnect.loggedInPreparer,
                            ApplicationState.FrmLanraFen.Handle)

                        Dim diskPath As String
                        ' Removes the first "firms" from the key, ignoring case, and keeps the
                        ' folder part; for example, "firms/x/y/a.pdf" becomes "\x\y\" for the
                        ' metadata call.
                        Dim noFirmsPath As String = Replace(s3path, "firms", "", 1, 1, CompareMethod.Text)
                        noFirmsPath = noFirmsPath.Replace("/", "\")
                        diskPath = System.IO.Path.GetDirectoryName(noFirmsPath) & "\"
                        Dim sentToApi As String = ApiServices.ApiOperations.S3DownloadMetaData(New ApiServices.Models.S3DownloadMetaModel(diskPath, j.FileName, j.SizeInBytes, "", -1))
                        ' The new file is added to the directory search list under the selected
                        ' node.
                        ApplicationCode.AddToDirectorySearchList(ddmTree.SelectedNode.Tag, j.FileName, ddmTree.SelectedNode.Tag, FileType.Filetype, ddmTree.SelectedNode.FullPath)


                        ' The first entry creates the summary with its status text, and every
                        ' later entry is appended. Each entry records its outcome text:
                        ' "Downloaded", the exception message, or "Not Started".
                        If IsNothing(results) Then
                            results = New UploadData(sentToApi, j.FileName, j.FilePath, 1)
                            results.AddException(j.FileName, "Downloaded")
                        Else
                            results.AddFile(j.FileName, "")
                            results.AddException(j.FileName, "Downloaded")
                        End If

                    Case TransmissionResultState.Exception
                        If IsNothing(results) Then
                            results = New UploadData("Error", j.FileName, j.S3Key, 1)
                            results.AddException(j.FileName, j.Exception.Message)
                        Else
                            results.AddFile(j.FileName, "")
                            results.AddException(j.FileName, j.Exception.Message)
                        End If

                    Case TransmissionResultState.Unknown 'NotStarted
                        'no change
                        If IsNothing(results) Then
                            results = New UploadData("", j.FileName, j.S3Key, 1)
                            results.AddException(j.FileName, "Not Started")
                        Else
                            results.AddFile(j.FileName, "")
                            results.AddException(j.FileName, "Not Started")
                        End If

                End Select
            Next
        End If
        Return results
    End Function

End Class

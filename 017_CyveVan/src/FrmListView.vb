Option Compare Text

Imports System.IO
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The documents list pane: the files of the folder chosen in the tree, with its context menu
''' (open, rename, delete, cut, copy, paste, status, password protection, merge, properties,
''' scan). The document jobs themselves are the top menu's; this pane hands the chosen items to them.
''' </summary>
Public Class FrmListView
    Inherits DockContent

    ''' <summary>
    ''' Handlers in this pane and in DragDropDDM read SubItems(5) of this list as the document's
    ''' full path.
    ''' </summary>
    Friend WithEvents DdmListView1 As New DDMListView With {.Dock = DockStyle.Fill, .Name = "DdmListView1"}
    Friend WithEvents LVWContextMenu As New ContextMenuStrip
    Friend WithEvents OpenToolStripMenuItem2 As New ToolStripMenuItem("&Open")
    Friend WithEvents RenameToolStripMenuItem2 As New ToolStripMenuItem("&Rename")
    Friend WithEvents DeleteToolStripMenuItem2 As New ToolStripMenuItem("&Delete")
    Friend WithEvents CutToolStripMenuItem As New ToolStripMenuItem("Cu&t")
    Friend WithEvents CopyToolStripMenuItem As New ToolStripMenuItem("&Copy")
    Friend WithEvents PasteToolStripMenuItem As New ToolStripMenuItem("&Paste")
    Friend WithEvents CopyToLocationToolStripMenuItem As New ToolStripMenuItem("Copy to &Location...")
    Friend WithEvents EmailToolStripMenuItem As New ToolStripMenuItem("&E-mail")
    Friend WithEvents StatusToolStripMenuItem As New ToolStripMenuItem("&Status")
    Friend WithEvents LVWPasswordProtection As New ToolStripMenuItem("Pass&word Protection...")
    Friend WithEvents MergePDFToolStripMenuItem As New ToolStripMenuItem("&Merge PDFs")
    Friend WithEvents PropertiesToolStripMenuItem As New ToolStripMenuItem("P&roperties")
    Friend WithEvents ScanToolStripMenuItem As New ToolStripMenuItem("Sc&an")

    Public Sub New()
        Text = "Documents"
        Name = "FrmListView"
        HideCaption = True
        CloseButtonVisible = False
        ' Menu positions are fixed here; the Status item's dropdown is filled separately by
        ' LoadStatusList.
        LVWContextMenu.Items.AddRange(New ToolStripItem() {OpenToolStripMenuItem2, RenameToolStripMenuItem2, DeleteToolStripMenuItem2, New ToolStripSeparator,
                                      CutToolStripMenuItem, CopyToolStripMenuItem, PasteToolStripMenuItem, CopyToLocationToolStripMenuItem, EmailToolStripMenuItem,
                                      New ToolStripSeparator, StatusToolStripMenuItem, LVWPasswordProtection, MergePDFToolStripMenuItem, PropertiesToolStripMenuItem, ScanToolStripMenuItem})
        ' Scans into the chosen document's folder (the top menu's list-view scans).
        ScanToolStripMenuItem.DropDownItems.Add("Use Scanner Bed", Nothing, Sub(s, e) If DdmListView1.SelectedItems.Count > 0 Then TopMenu.UseScannerBedToolStripLV(s, e))
        ' Both scan items act only with a document chosen, and hand the work to the top menu.
        ScanToolStripMenuItem.DropDownItems.Add("Use Document Feeder", Nothing, Sub(s, e) If DdmListView1.SelectedItems.Count > 0 Then TopMenu.UseDocumentFeederToolStripLV(s, e))
        ' The columns follow DDMListView.ListViewColumns.
        DdmListView1.View = View.Details
        ' FullRowSelect lets a click on any column select the document.
        DdmListView1.FullRowSelect = True
        DdmListView1.Columns.Add("Document", 220)
        DdmListView1.Columns.Add("Type", 100)
        DdmListView1.Columns.Add("Modified", 130)
        DdmListView1.Columns.Add("Description", 220)
        DdmListView1.Columns.Add("Status", 90)
        ' Location is the sixth column (index 5), the one every handler reads as SubItems(5).
        ' Inserting a column before it would shift those reads.
        DdmListView1.Columns.Add("Location", 200)
        DdmListView1.Columns.Add("Size", 70)
        DdmListView1.ContextMenuStrip = LVWContextMenu
        Controls.Add(DdmListView1)
        ' The status menu is filled once at construction; LoadStatusList may be called again
        ' later.
        LoadStatusList()
    End Sub

    ''' <summary>The document statuses (the DOCSTAT file, one a line); item 0 is "no status".</summary>
    Public Sub LoadStatusList()
        ' Clearing first lets a reload replace the items rather than add duplicates.
        StatusToolStripMenuItem.DropDownItems.Clear()
        ' "(none)" is always index 0, and each non-blank line follows in file order. For example,
        ' lines "Draft", "", "Final" give Draft = 1 and Final = 2. Blank lines take no index, so
        ' indexes follow menu positions, not file line numbers.
        StatusToolStripMenuItem.DropDownItems.Add("(none)", Nothing, AddressOf StatusItem_Click)
        If File.Exists(ApplicationState.DocumentStatus) Then
            For Each line As String In File.ReadAllLines(ApplicationState.DocumentStatus)
                If line.Trim() <> "" Then StatusToolStripMenuItem.DropDownItems.Add(line.Trim(), Nothing, AddressOf StatusItem_Click)
            Next
        End If
    End Sub

    Private ReadOnly Property TopMenu As FrmTopMenu
        Get
            Return ApplicationState.FrmTopMenu
        End Get
    End Property

    Private Sub DdmListView1_DoubleClick(sender As Object, e As EventArgs) Handles DdmListView1.DoubleClick
        Run_DdmListView1_DoubleClick(sender, e)
    End Sub

    ''' <summary>Opens the chosen documents with their programs (a link file opens its target).</summary>
    Public Sub Run_DdmListView1_DoubleClick(sender As Object, e As EventArgs)
        For Each item As ListViewItem In DdmListView1.SelectedItems
            Dim fileName As String = item.SubItems(5).Text
            ' A CheckPassword result above zero skips this document and moves on to the next.
            If TopMenu.CheckPassword(fileName) > 0 Then Continue For
            ' A .DLF file is handed to GetDLFName before it is opened.
            If fileName.ToUpper.EndsWith(".DLF") Then TopMenu.GetDLFName(fileName)
            Try
                ObroLin.Desktop.OpenDocument(fileName)
                ' The history entry is written only after the open succeeds. A failure shows a
                ' message and the loop continues with the next document.
                TopMenu.AddDatInfo(item.SubItems(5).Text, 0, "Document Opened")
            Catch ex As Exception
                MsgBox("Unable to open " & Path.GetFileName(fileName) & ": " & ex.Message, MsgBoxStyle.Exclamation, "Open Document")
            End Try
        Next
    End Sub

    Private Sub OpenToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem2.Click
        ' PerformClick runs the top menu's own Open handler, so both menus behave alike.
        TopMenu.OpenDocumentToolStripMenuItem.PerformClick()
    End Sub

    Private Sub RenameToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem2.Click
        TopMenu.Run_RenameDocumentToolStripMenuItem()
    End Sub

    Private Sub DeleteToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem2.Click
        TopMenu.Run_DeleteDocumentToolStripMenuItem_Click()
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        TopMenu.Run_TSB_Cut()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        TopMenu.Run_CopyToClipboardToolStripMenuItem()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        TopMenu.Run_TSB_Paste()
    End Sub

    Private Sub CopyToLocationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToLocationToolStripMenuItem.Click
        TopMenu.Run_CopyToLocation_LVW()
    End Sub

    Private Sub EmailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EmailToolStripMenuItem.Click
        TopMenu.Run_AttachToEmailToolStripMenuItem()
    End Sub

    ''' <summary>Sets the chosen documents' status (its index, on the .dat Description line: AddDatInfo action 2).</summary>
    Private Sub StatusItem_Click(sender As Object, e As EventArgs)
        ' The status value is the clicked item's position in the dropdown, so "(none)" sends 0.
        Dim index As Integer = StatusToolStripMenuItem.DropDownItems.IndexOf(CType(sender, ToolStripItem))
        For Each item As ListViewItem In DdmListView1.SelectedItems
            ' Every selected document gets the same status through AddDatInfo action 2.
            TopMenu.AddDatInfo(item.SubItems(5).Text, 2, index.ToString())
        Next
        TopMenu.RefreshListView()
    End Sub

    Private Sub LVWPasswordProtection_Click(sender As Object, e As EventArgs) Handles LVWPasswordProtection.Click
        ' Exactly one document is needed, because the dialog protects a single file.
        If DdmListView1.SelectedItems.Count <> 1 Then
            MsgBox("Please select a single document.", MsgBoxStyle.Exclamation, "Password Protection")
            Exit Sub
        End If
        Dim fileName As String = DdmListView1.SelectedItems(0).SubItems(5).Text
        Dim kind As ApplicationState.FileType
        ' Case-insensitive extension matching: .DOCX and .DOCM count as DOC, and .XLSX and .XLSM
        ' as XLS.
        Select Case Path.GetExtension(fileName).ToUpper
            Case ".PDF" : kind = ApplicationState.FileType.PDF
            Case ".DOC", ".DOCX", ".DOCM" : kind = ApplicationState.FileType.DOC
            Case ".XLS", ".XLSX", ".XLSM" : kind = ApplicationState.FileType.XLS
            Case Else
                MsgBox("Only PDF, Word and Excel documents can be password protected.", MsgBoxStyle.Exclamation, "Password Protection")
                Exit Sub
        End Select
        ' A protected document is opened with its password first, which takes the old one off.
        If TopMenu.CheckPassword(fileName) > 0 Then Exit Sub
        ' The dialog protects the file itself on OK; the "Password Set" history entry is added
        ' only then.
        Using dlg As New TypePassword(fileName, kind)
            If dlg.ShowDialog(Me) = DialogResult.OK Then TopMenu.AddDatInfo(fileName, 0, "Password Set")
        End Using
        ' The list is refreshed whether the dialog was accepted or cancelled.
        TopMenu.RefreshListView()
    End Sub

    Private Sub MergePDFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MergePDFToolStripMenuItem.Click
        ' Exactly two selected items, both ending in .PDF in any case; otherwise nothing is
        ' merged.
        If DdmListView1.SelectedItems.Count <> 2 OrElse DdmListView1.SelectedItems.Cast(Of ListViewItem).Any(Function(i) Not i.SubItems(5).Text.ToUpper.EndsWith(".PDF")) Then
            MsgBox("Please select two PDF documents to merge.", MsgBoxStyle.Exclamation, "Merge PDFs")
            Exit Sub
        End If
        ' The two paths are passed in SelectedItems order, and the list is refreshed only when
        ' PDFMergeFiles returns more than zero.
        If TopMenu.PDFMergeFiles(DdmListView1.SelectedItems(0).SubItems(5).Text, DdmListView1.SelectedItems(1).SubItems(5).Text) > 0 Then
            TopMenu.RefreshListView()
        End If
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropertiesToolStripMenuItem.Click
        ' With anything but a single selection there are no properties to show.
        If DdmListView1.SelectedItems.Count <> 1 Then Exit Sub
        Using dlg As New DisplayProperties(DdmListView1.SelectedItems(0).SubItems(5).Text)
            dlg.ShowDialog(Me)
        End Using
        ' The list is refreshed after the dialog closes, so it shows what the properties dialog
        ' left behind.
        TopMenu.RefreshListView()
    End Sub
End Class

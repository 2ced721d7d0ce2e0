Option Compare Text

Imports System.IO

''' <summary>
''' The top menu's handlers that had no method: the toolbar state by tree level and cabinet
''' (SetToolStripLevel, Shown), adding a client, scanning, signing, the views and the portal items.
''' </summary>
Partial Public Class FrmTopMenu

    ''' <summary>Archive cabinet: what the toolbar offers for a node at level (0 cabinet, 1 drawer, 2+ folder).</summary>
    Public Sub SetToolStripLevel(node As TreeNode, level As Integer)
        Dim hasNode As Boolean = node IsNot Nothing
        TSB_New_Cabinet.Enabled = True
        TSB_New_Drawer.Enabled = hasNode
        TSB_New_Folder.Enabled = hasNode AndAlso level >= 1
        NewDrawerF3ToolStripMenuItem.Enabled = TSB_New_Drawer.Enabled
        NewFolderF4ToolStripMenuItem.Enabled = TSB_New_Folder.Enabled
        SetDocumentItems(hasNode)
    End Sub

    ''' <summary>Working cabinet: clients come from the tax program, so only folders are added inside them.</summary>
    Public Sub SetToolStripLevel(node As TreeNode, isClientTree As Boolean)
        Dim hasNode As Boolean = node IsNot Nothing
        TSB_New_Cabinet.Enabled = Not isClientTree
        TSB_New_Drawer.Enabled = Not isClientTree AndAlso hasNode
        TSB_New_Folder.Enabled = hasNode
        NewCabinetF2ToolStripMenuItem.Enabled = TSB_New_Cabinet.Enabled
        NewDrawerF3ToolStripMenuItem.Enabled = TSB_New_Drawer.Enabled
        NewFolderF4ToolStripMenuItem.Enabled = TSB_New_Folder.Enabled
        SetDocumentItems(hasNode)
    End Sub

    Private documentItemsOn As Boolean ' what the selection last allowed the document items
    Private signing As Boolean ' a signer runs: Sign stays off whatever is selected

    Private Sub SetDocumentItems(enabled As Boolean)
        documentItemsOn = enabled
        For Each item As ToolStripItem In New ToolStripItem() {TSB_Backup, TSB_File, TSB_Copy, TSB_Cut, TSB_Paste, TSB_Import, TSB_Link_File, TSB_Scan, TSB_Email, TSB_Sign}
            item.Enabled = enabled
        Next
        If signing Then TSB_Sign.Enabled = False
    End Sub

    Private Sub FrmTopMenu_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The drag button shows the state it turns to: Drag Off while dragging is on.
        TSB_Drag_Off.Visible = My.Settings.TurnDragDropOn
        TSB_Drag_On.Visible = Not My.Settings.TurnDragDropOn
        If TSB_DorteMex.DropDownItems.Count = 0 Then
            TSB_DorteMex.DropDownItems.Add("Status Screen", Nothing, AddressOf StatusScreenToolStripMenuItem_Click)
            TSB_DorteMex.DropDownItems.Add("Upload Job", Nothing, AddressOf UploadJobToolStripMenuItem_Click)
            TSB_DorteMex.DropDownItems.Add("Batch Upload", Nothing, AddressOf BatchUploadToolStripMenuItem_Click)
        End If
        If TSB_Scan.DropDownItems.Count = 0 Then
            TSB_Scan.DropDownItems.Add("Use Scanner Bed", Nothing, AddressOf UseScannerBedToolStripMenuItem_Click)
            TSB_Scan.DropDownItems.Add("Use Document Feeder", Nothing, AddressOf UseDocumentFeederToolStripMenuItem1_Click)
        End If
        Dim archive As Boolean = ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet
        AddClientBTN.Visible = archive
        ARCHIVERBTN.Visible = Not archive
        ViewArchive.Visible = Not archive
        ViewWorkingCabinet.Visible = archive
        ' The setup items the designer leaves hidden or off: custom folders, e-mail, update manager,
        ' the full-tree refresh and the other views.
        CustomFoldersToolStripMenuItem.Enabled = True
        EmailToolStripMenuItem1.Enabled = True
        For Each item As ToolStripItem In New ToolStripItem() {EmailToolStripMenuItem1, UpdateManagerToolStripMenuItem, RefreshFullTreeToolStripMenuItem, TabViewToolStripMenuItem}
            item.Visible = True
        Next
        If DdmTree1 IsNot Nothing Then
            If archive Then
                SetToolStripLevel(DdmTree1.SelectedNode, If(DdmTree1.SelectedNode Is Nothing, 0, DdmTree1.SelectedNode.Level))
            Else
                SetToolStripLevel(DdmTree1.SelectedNode, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a client to the archive cabinet: dataPath\CLIENTS\(first letter)\(name), with the custom
    ''' folder template (DDMFLDRS.CFG) applied to it.
    ''' </summary>
    Private Sub AddClientBTN_Click(sender As Object, e As EventArgs) Handles AddClientBTN.Click
        Dim name As String = InputBox("Enter the name for the new client.", "Add Client", "").Trim()
        If name = "" Then Exit Sub
        If FilePathHasInvalidChars(name) Then
            MsgBox("A name cannot contain any of the following characters: " & Environment.NewLine & " \ / : * ? """" <> | ", MsgBoxStyle.Critical, "Invalid Characters")
            Exit Sub
        End If
        Try
            Dim folder As String = AddClient(ApplicationState.FrmMain.dataPath, name)
            If folder = "" Then
                MsgBox(name & " already exists.", MsgBoxStyle.Exclamation, dialogTitle)
                Exit Sub
            End If
            ' The rebuild also reads the new folders into the search list.
            ReBuildFullTree(True)
            DdmTree1.selectTreeNodeFromPath("CLIENTS\" & name.Substring(0, 1).ToUpper & "\" & name, False)
            ApplicationState.FrmMain._telemetryLogger.LogAddTag("Client Added", name)
        Catch ex As Exception
            MsgBox("Unable to create the client: " & ex.Message & ".", MsgBoxStyle.Critical, "Folder Error")
        End Try
    End Sub

    ''' <summary>Makes the client's folder and its template folders; "" when it already exists.</summary>
    Public Shared Function AddClient(dataPath As String, name As String) As String
        Dim folder As String = dataPath.TrimEnd("\"c) & "\" & CustomFolders.FolderConfigFile
        Dim template As String = folder
        folder = dataPath.TrimEnd("\"c) & "\CLIENTS\" & name.Substring(0, 1).ToUpper & "\" & name
        If Directory.Exists(folder) Then Return ""
        Directory.CreateDirectory(folder)
        If File.Exists(template) Then
            For Each line As String In File.ReadAllLines(template)
                If line.Contains(CustomFolders.TAG_DDMROOTCLIENTNAMEDDM) Then
                    Directory.CreateDirectory(line.Replace(CustomFolders.TAG_DDMROOTCLIENTNAMEDDM, folder & "\").Replace(CustomFolders.TAG_CURYEAR, ApplicationState.TAXYEAR))
                End If
            Next
        End If
        Return folder
    End Function

    Private Sub ClientUploadTSMI_Click(sender As Object, e As EventArgs) Handles ClientUploadTSMI.Click
        UploadToPortalToolStripMenuItem_Click(sender, e)
    End Sub

    ''' <summary>Downloads the files copied in the portal pane into the chosen folder.</summary>
    Private Sub ClientDownloadTSMI_Click(sender As Object, e As EventArgs) Handles ClientDownloadTSMI.Click
        If ApplicationState.FrmLanraFen Is Nothing OrElse ApplicationState.FrmLanraFen.frmFiles Is Nothing OrElse ApplicationState.FrmLanraFen.frmFiles.ClipFolders Is Nothing Then
            MsgBox("Copy the files in the SecureFilePro pane first.", MsgBoxStyle.Information, "Download from Portal")
            Exit Sub
        End If
        ApplicationState.FrmListView.DdmListView1.ProcessSFPDrop(ApplicationState.FrmLanraFen.frmFiles.ClipFolders)
    End Sub

    Private Sub GetClientListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GetClientListToolStripMenuItem.Click
        If ApplicationState.FrmLanraFen IsNot Nothing Then ApplicationState.FrmLanraFen.oConnect.ShowSFPSelectClient()
    End Sub

    ''' <summary>The SSO web view is a Windows component; sign-in goes through the portal's login page.</summary>
    Private Sub GetWebview2SSOToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GetWebview2SSOToolStripMenuItem.Click
        MsgBox("The single sign-on web view is not installed here; the portal's login page is used instead.", MsgBoxStyle.Information, "SSO Options")
        If ApplicationState.FrmLanraFen IsNot Nothing Then ApplicationState.FrmLanraFen.oConnect.ShowSFPLoginPage()
    End Sub

    Private Sub GetWebview2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GetWebview2ToolStripMenuItem.Click
        GetWebview2ToolStripMenuItem.ShowDropDown()
    End Sub

    Private Sub MenuStrip2_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip2.ItemClicked
        ApplicationState.FrmMain._telemetryLogger.LogButtonClick(ApplicationState.FrmMain._telemetryLogger.SessionGuid, e.ClickedItem.Name, "TopMenu " & e.ClickedItem.Text.Replace("&", ""))
    End Sub

    Private Sub NewExchangeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewExchangeToolStripMenuItem.Click
        If ApplicationState.FrmLanraFen Is Nothing Then Exit Sub
        Dim exchange As New GuestExchange.GuestExchange("", ApplicationState.FrmLanraFen.Handle, Nothing, ApplicationState.FrmLanraFen)
        exchange.Show()
        exchange.ShowTabScreen("GuestExchange.FrmNewOutgoing")
    End Sub

    Private Sub PrintingReturnsToDDMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintingReturnsToDDMToolStripMenuItem.Click
        TSB_Help.PerformClick()
    End Sub

    ''' <summary>Signed in, takes the saved token's session afresh from the portal and saves it; signed out (or refused), the pane's login page.</summary>
    Private Sub RefreshSSOCredentialsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshSSOCredentialsToolStripMenuItem.Click
        Dim pane = ApplicationState.FrmLanraFen
        If pane Is Nothing Then Exit Sub
        If pane.oConnect.bPortalLoginStatus AndAlso pane.oConnect.LoginSFPCheck() Then pane.UpdateSFPApiToken() Else pane.oConnect.ShowSFPLoginPage(True, "")
    End Sub

    Private Sub SFPSetupOptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SFPSetupOptionsToolStripMenuItem.Click
        ' The settings window needs a signed-in preparer: signed out, the pane's login page is shown.
        Dim pane = ApplicationState.FrmLanraFen
        If pane Is Nothing Then Exit Sub
        If pane.oConnect.bPortalLoginStatus Then pane.CallCalneLixfromConnect("") Else pane.oConnect.ShowSFPLoginPage(True, "")
    End Sub

    Private Sub TSB_Scan_Click(sender As Object, e As EventArgs) Handles TSB_Scan.Click
        If DdmTree1.SelectedNode Is Nothing Then Exit Sub
        UseScannerBed(If(My.Settings.ScanFrom = "feeder", 1, 0))
    End Sub

    ''' <summary>The signing program (008): beside this program, or the one named by the SignProgram setting.</summary>
    Public Shared ReadOnly Property SignProgram As String
        Get
            Dim setting As String = Configuration.ConfigurationManager.AppSettings("SignProgram")
            If Not String.IsNullOrEmpty(setting) Then Return setting
            Return Path.Combine(Application.StartupPath, "WelraRio.exe")
        End Get
    End Property

    ''' <summary>Signs the chosen PDF with the signature pad through the signing program; a signed PDF is noted in the history.</summary>
    Private Async Sub TSB_Sign_Click(sender As Object, e As EventArgs) Handles TSB_Sign.Click
        If DdmListView1.SelectedItems.Count <> 1 OrElse Not DdmListView1.SelectedItems(0).SubItems(5).Text.ToUpper.EndsWith(".PDF") Then
            MsgBox("Please select one PDF document to sign.", MsgBoxStyle.Exclamation, "Sign")
            Exit Sub
        End If
        Dim fileName As String = DdmListView1.SelectedItems(0).SubItems(5).Text
        If CheckPassword(fileName) > 0 Then Exit Sub
        Try
            Dim unsigned As Byte() = File.ReadAllBytes(fileName)
            signing = True ' one signer at a time: the window stays usable while it runs
            TSB_Sign.Enabled = False
            Using signer As Process = Process.Start(New ProcessStartInfo(SignProgram, "CyveVan """ & fileName & """") With {.UseShellExecute = False})
                Await Threading.Tasks.Task.Run(Sub() signer.WaitForExit())
            End Using
            ' The signing program saves the signed PDF over the chosen one: unchanged, nothing was signed.
            If Not File.ReadAllBytes(fileName).SequenceEqual(unsigned) Then AddDatInfo(fileName, 0, "Document Signed")
            RefreshListView()
        Catch ex As Exception
            MsgBox("Unable to start the signing program: " & ex.Message, MsgBoxStyle.Critical, "Sign")
        Finally
            signing = False
            TSB_Sign.Enabled = documentItemsOn
        End Try
    End Sub

    Private Sub TestSfpFormToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestSfpFormToolStripMenuItem.Click
        If ApplicationState.FrmLanraFen IsNot Nothing Then ApplicationState.FrmLanraFen.oConnect.ShowSFPLoginPage()
    End Sub

    Private Sub ViewArchive_Click(sender As Object, e As EventArgs) Handles ViewArchive.Click
        LoadArchiveView()
        ApplicationState.SelectedDDM = ApplicationState.WhichDDM.ArchiveCabinet
        LoadNewView()
    End Sub

    Private Sub ViewWorkingCabinet_Click(sender As Object, e As EventArgs) Handles ViewWorkingCabinet.Click
        LoadWCView()
        ApplicationState.SelectedDDM = ApplicationState.WhichDDM.WorkingCabinet
        LoadNewView()
    End Sub

    Private Sub ViewTabbed_Click(sender As Object, e As EventArgs) Handles ViewTabbed.Click
        LoadTabbedView()
    End Sub
End Class

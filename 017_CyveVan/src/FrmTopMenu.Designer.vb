Partial Class FrmTopMenu
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTopMenu))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSB_New_Cabinet = New System.Windows.Forms.ToolStripButton()
        Me.AddClientBTN = New System.Windows.Forms.ToolStripButton()
        Me.TSB_New_Drawer = New System.Windows.Forms.ToolStripButton()
        Me.TSB_New_Folder = New System.Windows.Forms.ToolStripButton()
        Me.ARCHIVERBTN = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Backup = New System.Windows.Forms.ToolStripButton()
        Me.TSB_DorteMex = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSB_File = New System.Windows.Forms.ToolStripDropDownButton()
        Me.NewTextFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewWordFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewExcelFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Rename_LVW = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_Copy = New System.Windows.Forms.ToolStripSplitButton()
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToLocation_LVW = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToCDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSB_Cut = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Paste = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_Sign = New System.Windows.Forms.ToolStripButton()
        Me.PortalDropDown = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ClientUploadTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClientDownloadTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewExchangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PublicTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PublicUploadTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PublicDownloadTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrivateTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrivateUploadTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrivateDownloadTSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoToWebPortalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSB_Import = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Link_File = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Scan = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TSB_Email = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_Drag_Off = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Drag_On = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Help = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Exit = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SFPSetupOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmailToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.NewCabinetF2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewDrawerF3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewFolderF4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewWorkingCabinet = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewArchive = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewTabbed = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshFullTreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TVTabOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TVHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TVVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TVDocumentSearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TVChangeTreeViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ScanDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseDocumentFeederToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShareDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoppyToAnotherLocationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttachToEmailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadToPortalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasswordProtectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpSystemF1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VideoTutorialsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintingReturnsToDDMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestSfpFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetClientListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetWebview2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetWebview2SSOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshSSOCredentialsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_New_Cabinet, Me.AddClientBTN, Me.TSB_New_Drawer, Me.TSB_New_Folder, Me.ARCHIVERBTN, Me.TSB_Backup, Me.TSB_DorteMex, Me.TSB_File, Me.ToolStripSeparator4, Me.TSB_Copy, Me.TSB_Cut, Me.TSB_Paste, Me.ToolStripSeparator5, Me.TSB_Sign, Me.PortalDropDown, Me.TSB_Import, Me.TSB_Link_File, Me.TSB_Scan, Me.TSB_Email, Me.ToolStripSeparator6, Me.TSB_Drag_Off, Me.TSB_Drag_On, Me.TSB_Help, Me.TSB_Exit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(927, 54)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSB_New_Cabinet
        '
        Me.TSB_New_Cabinet.Image = CType(resources.GetObject("TSB_New_Cabinet.Image"), System.Drawing.Image)
        Me.TSB_New_Cabinet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_New_Cabinet.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.TSB_New_Cabinet.Name = "TSB_New_Cabinet"
        Me.TSB_New_Cabinet.Size = New System.Drawing.Size(82, 51)
        Me.TSB_New_Cabinet.Text = " New Cabinet"
        Me.TSB_New_Cabinet.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'AddClientBTN
        '
        Me.AddClientBTN.Image = CType(resources.GetObject("AddClientBTN.Image"), System.Drawing.Image)
        Me.AddClientBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddClientBTN.Name = "AddClientBTN"
        Me.AddClientBTN.Size = New System.Drawing.Size(67, 51)
        Me.AddClientBTN.Text = "Add Client"
        Me.AddClientBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_New_Drawer
        '
        Me.TSB_New_Drawer.Image = CType(resources.GetObject("TSB_New_Drawer.Image"), System.Drawing.Image)
        Me.TSB_New_Drawer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_New_Drawer.Name = "TSB_New_Drawer"
        Me.TSB_New_Drawer.Size = New System.Drawing.Size(75, 51)
        Me.TSB_New_Drawer.Text = "New Drawer"
        Me.TSB_New_Drawer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_New_Folder
        '
        Me.TSB_New_Folder.Image = CType(resources.GetObject("TSB_New_Folder.Image"), System.Drawing.Image)
        Me.TSB_New_Folder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_New_Folder.Name = "TSB_New_Folder"
        Me.TSB_New_Folder.Size = New System.Drawing.Size(71, 51)
        Me.TSB_New_Folder.Text = "New Folder"
        Me.TSB_New_Folder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ARCHIVERBTN
        '
        Me.ARCHIVERBTN.Image = CType(resources.GetObject("ARCHIVERBTN.Image"), System.Drawing.Image)
        Me.ARCHIVERBTN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ARCHIVERBTN.Name = "ARCHIVERBTN"
        Me.ARCHIVERBTN.Size = New System.Drawing.Size(51, 51)
        Me.ARCHIVERBTN.Text = "Archive"
        Me.ARCHIVERBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Backup
        '
        Me.TSB_Backup.Image = CType(resources.GetObject("TSB_Backup.Image"), System.Drawing.Image)
        Me.TSB_Backup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Backup.Name = "TSB_Backup"
        Me.TSB_Backup.Size = New System.Drawing.Size(50, 51)
        Me.TSB_Backup.Text = "Backup"
        Me.TSB_Backup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_DorteMex
        '
        Me.TSB_DorteMex.Image = CType(resources.GetObject("TSB_DorteMex.Image"), System.Drawing.Image)
        Me.TSB_DorteMex.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_DorteMex.Name = "TSB_DorteMex"
        Me.TSB_DorteMex.ShowDropDownArrow = False
        Me.TSB_DorteMex.Size = New System.Drawing.Size(69, 51)
        Me.TSB_DorteMex.Text = "DorteMex"
        Me.TSB_DorteMex.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_File
        '
        Me.TSB_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewTextFileToolStripMenuItem, Me.NewWordFileToolStripMenuItem, Me.NewExcelFileToolStripMenuItem, Me.ToolStripSeparator3, Me.OpenToolStripMenuItem, Me.Rename_LVW, Me.DeleteToolStripMenuItem})
        Me.TSB_File.Image = CType(resources.GetObject("TSB_File.Image"), System.Drawing.Image)
        Me.TSB_File.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_File.Name = "TSB_File"
        Me.TSB_File.Size = New System.Drawing.Size(47, 51)
        Me.TSB_File.Text = "File..."
        Me.TSB_File.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSB_File.ToolTipText = "Create/Open New Documents..."
        '
        'NewTextFileToolStripMenuItem
        '
        Me.NewTextFileToolStripMenuItem.Name = "NewTextFileToolStripMenuItem"
        Me.NewTextFileToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.NewTextFileToolStripMenuItem.Text = "New Text File"
        '
        'NewWordFileToolStripMenuItem
        '
        Me.NewWordFileToolStripMenuItem.Name = "NewWordFileToolStripMenuItem"
        Me.NewWordFileToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.NewWordFileToolStripMenuItem.Text = "New Word Document"
        '
        'NewExcelFileToolStripMenuItem
        '
        Me.NewExcelFileToolStripMenuItem.Name = "NewExcelFileToolStripMenuItem"
        Me.NewExcelFileToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.NewExcelFileToolStripMenuItem.Text = "New Excel Spreadsheet"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(192, 6)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'Rename_LVW
        '
        Me.Rename_LVW.Name = "Rename_LVW"
        Me.Rename_LVW.Size = New System.Drawing.Size(195, 22)
        Me.Rename_LVW.Text = "Rename"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.AutoSize = False
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 54)
        '
        'TSB_Copy
        '
        Me.TSB_Copy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem, Me.CopyToLocation_LVW, Me.CopyToCDToolStripMenuItem})
        Me.TSB_Copy.Image = CType(resources.GetObject("TSB_Copy.Image"), System.Drawing.Image)
        Me.TSB_Copy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Copy.Name = "TSB_Copy"
        Me.TSB_Copy.Size = New System.Drawing.Size(51, 51)
        Me.TSB_Copy.Text = "Copy"
        Me.TSB_Copy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to Clipboard"
        '
        'CopyToLocation_LVW
        '
        Me.CopyToLocation_LVW.Name = "CopyToLocation_LVW"
        Me.CopyToLocation_LVW.Size = New System.Drawing.Size(171, 22)
        Me.CopyToLocation_LVW.Text = "Copy to Location"
        '
        'CopyToCDToolStripMenuItem
        '
        Me.CopyToCDToolStripMenuItem.Name = "CopyToCDToolStripMenuItem"
        Me.CopyToCDToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CopyToCDToolStripMenuItem.Text = "Copy to CD"
        '
        'TSB_Cut
        '
        Me.TSB_Cut.Image = CType(resources.GetObject("TSB_Cut.Image"), System.Drawing.Image)
        Me.TSB_Cut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Cut.Name = "TSB_Cut"
        Me.TSB_Cut.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Cut.Text = "Cut"
        Me.TSB_Cut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Paste
        '
        Me.TSB_Paste.Image = CType(resources.GetObject("TSB_Paste.Image"), System.Drawing.Image)
        Me.TSB_Paste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Paste.Name = "TSB_Paste"
        Me.TSB_Paste.Size = New System.Drawing.Size(39, 51)
        Me.TSB_Paste.Text = "Paste"
        Me.TSB_Paste.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.AutoSize = False
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 54)
        '
        'TSB_Sign
        '
        Me.TSB_Sign.Image = CType(resources.GetObject("TSB_Sign.Image"), System.Drawing.Image)
        Me.TSB_Sign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Sign.Name = "TSB_Sign"
        Me.TSB_Sign.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Sign.Text = "Sign"
        Me.TSB_Sign.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'PortalDropDown
        '
        Me.PortalDropDown.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClientUploadTSMI, Me.ClientDownloadTSMI, Me.NewExchangeToolStripMenuItem, Me.PublicTSMI, Me.PrivateTSMI, Me.GoToWebPortalToolStripMenuItem})
        Me.PortalDropDown.Enabled = False
        Me.PortalDropDown.Image = CType(resources.GetObject("PortalDropDown.Image"), System.Drawing.Image)
        Me.PortalDropDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PortalDropDown.Name = "PortalDropDown"
        Me.PortalDropDown.Size = New System.Drawing.Size(51, 51)
        Me.PortalDropDown.Text = "Portal"
        Me.PortalDropDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.PortalDropDown.Visible = False
        '
        'ClientUploadTSMI
        '
        Me.ClientUploadTSMI.Enabled = False
        Me.ClientUploadTSMI.Name = "ClientUploadTSMI"
        Me.ClientUploadTSMI.Size = New System.Drawing.Size(165, 22)
        Me.ClientUploadTSMI.Text = "Upload..."
        Me.ClientUploadTSMI.Visible = False
        '
        'ClientDownloadTSMI
        '
        Me.ClientDownloadTSMI.Enabled = False
        Me.ClientDownloadTSMI.Name = "ClientDownloadTSMI"
        Me.ClientDownloadTSMI.Size = New System.Drawing.Size(165, 22)
        Me.ClientDownloadTSMI.Text = "Download..."
        Me.ClientDownloadTSMI.Visible = False
        '
        'NewExchangeToolStripMenuItem
        '
        Me.NewExchangeToolStripMenuItem.Enabled = False
        Me.NewExchangeToolStripMenuItem.Name = "NewExchangeToolStripMenuItem"
        Me.NewExchangeToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.NewExchangeToolStripMenuItem.Text = "New Exchange..."
        Me.NewExchangeToolStripMenuItem.Visible = False
        '
        'PublicTSMI
        '
        Me.PublicTSMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PublicUploadTSMI, Me.PublicDownloadTSMI})
        Me.PublicTSMI.Enabled = False
        Me.PublicTSMI.Name = "PublicTSMI"
        Me.PublicTSMI.Size = New System.Drawing.Size(165, 22)
        Me.PublicTSMI.Text = "Public"
        Me.PublicTSMI.Visible = False
        '
        'PublicUploadTSMI
        '
        Me.PublicUploadTSMI.Name = "PublicUploadTSMI"
        Me.PublicUploadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PublicUploadTSMI.Text = "Upload..."
        '
        'PublicDownloadTSMI
        '
        Me.PublicDownloadTSMI.Name = "PublicDownloadTSMI"
        Me.PublicDownloadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PublicDownloadTSMI.Text = "Download..."
        '
        'PrivateTSMI
        '
        Me.PrivateTSMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrivateUploadTSMI, Me.PrivateDownloadTSMI})
        Me.PrivateTSMI.Enabled = False
        Me.PrivateTSMI.Name = "PrivateTSMI"
        Me.PrivateTSMI.Size = New System.Drawing.Size(165, 22)
        Me.PrivateTSMI.Text = "Private"
        Me.PrivateTSMI.Visible = False
        '
        'PrivateUploadTSMI
        '
        Me.PrivateUploadTSMI.Name = "PrivateUploadTSMI"
        Me.PrivateUploadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PrivateUploadTSMI.Text = "Upload..."
        '
        'PrivateDownloadTSMI
        '
        Me.PrivateDownloadTSMI.Name = "PrivateDownloadTSMI"
        Me.PrivateDownloadTSMI.Size = New System.Drawing.Size(137, 22)
        Me.PrivateDownloadTSMI.Text = "Download..."
        '
        'GoToWebPortalToolStripMenuItem
        '
        Me.GoToWebPortalToolStripMenuItem.Enabled = False
        Me.GoToWebPortalToolStripMenuItem.Name = "GoToWebPortalToolStripMenuItem"
        Me.GoToWebPortalToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.GoToWebPortalToolStripMenuItem.Text = "Go To Web Portal"
        Me.GoToWebPortalToolStripMenuItem.Visible = False
        '
        'TSB_Import
        '
        Me.TSB_Import.Image = CType(resources.GetObject("TSB_Import.Image"), System.Drawing.Image)
        Me.TSB_Import.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Import.Name = "TSB_Import"
        Me.TSB_Import.Size = New System.Drawing.Size(47, 51)
        Me.TSB_Import.Text = "Import"
        Me.TSB_Import.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Link_File
        '
        Me.TSB_Link_File.Image = CType(resources.GetObject("TSB_Link_File.Image"), System.Drawing.Image)
        Me.TSB_Link_File.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Link_File.Name = "TSB_Link_File"
        Me.TSB_Link_File.Size = New System.Drawing.Size(54, 51)
        Me.TSB_Link_File.Text = "Link File"
        Me.TSB_Link_File.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Scan
        '
        Me.TSB_Scan.Image = CType(resources.GetObject("TSB_Scan.Image"), System.Drawing.Image)
        Me.TSB_Scan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Scan.Name = "TSB_Scan"
        Me.TSB_Scan.ShowDropDownArrow = False
        Me.TSB_Scan.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Scan.Text = "Scan"
        Me.TSB_Scan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Email
        '
        Me.TSB_Email.Image = CType(resources.GetObject("TSB_Email.Image"), System.Drawing.Image)
        Me.TSB_Email.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Email.Name = "TSB_Email"
        Me.TSB_Email.Size = New System.Drawing.Size(45, 51)
        Me.TSB_Email.Text = "E-mail"
        Me.TSB_Email.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.AutoSize = False
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 54)
        '
        'TSB_Drag_Off
        '
        Me.TSB_Drag_Off.Image = CType(resources.GetObject("TSB_Drag_Off.Image"), System.Drawing.Image)
        Me.TSB_Drag_Off.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Drag_Off.Name = "TSB_Drag_Off"
        Me.TSB_Drag_Off.Size = New System.Drawing.Size(56, 51)
        Me.TSB_Drag_Off.Text = "Drag Off"
        Me.TSB_Drag_Off.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Drag_On
        '
        Me.TSB_Drag_On.Image = CType(resources.GetObject("TSB_Drag_On.Image"), System.Drawing.Image)
        Me.TSB_Drag_On.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Drag_On.Name = "TSB_Drag_On"
        Me.TSB_Drag_On.Size = New System.Drawing.Size(55, 51)
        Me.TSB_Drag_On.Text = "Drag On"
        Me.TSB_Drag_On.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSB_Drag_On.Visible = False
        '
        'TSB_Help
        '
        Me.TSB_Help.Image = CType(resources.GetObject("TSB_Help.Image"), System.Drawing.Image)
        Me.TSB_Help.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Help.Name = "TSB_Help"
        Me.TSB_Help.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Help.Text = "Help"
        Me.TSB_Help.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TSB_Exit
        '
        Me.TSB_Exit.Image = CType(resources.GetObject("TSB_Exit.Image"), System.Drawing.Image)
        Me.TSB_Exit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Exit.Name = "TSB_Exit"
        Me.TSB_Exit.Size = New System.Drawing.Size(36, 51)
        Me.TSB_Exit.Text = "Exit"
        Me.TSB_Exit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TSB_Exit.ToolTipText = "Exit Belritec Documents"
        '
        'MenuStrip2
        '
        Me.MenuStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SetupToolStripMenuItem, Me.DocumentsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip2.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip2.Name = "MenuStrip2"
        Me.MenuStrip2.Padding = New System.Windows.Forms.Padding(4, 1, 0, 1)
        Me.MenuStrip2.Size = New System.Drawing.Size(927, 24)
        Me.MenuStrip2.TabIndex = 3
        Me.MenuStrip2.Text = "MenuStrip2"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateManagerToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 22)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'UpdateManagerToolStripMenuItem
        '
        Me.UpdateManagerToolStripMenuItem.Name = "UpdateManagerToolStripMenuItem"
        Me.UpdateManagerToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.UpdateManagerToolStripMenuItem.Text = "&Update Manager"
        Me.UpdateManagerToolStripMenuItem.Visible = False
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionToolStripMenuItem, Me.SFPSetupOptionsToolStripMenuItem, Me.EmailToolStripMenuItem1, Me.CustomFoldersToolStripMenuItem, Me.ToolStripSeparator1, Me.NewCabinetF2ToolStripMenuItem, Me.NewDrawerF3ToolStripMenuItem, Me.NewFolderF4ToolStripMenuItem, Me.ToolStripSeparator13, Me.ViewWorkingCabinet, Me.ViewArchive, Me.ViewTabbed, Me.RefreshFullTreeToolStripMenuItem, Me.TabViewToolStripMenuItem})
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(49, 22)
        Me.SetupToolStripMenuItem.Text = "&Setup"
        '
        'OptionToolStripMenuItem
        '
        Me.OptionToolStripMenuItem.Name = "OptionToolStripMenuItem"
        Me.OptionToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.OptionToolStripMenuItem.Text = "&Options"
        '
        'SFPSetupOptionsToolStripMenuItem
        '
        Me.SFPSetupOptionsToolStripMenuItem.Name = "SFPSetupOptionsToolStripMenuItem"
        Me.SFPSetupOptionsToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.SFPSetupOptionsToolStripMenuItem.Text = "SFP Settings"
        '
        'EmailToolStripMenuItem1
        '
        Me.EmailToolStripMenuItem1.Enabled = False
        Me.EmailToolStripMenuItem1.Name = "EmailToolStripMenuItem1"
        Me.EmailToolStripMenuItem1.Size = New System.Drawing.Size(259, 22)
        Me.EmailToolStripMenuItem1.Text = "&Email"
        Me.EmailToolStripMenuItem1.Visible = False
        '
        'CustomFoldersToolStripMenuItem
        '
        Me.CustomFoldersToolStripMenuItem.Enabled = False
        Me.CustomFoldersToolStripMenuItem.Name = "CustomFoldersToolStripMenuItem"
        Me.CustomFoldersToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.CustomFoldersToolStripMenuItem.Text = "Custom Folders"
        Me.CustomFoldersToolStripMenuItem.ToolTipText = "Do you see this"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(256, 6)
        '
        'NewCabinetF2ToolStripMenuItem
        '
        Me.NewCabinetF2ToolStripMenuItem.Name = "NewCabinetF2ToolStripMenuItem"
        Me.NewCabinetF2ToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.NewCabinetF2ToolStripMenuItem.Text = "New &Cabinet     F2"
        '
        'NewDrawerF3ToolStripMenuItem
        '
        Me.NewDrawerF3ToolStripMenuItem.Name = "NewDrawerF3ToolStripMenuItem"
        Me.NewDrawerF3ToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.NewDrawerF3ToolStripMenuItem.Text = "New &Drawer      F3"
        '
        'NewFolderF4ToolStripMenuItem
        '
        Me.NewFolderF4ToolStripMenuItem.Name = "NewFolderF4ToolStripMenuItem"
        Me.NewFolderF4ToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.NewFolderF4ToolStripMenuItem.Text = "New &Folder       F4"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(256, 6)
        '
        'ViewWorkingCabinet
        '
        Me.ViewWorkingCabinet.CheckOnClick = True
        Me.ViewWorkingCabinet.Name = "ViewWorkingCabinet"
        Me.ViewWorkingCabinet.Size = New System.Drawing.Size(259, 22)
        Me.ViewWorkingCabinet.Text = "Working Cabinet View"
        Me.ViewWorkingCabinet.Visible = False
        '
        'ViewArchive
        '
        Me.ViewArchive.CheckOnClick = True
        Me.ViewArchive.Name = "ViewArchive"
        Me.ViewArchive.Size = New System.Drawing.Size(259, 22)
        Me.ViewArchive.Text = "Archive View"
        Me.ViewArchive.Visible = False
        '
        'ViewTabbed
        '
        Me.ViewTabbed.CheckOnClick = True
        Me.ViewTabbed.Name = "ViewTabbed"
        Me.ViewTabbed.Size = New System.Drawing.Size(259, 22)
        Me.ViewTabbed.Text = "Working Cabinet And Archive View"
        Me.ViewTabbed.Visible = False
        '
        'RefreshFullTreeToolStripMenuItem
        '
        Me.RefreshFullTreeToolStripMenuItem.Name = "RefreshFullTreeToolStripMenuItem"
        Me.RefreshFullTreeToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.RefreshFullTreeToolStripMenuItem.Text = "Refresh Full Tree"
        Me.RefreshFullTreeToolStripMenuItem.Visible = False
        '
        'TabViewToolStripMenuItem
        '
        Me.TabViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TVTabOnlyToolStripMenuItem, Me.TVHorizontalToolStripMenuItem, Me.TVVerticalToolStripMenuItem, Me.TVDocumentSearchToolStripMenuItem, Me.TVChangeTreeViewToolStripMenuItem})
        Me.TabViewToolStripMenuItem.Name = "TabViewToolStripMenuItem"
        Me.TabViewToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.TabViewToolStripMenuItem.Text = "Other Views"
        Me.TabViewToolStripMenuItem.Visible = False
        '
        'TVTabOnlyToolStripMenuItem
        '
        Me.TVTabOnlyToolStripMenuItem.Name = "TVTabOnlyToolStripMenuItem"
        Me.TVTabOnlyToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.TVTabOnlyToolStripMenuItem.Text = "Tab Only"
        '
        'TVHorizontalToolStripMenuItem
        '
        Me.TVHorizontalToolStripMenuItem.Name = "TVHorizontalToolStripMenuItem"
        Me.TVHorizontalToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.TVHorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'TVVerticalToolStripMenuItem
        '
        Me.TVVerticalToolStripMenuItem.Name = "TVVerticalToolStripMenuItem"
        Me.TVVerticalToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.TVVerticalToolStripMenuItem.Text = "Vertical"
        '
        'TVDocumentSearchToolStripMenuItem
        '
        Me.TVDocumentSearchToolStripMenuItem.Checked = True
        Me.TVDocumentSearchToolStripMenuItem.CheckOnClick = True
        Me.TVDocumentSearchToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TVDocumentSearchToolStripMenuItem.Name = "TVDocumentSearchToolStripMenuItem"
        Me.TVDocumentSearchToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.TVDocumentSearchToolStripMenuItem.Text = "Search Document Window"
        '
        'TVChangeTreeViewToolStripMenuItem
        '
        Me.TVChangeTreeViewToolStripMenuItem.Checked = True
        Me.TVChangeTreeViewToolStripMenuItem.CheckOnClick = True
        Me.TVChangeTreeViewToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TVChangeTreeViewToolStripMenuItem.Name = "TVChangeTreeViewToolStripMenuItem"
        Me.TVChangeTreeViewToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.TVChangeTreeViewToolStripMenuItem.Text = "Change Tree View Window"
        '
        'DocumentsToolStripMenuItem
        '
        Me.DocumentsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenDocumentToolStripMenuItem, Me.AddDocumentToolStripMenuItem, Me.ShareDocumentToolStripMenuItem, Me.RenameDocumentToolStripMenuItem, Me.DeleteDocumentToolStripMenuItem, Me.PasswordProtectionToolStripMenuItem})
        Me.DocumentsToolStripMenuItem.Name = "DocumentsToolStripMenuItem"
        Me.DocumentsToolStripMenuItem.Size = New System.Drawing.Size(80, 22)
        Me.DocumentsToolStripMenuItem.Text = "&Documents"
        '
        'OpenDocumentToolStripMenuItem
        '
        Me.OpenDocumentToolStripMenuItem.Name = "OpenDocumentToolStripMenuItem"
        Me.OpenDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.OpenDocumentToolStripMenuItem.Text = "&Open Document"
        '
        'AddDocumentToolStripMenuItem
        '
        Me.AddDocumentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportDocumentToolStripMenuItem, Me.LinkDocumentToolStripMenuItem, Me.ToolStripSeparator2, Me.ScanDocumentToolStripMenuItem, Me.UseDocumentFeederToolStripMenuItem})
        Me.AddDocumentToolStripMenuItem.Name = "AddDocumentToolStripMenuItem"
        Me.AddDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.AddDocumentToolStripMenuItem.Text = "&Add Document"
        '
        'ImportDocumentToolStripMenuItem
        '
        Me.ImportDocumentToolStripMenuItem.Name = "ImportDocumentToolStripMenuItem"
        Me.ImportDocumentToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ImportDocumentToolStripMenuItem.Text = "&Import Document..."
        '
        'LinkDocumentToolStripMenuItem
        '
        Me.LinkDocumentToolStripMenuItem.Name = "LinkDocumentToolStripMenuItem"
        Me.LinkDocumentToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.LinkDocumentToolStripMenuItem.Text = "&Link Document..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(196, 6)
        '
        'ScanDocumentToolStripMenuItem
        '
        Me.ScanDocumentToolStripMenuItem.Name = "ScanDocumentToolStripMenuItem"
        Me.ScanDocumentToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ScanDocumentToolStripMenuItem.Text = "Scan Document..."
        '
        'UseDocumentFeederToolStripMenuItem
        '
        Me.UseDocumentFeederToolStripMenuItem.Name = "UseDocumentFeederToolStripMenuItem"
        Me.UseDocumentFeederToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.UseDocumentFeederToolStripMenuItem.Text = "Use Document &Feeder..."
        Me.UseDocumentFeederToolStripMenuItem.Visible = False
        '
        'ShareDocumentToolStripMenuItem
        '
        Me.ShareDocumentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CoppyToAnotherLocationToolStripMenuItem, Me.AttachToEmailToolStripMenuItem, Me.UploadToPortalToolStripMenuItem})
        Me.ShareDocumentToolStripMenuItem.Name = "ShareDocumentToolStripMenuItem"
        Me.ShareDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ShareDocumentToolStripMenuItem.Text = "&Share Document"
        '
        'CoppyToAnotherLocationToolStripMenuItem
        '
        Me.CoppyToAnotherLocationToolStripMenuItem.Name = "CoppyToAnotherLocationToolStripMenuItem"
        Me.CoppyToAnotherLocationToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.CoppyToAnotherLocationToolStripMenuItem.Text = "&Copy To Location..."
        '
        'AttachToEmailToolStripMenuItem
        '
        Me.AttachToEmailToolStripMenuItem.Name = "AttachToEmailToolStripMenuItem"
        Me.AttachToEmailToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.AttachToEmailToolStripMenuItem.Text = "&Attach To Email"
        '
        'UploadToPortalToolStripMenuItem
        '
        Me.UploadToPortalToolStripMenuItem.Name = "UploadToPortalToolStripMenuItem"
        Me.UploadToPortalToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.UploadToPortalToolStripMenuItem.Text = "&Upload To Portal"
        '
        'RenameDocumentToolStripMenuItem
        '
        Me.RenameDocumentToolStripMenuItem.Name = "RenameDocumentToolStripMenuItem"
        Me.RenameDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.RenameDocumentToolStripMenuItem.Text = "&Rename Document..."
        '
        'DeleteDocumentToolStripMenuItem
        '
        Me.DeleteDocumentToolStripMenuItem.Name = "DeleteDocumentToolStripMenuItem"
        Me.DeleteDocumentToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DeleteDocumentToolStripMenuItem.Text = "&Delete Document"
        '
        'PasswordProtectionToolStripMenuItem
        '
        Me.PasswordProtectionToolStripMenuItem.Name = "PasswordProtectionToolStripMenuItem"
        Me.PasswordProtectionToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.PasswordProtectionToolStripMenuItem.Text = "&Password Protection"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpSystemF1ToolStripMenuItem, Me.VideoTutorialsToolStripMenuItem, Me.TestSfpFormToolStripMenuItem, Me.GetClientListToolStripMenuItem, Me.GetWebview2ToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpSystemF1ToolStripMenuItem
        '
        Me.HelpSystemF1ToolStripMenuItem.Name = "HelpSystemF1ToolStripMenuItem"
        Me.HelpSystemF1ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.HelpSystemF1ToolStripMenuItem.Text = "&Help System     F1"
        '
        'VideoTutorialsToolStripMenuItem
        '
        Me.VideoTutorialsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintingReturnsToDDMToolStripMenuItem})
        Me.VideoTutorialsToolStripMenuItem.Name = "VideoTutorialsToolStripMenuItem"
        Me.VideoTutorialsToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.VideoTutorialsToolStripMenuItem.Text = "&Video Tutorials"
        '
        'PrintingReturnsToDDMToolStripMenuItem
        '
        Me.PrintingReturnsToDDMToolStripMenuItem.Name = "PrintingReturnsToDDMToolStripMenuItem"
        Me.PrintingReturnsToDDMToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.PrintingReturnsToDDMToolStripMenuItem.Text = "&Printing Returns To DDM"
        '
        'TestSfpFormToolStripMenuItem
        '
        Me.TestSfpFormToolStripMenuItem.Enabled = False
        Me.TestSfpFormToolStripMenuItem.Name = "TestSfpFormToolStripMenuItem"
        Me.TestSfpFormToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.TestSfpFormToolStripMenuItem.Text = "SFP Login"
        Me.TestSfpFormToolStripMenuItem.Visible = False
        '
        'GetClientListToolStripMenuItem
        '
        Me.GetClientListToolStripMenuItem.Enabled = False
        Me.GetClientListToolStripMenuItem.Name = "GetClientListToolStripMenuItem"
        Me.GetClientListToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.GetClientListToolStripMenuItem.Text = "Get Client List"
        Me.GetClientListToolStripMenuItem.Visible = False
        '
        'GetWebview2ToolStripMenuItem
        '
        Me.GetWebview2ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetWebview2SSOToolStripMenuItem, Me.RefreshSSOCredentialsToolStripMenuItem})
        Me.GetWebview2ToolStripMenuItem.Name = "GetWebview2ToolStripMenuItem"
        Me.GetWebview2ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.GetWebview2ToolStripMenuItem.Text = "SSO Options"
        '
        'GetWebview2SSOToolStripMenuItem
        '
        Me.GetWebview2SSOToolStripMenuItem.Name = "GetWebview2SSOToolStripMenuItem"
        Me.GetWebview2SSOToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.GetWebview2SSOToolStripMenuItem.Text = "Get Webview2 (SSO)"
        '
        'RefreshSSOCredentialsToolStripMenuItem
        '
        Me.RefreshSSOCredentialsToolStripMenuItem.Name = "RefreshSSOCredentialsToolStripMenuItem"
        Me.RefreshSSOCredentialsToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RefreshSSOCredentialsToolStripMenuItem.Text = "Refresh SSO Credentials"
        '
        'FrmTopMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(927, 56)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "FrmTopMenu"
        Me.Text = "FrmTopMenu"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

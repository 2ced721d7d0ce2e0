Partial Class FrmTopMenu
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmailToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomFoldersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewCabinetF2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewDrawerF3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewFolderF4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewWorkingCabinet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewArchive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewTabbed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshFullTreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVTabOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVHorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVVerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVDocumentSearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVChangeTreeViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ScanDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseDocumentFeederToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShareDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoppyToAnotherLocationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttachToEmailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadToPortalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasswordProtectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpSystemF1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VideoTutorialsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintingReturnsToDDMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ARCHIVERBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewExchangeToolStripMenuItem As ToolStripMenuItem
End Class

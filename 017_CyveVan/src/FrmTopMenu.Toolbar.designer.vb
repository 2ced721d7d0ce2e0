Partial Class FrmTopMenu
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSB_New_Cabinet As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddClientBTN As ToolStripButton
    Friend WithEvents TSB_New_Drawer As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_New_Folder As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Backup As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_DorteMex As ToolStripDropDownButton
    Friend WithEvents TSB_File As ToolStripDropDownButton
    Friend WithEvents NewTextFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewWordFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewExcelFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Rename_LVW As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TSB_Copy As ToolStripSplitButton
    Friend WithEvents CopyToClipboardToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToLocation_LVW As ToolStripMenuItem
    Friend WithEvents CopyToCDToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TSB_Cut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Paste As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents TSB_Sign As ToolStripButton
    Friend WithEvents PortalDropDown As ToolStripDropDownButton
    Friend WithEvents ClientUploadTSMI As ToolStripMenuItem
    Friend WithEvents ClientDownloadTSMI As ToolStripMenuItem
    Friend WithEvents PublicTSMI As ToolStripMenuItem
    Friend WithEvents PublicUploadTSMI As ToolStripMenuItem
    Friend WithEvents PublicDownloadTSMI As ToolStripMenuItem
    Friend WithEvents PrivateTSMI As ToolStripMenuItem
    Friend WithEvents PrivateUploadTSMI As ToolStripMenuItem
    Friend WithEvents PrivateDownloadTSMI As ToolStripMenuItem
    Friend WithEvents GoToWebPortalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TSB_Import As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Link_File As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Scan As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSB_Email As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_Drag_Off As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Drag_On As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Help As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Exit As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip2 As System.Windows.Forms.MenuStrip
End Class

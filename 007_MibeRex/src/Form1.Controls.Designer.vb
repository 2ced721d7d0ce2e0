Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Calendar1 As System.Windows.Forms.Calendar.Calendar
    Friend WithEvents MonthView1 As System.Windows.Forms.Calendar.MonthView
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GrpViewOptions As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStripViewOpt As System.Windows.Forms.ToolStrip
    Friend WithEvents DailyViewTS As System.Windows.Forms.ToolStripButton
    Friend WithEvents WeeklyViewTS As System.Windows.Forms.ToolStripButton
    Friend WithEvents MonthlyViewTS As System.Windows.Forms.ToolStripButton
    Friend WithEvents PreparerView As System.Windows.Forms.ToolStripButton
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PrepsLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents CollapseBTN As System.Windows.Forms.Button
    Friend WithEvents SelectedPrepCMB As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrepLB As System.Windows.Forms.Label
    Friend WithEvents lblPrepCMB As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents NewApptBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents SearchBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReportsBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExportBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents SetupBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents PushPullBTN As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PullApptsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendApptsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveImportedBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchBTN As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents GenerateBatchAppointmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoBatchGeneratedAppointmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents CheckBoxAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents FileWatcherPauseBW As System.ComponentModel.BackgroundWorker
    Friend WithEvents ItemToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TopDTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPPanel As System.Windows.Forms.Panel
    Friend WithEvents ShutdownWorker As System.ComponentModel.BackgroundWorker
End Class

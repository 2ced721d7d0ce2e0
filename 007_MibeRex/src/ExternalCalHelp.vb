''' <summary>
''' A help dialog that takes its caption from Messages.HelpTitle when it loads, and opens the
''' matching HelpScreenUrl location through Help.ShowHelp, with this form as parent, when one of its
''' three links is clicked. The constructor converts the given window handle back into its
''' FrmExternalAppts form and keeps it in mainWindow. The exit button closes the dialog.
''' </summary>
Public Class ExternalCalHelp

    Private mainWindow As FrmExternalAppts

    Public Sub New(ByVal handle As IntPtr)
        Me.InitializeComponent()
        Me.mainWindow = CType(Control.FromHandle(handle), FrmExternalAppts)
    End Sub
    Private Sub ExternalCalHelp_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = CStr(Messages.HelpTitle())
    End Sub

    Private Sub KnowledgeBase_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles KnowledgeBase.LinkClicked
        Help.ShowHelp(Me, HelpScreenUrl.KnowledgeBase())
    End Sub

    Private Sub SoftwareManual_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SoftwareManual.LinkClicked
        Help.ShowHelp(Me, HelpScreenUrl.SoftwareManual())
    End Sub


    Private Sub SoftwareSupport_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SoftwareSupport.LinkClicked
        Help.ShowHelp(Me, CStr(HelpScreenUrl.SoftwareSupport()))
    End Sub

    Private Sub Exit_Btn_Click(sender As Object, e As EventArgs) Handles Exit_Btn.Click
        Me.Close()
    End Sub
End Class

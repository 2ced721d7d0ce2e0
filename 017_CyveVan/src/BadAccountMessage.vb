''' <summary>
''' Dialog that shows the account number passed to its constructor; clicking the link starts its
''' text as a process, and OK closes it.
''' </summary>
Public Class BadAccountMessage
    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

    Private Sub SFPLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SFPLink.LinkClicked
        System.Diagnostics.Process.Start(Me.SFPLink.Text)
    End Sub

    Sub New(acctNumber As String)
        InitializeComponent()
        Me.ACCTLBL.Text = acctNumber
    End Sub
End Class

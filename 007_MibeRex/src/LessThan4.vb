''' <summary>
''' Dialog form: its link opens a download page through the default web handler, and OK just closes
''' the form.
''' </summary>
Public Class LessThan4

    Private Sub DownloadLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles DownloadLink.LinkClicked
        System.Diagnostics.Process.Start("http://www.microsoft.com/en-us/download/details.aspx?id=30653")
    End Sub

    Private Sub OKBTN_Click(sender As Object, e As EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

End Class

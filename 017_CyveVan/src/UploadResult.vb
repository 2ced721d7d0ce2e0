''' <summary>
''' Fills a results form from an UploadData: the success text, one list row per exception entry with
''' its status, the upload location and a free-of-total space line. The name column is auto-sized
''' but kept at least 300 pixels wide. The space warning is hidden above 10 percent available and
''' turned red below 5; clicking the link opens its built address, and OK closes the form.
''' </summary>
Public Class UploadResult
    Public Sub New(ByVal ud As UploadData)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpLoadResultLBL.Text = ud.Success

        For Each f As FileExceptionList In ud.FilesExceptionList
            UploadedFilesLVW.Items.Add(New ListViewItem({f.FileName, f.FileIStatus}))
        Next
        UploadedFilesLVW.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        If UploadedFilesLVW.Columns.Item(0).Width < 300 Then
            UploadedFilesLVW.Columns.Item(0).Width = 300
        End If
        LocationLBL.Text = ud.UploadedTo
        SizeLBL.Text = ud.FreeSpace & " of " & ud.TotalSpace & " available."
        LoginLink.Text = "http://" & ud.Domain.Trim & ".fileportal.example"
        If ud.PercentAvailable > 10 Then
            SpaceWarningLBL.Visible = False
        ElseIf ud.PercentAvailable < 5 Then
            SpaceWarningLBL.ForeColor = Color.Red
        End If
    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.Close()
    End Sub

    Private Sub LoginLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LoginLink.LinkClicked
        System.Diagnostics.Process.Start(LoginLink.Text)
    End Sub
End Class

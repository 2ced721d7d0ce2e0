<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LessThan4
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DownloadLink = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'OKBTN
        '
        Me.OKBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKBTN.Location = New System.Drawing.Point(157, 75)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 0
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(350, 40)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Push/pull to Outlook.com requires .Net Framework 4.5, which is not currently inst" &
    "alled on this machine.  Please click the link below to download and install .Net " &
    "Framework 4.5."
        '
        'DownloadLink
        '
        Me.DownloadLink.AutoSize = True
        Me.DownloadLink.Location = New System.Drawing.Point(12, 59)
        Me.DownloadLink.Name = "DownloadLink"
        Me.DownloadLink.Size = New System.Drawing.Size(122, 13)
        Me.DownloadLink.TabIndex = 2
        Me.DownloadLink.TabStop = True
        Me.DownloadLink.Text = "Microsoft Download Site"
        '
        'LessThan4
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.OKBTN
        Me.ClientSize = New System.Drawing.Size(374, 110)
        Me.Controls.Add(Me.DownloadLink)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.OKBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LessThan4"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Install .Net 4.5"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DownloadLink As System.Windows.Forms.LinkLabel
End Class

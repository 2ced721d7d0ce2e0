<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnvPtchM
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
        Me.UpdateBtn = New System.Windows.Forms.Button()
        Me.ExitBtn = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TitleLbl = New System.Windows.Forms.Label()
        Me.UpdatesNeededLbl = New System.Windows.Forms.Label()
        Me.InstallBtn = New System.Windows.Forms.Button()
        Me.StatusLbl = New System.Windows.Forms.Label()
        Me.TopStatusLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'UpdateBtn
        '
        Me.UpdateBtn.Enabled = False
        Me.UpdateBtn.Location = New System.Drawing.Point(301, 164)
        Me.UpdateBtn.Name = "UpdateBtn"
        Me.UpdateBtn.Size = New System.Drawing.Size(75, 23)
        Me.UpdateBtn.TabIndex = 0
        Me.UpdateBtn.Text = "Get Updates"
        Me.UpdateBtn.UseVisualStyleBackColor = True
        '
        'ExitBtn
        '
        Me.ExitBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitBtn.Location = New System.Drawing.Point(382, 164)
        Me.ExitBtn.Name = "ExitBtn"
        Me.ExitBtn.Size = New System.Drawing.Size(75, 23)
        Me.ExitBtn.TabIndex = 1
        Me.ExitBtn.Text = "Exit"
        Me.ExitBtn.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 105)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(445, 23)
        Me.ProgressBar1.TabIndex = 2
        '
        'TitleLbl
        '
        Me.TitleLbl.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.TitleLbl.Location = New System.Drawing.Point(-2, -3)
        Me.TitleLbl.Name = "TitleLbl"
        Me.TitleLbl.Size = New System.Drawing.Size(475, 49)
        Me.TitleLbl.TabIndex = 3
        Me.TitleLbl.Text = "This Program Updates"
        Me.TitleLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UpdatesNeededLbl
        '
        Me.UpdatesNeededLbl.Location = New System.Drawing.Point(-2, 46)
        Me.UpdatesNeededLbl.Name = "UpdatesNeededLbl"
        Me.UpdatesNeededLbl.Size = New System.Drawing.Size(475, 42)
        Me.UpdatesNeededLbl.TabIndex = 4
        Me.UpdatesNeededLbl.Text = "Checking for updates..."
        Me.UpdatesNeededLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'InstallBtn
        '
        Me.InstallBtn.Location = New System.Drawing.Point(220, 165)
        Me.InstallBtn.Name = "InstallBtn"
        Me.InstallBtn.Size = New System.Drawing.Size(75, 23)
        Me.InstallBtn.TabIndex = 5
        Me.InstallBtn.Text = "Install"
        Me.InstallBtn.UseVisualStyleBackColor = True
        Me.InstallBtn.Visible = False
        '
        'StatusLbl
        '
        Me.StatusLbl.AutoSize = True
        Me.StatusLbl.Location = New System.Drawing.Point(12, 131)
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Size = New System.Drawing.Size(0, 13)
        Me.StatusLbl.TabIndex = 6
        '
        'TopStatusLbl
        '
        Me.TopStatusLbl.AutoSize = True
        Me.TopStatusLbl.Location = New System.Drawing.Point(12, 89)
        Me.TopStatusLbl.Name = "TopStatusLbl"
        Me.TopStatusLbl.Size = New System.Drawing.Size(0, 13)
        Me.TopStatusLbl.TabIndex = 7
        '
        'UnvPtchM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitBtn
        Me.ClientSize = New System.Drawing.Size(470, 200)
        Me.Controls.Add(Me.TopStatusLbl)
        Me.Controls.Add(Me.StatusLbl)
        Me.Controls.Add(Me.InstallBtn)
        Me.Controls.Add(Me.UpdatesNeededLbl)
        Me.Controls.Add(Me.TitleLbl)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ExitBtn)
        Me.Controls.Add(Me.UpdateBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "UnvPtchM"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Patch Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UpdateBtn As System.Windows.Forms.Button
    Friend WithEvents ExitBtn As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TitleLbl As System.Windows.Forms.Label
    Friend WithEvents UpdatesNeededLbl As System.Windows.Forms.Label
    Friend WithEvents InstallBtn As System.Windows.Forms.Button
    Friend WithEvents StatusLbl As System.Windows.Forms.Label
    Friend WithEvents TopStatusLbl As System.Windows.Forms.Label

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailSetup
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
        Me.CommonSMTPCMB = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ServerTXT = New System.Windows.Forms.TextBox
        Me.PortTXT = New System.Windows.Forms.TextBox
        Me.UsernameTXT = New System.Windows.Forms.TextBox
        Me.PasswordTXT = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.SaveBTN = New System.Windows.Forms.Button
        Me.CancelBTN = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.FromNameTXT = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CommonSMTPCMB
        '
        Me.CommonSMTPCMB.FormattingEnabled = True
        Me.CommonSMTPCMB.Items.AddRange(New Object() {"Yahoo!", "Gmail", "1040.com", "me.com"})
        Me.CommonSMTPCMB.Location = New System.Drawing.Point(98, 6)
        Me.CommonSMTPCMB.Name = "CommonSMTPCMB"
        Me.CommonSMTPCMB.Size = New System.Drawing.Size(137, 21)
        Me.CommonSMTPCMB.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Server"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Port"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Email Address"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Password"
        '
        'ServerTXT
        '
        Me.ServerTXT.Location = New System.Drawing.Point(98, 33)
        Me.ServerTXT.Name = "ServerTXT"
        Me.ServerTXT.Size = New System.Drawing.Size(137, 20)
        Me.ServerTXT.TabIndex = 6
        '
        'PortTXT
        '
        Me.PortTXT.Location = New System.Drawing.Point(98, 59)
        Me.PortTXT.Name = "PortTXT"
        Me.PortTXT.Size = New System.Drawing.Size(137, 20)
        Me.PortTXT.TabIndex = 7
        '
        'UsernameTXT
        '
        Me.UsernameTXT.Location = New System.Drawing.Point(98, 84)
        Me.UsernameTXT.Name = "UsernameTXT"
        Me.UsernameTXT.Size = New System.Drawing.Size(137, 20)
        Me.UsernameTXT.TabIndex = 8
        '
        'PasswordTXT
        '
        Me.PasswordTXT.Location = New System.Drawing.Point(98, 110)
        Me.PasswordTXT.Name = "PasswordTXT"
        Me.PasswordTXT.Size = New System.Drawing.Size(137, 20)
        Me.PasswordTXT.TabIndex = 9
        Me.PasswordTXT.UseSystemPasswordChar = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Common SMTP:"
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(79, 161)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 12
        Me.SaveBTN.Text = "&Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(160, 161)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 13
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 138)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "From Name"
        '
        'FromNameTXT
        '
        Me.FromNameTXT.Location = New System.Drawing.Point(98, 135)
        Me.FromNameTXT.Name = "FromNameTXT"
        Me.FromNameTXT.Size = New System.Drawing.Size(137, 20)
        Me.FromNameTXT.TabIndex = 11
        '
        'EmailSetup
        '
        Me.AcceptButton = Me.SaveBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(250, 193)
        Me.Controls.Add(Me.FromNameTXT)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.SaveBTN)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PasswordTXT)
        Me.Controls.Add(Me.UsernameTXT)
        Me.Controls.Add(Me.PortTXT)
        Me.Controls.Add(Me.ServerTXT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CommonSMTPCMB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Email Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CommonSMTPCMB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ServerTXT As System.Windows.Forms.TextBox
    Friend WithEvents PortTXT As System.Windows.Forms.TextBox
    Friend WithEvents UsernameTXT As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FromNameTXT As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEmailNotification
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
        Me.radioButtonUploadEmailNo = New System.Windows.Forms.RadioButton()
        Me.radioButtonUploadEmailYes = New System.Windows.Forms.RadioButton()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'radioButtonUploadEmailNo
        '
        Me.radioButtonUploadEmailNo.AutoSize = True
        Me.radioButtonUploadEmailNo.Location = New System.Drawing.Point(84, 186)
        Me.radioButtonUploadEmailNo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.radioButtonUploadEmailNo.Name = "radioButtonUploadEmailNo"
        Me.radioButtonUploadEmailNo.Size = New System.Drawing.Size(393, 24)
        Me.radioButtonUploadEmailNo.TabIndex = 74
        Me.radioButtonUploadEmailNo.TabStop = True
        Me.radioButtonUploadEmailNo.Text = "Do not send email notification to client on file upload"
        Me.radioButtonUploadEmailNo.UseVisualStyleBackColor = True
        '
        'radioButtonUploadEmailYes
        '
        Me.radioButtonUploadEmailYes.AutoSize = True
        Me.radioButtonUploadEmailYes.Location = New System.Drawing.Point(84, 135)
        Me.radioButtonUploadEmailYes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.radioButtonUploadEmailYes.Name = "radioButtonUploadEmailYes"
        Me.radioButtonUploadEmailYes.Size = New System.Drawing.Size(335, 24)
        Me.radioButtonUploadEmailYes.TabIndex = 75
        Me.radioButtonUploadEmailYes.TabStop = True
        Me.radioButtonUploadEmailYes.Text = "Always send email notification on file upload"
        Me.radioButtonUploadEmailYes.UseVisualStyleBackColor = True
        '
        'label11
        '
        Me.label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label11.Location = New System.Drawing.Point(18, 35)
        Me.label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(1164, 31)
        Me.label11.TabIndex = 76
        Me.label11.Text = "Notifications"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(39, 86)
        Me.label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(350, 13)
        Me.label1.TabIndex = 77
        Me.label1.Text = "Send email notification on file upload from ZendaTors"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonSave)
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 268)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(734, 60)
        Me.Panel1.TabIndex = 78
        '
        'ButtonSave
        '
        Me.ButtonSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSave.Location = New System.Drawing.Point(470, 0)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(132, 60)
        Me.ButtonSave.TabIndex = 1
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonCancel.Location = New System.Drawing.Point(602, 0)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(132, 60)
        Me.ButtonCancel.TabIndex = 0
        Me.ButtonCancel.Text = "Exit"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'FrmEmailNotification
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(734, 328)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.radioButtonUploadEmailYes)
        Me.Controls.Add(Me.radioButtonUploadEmailNo)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmEmailNotification"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Email Notification"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents radioButtonUploadEmailNo As System.Windows.Forms.RadioButton
    Private WithEvents radioButtonUploadEmailYes As System.Windows.Forms.RadioButton
    Private WithEvents label11 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonSave As Button

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailControl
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
        Me.SendBTN = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToTXT = New System.Windows.Forms.TextBox()
        Me.SubjectTXT = New System.Windows.Forms.TextBox()
        Me.BodyTXT = New System.Windows.Forms.RichTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SendBTN
        '
        Me.SendBTN.Location = New System.Drawing.Point(3, 3)
        Me.SendBTN.Name = "SendBTN"
        Me.SendBTN.Size = New System.Drawing.Size(75, 23)
        Me.SendBTN.TabIndex = 4
        Me.SendBTN.Text = "&Send"
        Me.SendBTN.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(84, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "To:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(84, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Subject:"
        '
        'ToTXT
        '
        Me.ToTXT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ToTXT.Location = New System.Drawing.Point(154, 5)
        Me.ToTXT.Name = "ToTXT"
        Me.ToTXT.Size = New System.Drawing.Size(361, 20)
        Me.ToTXT.TabIndex = 1
        '
        'SubjectTXT
        '
        Me.SubjectTXT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SubjectTXT.Location = New System.Drawing.Point(154, 27)
        Me.SubjectTXT.Name = "SubjectTXT"
        Me.SubjectTXT.Size = New System.Drawing.Size(361, 20)
        Me.SubjectTXT.TabIndex = 2
        '
        'BodyTXT
        '
        Me.BodyTXT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BodyTXT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyTXT.Location = New System.Drawing.Point(0, 60)
        Me.BodyTXT.Name = "BodyTXT"
        Me.BodyTXT.Size = New System.Drawing.Size(604, 393)
        Me.BodyTXT.TabIndex = 5
        Me.BodyTXT.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SendBTN)
        Me.Panel1.Controls.Add(Me.SubjectTXT)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ToTXT)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(604, 60)
        Me.Panel1.TabIndex = 6
        '
        'EmailControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 453)
        Me.Controls.Add(Me.BodyTXT)
        Me.Controls.Add(Me.Panel1)
        Me.MinimizeBox = False
        Me.Name = "EmailControl"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Belritec Email"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SendBTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToTXT As System.Windows.Forms.TextBox
    Friend WithEvents SubjectTXT As System.Windows.Forms.TextBox
    Friend WithEvents BodyTXT As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class

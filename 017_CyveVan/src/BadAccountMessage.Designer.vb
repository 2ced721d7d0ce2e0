<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BadAccountMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BadAccountMessage))
        Me.OKBTN = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ACCTLBL = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SFPLink = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'OKBTN
        '
        Me.OKBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKBTN.Location = New System.Drawing.Point(124, 130)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 0
        Me.OKBTN.Text = "&OK"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Unable to find portal for account number: "
        '
        'ACCTLBL
        '
        Me.ACCTLBL.AutoSize = True
        Me.ACCTLBL.Location = New System.Drawing.Point(221, 9)
        Me.ACCTLBL.Name = "ACCTLBL"
        Me.ACCTLBL.Size = New System.Drawing.Size(37, 13)
        Me.ACCTLBL.TabIndex = 2
        Me.ACCTLBL.Text = "78730"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(278, 41)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "If you have already set up a portal please verify your account number is entered " &
    "correctly in the DDM Setup>Options screen."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "To set up a new portal please go to: "
        '
        'SFPLink
        '
        Me.SFPLink.AutoSize = True
        Me.SFPLink.Location = New System.Drawing.Point(183, 81)
        Me.SFPLink.Name = "SFPLink"
        Me.SFPLink.Size = New System.Drawing.Size(121, 13)
        Me.SFPLink.TabIndex = 5
        Me.SFPLink.TabStop = True
        Me.SFPLink.Text = "http://portal.example"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(164, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "and follow on screen instructions."
        '
        'BadAccountMessage
        '
        Me.AcceptButton = Me.OKBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKBTN
        Me.ClientSize = New System.Drawing.Size(325, 156)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SFPLink)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ACCTLBL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.OKBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BadAccountMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Account Error"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OKBTN As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents ACCTLBL As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents SFPLink As LinkLabel
    Friend WithEvents Label4 As Label
End Class

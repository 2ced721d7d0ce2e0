<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupOverwrite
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
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupOverwrite))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.YesBTN = New System.Windows.Forms.Button()
        Me.YesToAllBTN = New System.Windows.Forms.Button()
        Me.NoBTN = New System.Windows.Forms.Button()
        Me.NoToAllBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(318, 66)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "The file - C:\Drakeddm\A\Doe, Jane(1234)\Tax\2011\Filetooverwrite.pdf - already ex" & _
    "ists would you like to overwrite it?"
        '
        'YesBTN
        '
        Me.YesBTN.Location = New System.Drawing.Point(12, 78)
        Me.YesBTN.Name = "YesBTN"
        Me.YesBTN.Size = New System.Drawing.Size(75, 23)
        Me.YesBTN.TabIndex = 1
        Me.YesBTN.Text = "&Yes"
        Me.YesBTN.UseVisualStyleBackColor = True
        '
        'YesToAllBTN
        '
        Me.YesToAllBTN.Location = New System.Drawing.Point(93, 78)
        Me.YesToAllBTN.Name = "YesToAllBTN"
        Me.YesToAllBTN.Size = New System.Drawing.Size(75, 23)
        Me.YesToAllBTN.TabIndex = 2
        Me.YesToAllBTN.Text = "Yes to &All"
        Me.YesToAllBTN.UseVisualStyleBackColor = True
        '
        'NoBTN
        '
        Me.NoBTN.Location = New System.Drawing.Point(174, 78)
        Me.NoBTN.Name = "NoBTN"
        Me.NoBTN.Size = New System.Drawing.Size(75, 23)
        Me.NoBTN.TabIndex = 3
        Me.NoBTN.Text = "&No"
        Me.NoBTN.UseVisualStyleBackColor = True
        '
        'NoToAllBTN
        '
        Me.NoToAllBTN.Location = New System.Drawing.Point(255, 78)
        Me.NoToAllBTN.Name = "NoToAllBTN"
        Me.NoToAllBTN.Size = New System.Drawing.Size(75, 23)
        Me.NoToAllBTN.TabIndex = 4
        Me.NoToAllBTN.Text = "No to A&ll"
        Me.NoToAllBTN.UseVisualStyleBackColor = True
        '
        'BackupOverwrite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 113)
        Me.ControlBox = False
        Me.Controls.Add(Me.NoToAllBTN)
        Me.Controls.Add(Me.NoBTN)
        Me.Controls.Add(Me.YesToAllBTN)
        Me.Controls.Add(Me.YesBTN)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackupOverwrite"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Overwite?"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents YesBTN As Button
    Friend WithEvents YesToAllBTN As Button
    Friend WithEvents NoBTN As Button
    Friend WithEvents NoToAllBTN As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanUnhandledExceptionBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanUnhandledExceptionBox))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ExMessageLBL = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ExStackTrace = New System.Windows.Forms.Label()
        Me.ExInnerExceptionLBL = New System.Windows.Forms.Label()
        Me.ExitBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(253, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "MibeRex has encountered an error:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Error: "
        '
        'ExMessageLBL
        '
        Me.ExMessageLBL.AutoSize = True
        Me.ExMessageLBL.Location = New System.Drawing.Point(49, 31)
        Me.ExMessageLBL.Name = "ExMessageLBL"
        Me.ExMessageLBL.Size = New System.Drawing.Size(33, 13)
        Me.ExMessageLBL.TabIndex = 2
        Me.ExMessageLBL.Text = "None"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 53)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Inner Exception:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 111)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(111, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Stack Information:"
        '
        'ExStackTrace
        '
        Me.ExStackTrace.Location = New System.Drawing.Point(12, 124)
        Me.ExStackTrace.Name = "ExStackTrace"
        Me.ExStackTrace.Size = New System.Drawing.Size(496, 77)
        Me.ExStackTrace.TabIndex = 5
        Me.ExStackTrace.Text = "None"
        '
        'ExInnerExceptionLBL
        '
        Me.ExInnerExceptionLBL.Location = New System.Drawing.Point(12, 66)
        Me.ExInnerExceptionLBL.Name = "ExInnerExceptionLBL"
        Me.ExInnerExceptionLBL.Size = New System.Drawing.Size(496, 45)
        Me.ExInnerExceptionLBL.TabIndex = 6
        Me.ExInnerExceptionLBL.Text = "None"
        '
        'ExitBTN
        '
        Me.ExitBTN.Location = New System.Drawing.Point(225, 204)
        Me.ExitBTN.Name = "ExitBTN"
        Me.ExitBTN.Size = New System.Drawing.Size(75, 23)
        Me.ExitBTN.TabIndex = 7
        Me.ExitBTN.Text = "E&xit"
        Me.ExitBTN.UseVisualStyleBackColor = True
        '
        'CleanUnhandledExceptionBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(520, 232)
        Me.Controls.Add(Me.ExitBTN)
        Me.Controls.Add(Me.ExInnerExceptionLBL)
        Me.Controls.Add(Me.ExStackTrace)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ExMessageLBL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CleanUnhandledExceptionBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MibeRex Error"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ExMessageLBL As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ExStackTrace As System.Windows.Forms.Label
    Friend WithEvents ExInnerExceptionLBL As System.Windows.Forms.Label
    Friend WithEvents ExitBTN As System.Windows.Forms.Button
End Class

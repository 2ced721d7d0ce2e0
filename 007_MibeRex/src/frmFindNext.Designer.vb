<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindNext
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.rbTimeSlot5 = New System.Windows.Forms.RadioButton()
        Me.rbTimeSlot4 = New System.Windows.Forms.RadioButton()
        Me.rbTimeSlot3 = New System.Windows.Forms.RadioButton()
        Me.rbTimeSlot2 = New System.Windows.Forms.RadioButton()
        Me.rbTimeSlot1 = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnPrev)
        Me.GroupBox1.Controls.Add(Me.btnNext)
        Me.GroupBox1.Controls.Add(Me.rbTimeSlot5)
        Me.GroupBox1.Controls.Add(Me.rbTimeSlot4)
        Me.GroupBox1.Controls.Add(Me.rbTimeSlot3)
        Me.GroupBox1.Controls.Add(Me.rbTimeSlot2)
        Me.GroupBox1.Controls.Add(Me.rbTimeSlot1)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 213)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select A Time Slot"
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(275, 175)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(30, 31)
        Me.btnPrev.TabIndex = 6
        Me.btnPrev.Text = "<"
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(275, 142)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(30, 31)
        Me.btnNext.TabIndex = 5
        Me.btnNext.Text = ">"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'rbTimeSlot5
        '
        Me.rbTimeSlot5.AutoSize = True
        Me.rbTimeSlot5.Location = New System.Drawing.Point(7, 187)
        Me.rbTimeSlot5.Name = "rbTimeSlot5"
        Me.rbTimeSlot5.Size = New System.Drawing.Size(242, 19)
        Me.rbTimeSlot5.TabIndex = 4
        Me.rbTimeSlot5.TabStop = True
        Me.rbTimeSlot5.Text = "09/20/2014 From 10:00 AM to 10:30 AM"
        Me.rbTimeSlot5.UseVisualStyleBackColor = True
        '
        'rbTimeSlot4
        '
        Me.rbTimeSlot4.AutoSize = True
        Me.rbTimeSlot4.Location = New System.Drawing.Point(7, 148)
        Me.rbTimeSlot4.Name = "rbTimeSlot4"
        Me.rbTimeSlot4.Size = New System.Drawing.Size(242, 19)
        Me.rbTimeSlot4.TabIndex = 3
        Me.rbTimeSlot4.TabStop = True
        Me.rbTimeSlot4.Text = "09/20/2014 From 10:00 AM to 10:30 AM"
        Me.rbTimeSlot4.UseVisualStyleBackColor = True
        '
        'rbTimeSlot3
        '
        Me.rbTimeSlot3.AutoSize = True
        Me.rbTimeSlot3.Location = New System.Drawing.Point(7, 111)
        Me.rbTimeSlot3.Name = "rbTimeSlot3"
        Me.rbTimeSlot3.Size = New System.Drawing.Size(242, 19)
        Me.rbTimeSlot3.TabIndex = 2
        Me.rbTimeSlot3.TabStop = True
        Me.rbTimeSlot3.Text = "09/20/2014 From 10:00 AM to 10:30 AM"
        Me.rbTimeSlot3.UseVisualStyleBackColor = True
        '
        'rbTimeSlot2
        '
        Me.rbTimeSlot2.AutoSize = True
        Me.rbTimeSlot2.Location = New System.Drawing.Point(7, 72)
        Me.rbTimeSlot2.Name = "rbTimeSlot2"
        Me.rbTimeSlot2.Size = New System.Drawing.Size(242, 19)
        Me.rbTimeSlot2.TabIndex = 1
        Me.rbTimeSlot2.TabStop = True
        Me.rbTimeSlot2.Text = "09/20/2014 From 10:00 AM to 10:30 AM"
        Me.rbTimeSlot2.UseVisualStyleBackColor = True
        '
        'rbTimeSlot1
        '
        Me.rbTimeSlot1.AutoSize = True
        Me.rbTimeSlot1.Location = New System.Drawing.Point(7, 33)
        Me.rbTimeSlot1.Name = "rbTimeSlot1"
        Me.rbTimeSlot1.Size = New System.Drawing.Size(242, 19)
        Me.rbTimeSlot1.TabIndex = 0
        Me.rbTimeSlot1.TabStop = True
        Me.rbTimeSlot1.Text = "09/20/2014 From 10:00 AM to 10:30 AM"
        Me.rbTimeSlot1.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(32, 236)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(103, 27)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(217, 236)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 27)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmFindNext
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(348, 275)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFindNext"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Next Available Time Slots"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTimeSlot5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTimeSlot4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTimeSlot3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTimeSlot2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbTimeSlot1 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
End Class

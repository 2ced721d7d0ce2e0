<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecurrenceScreenVerify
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
        Me.CancelBTN = New System.Windows.Forms.Button
        Me.OKBTN = New System.Windows.Forms.Button
        Me.lvQuickView = New System.Windows.Forms.ListView
        Me.lblVerifyRecur = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(380, 310)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 7
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'OKBTN
        '
        Me.OKBTN.Location = New System.Drawing.Point(299, 310)
        Me.OKBTN.Name = "OKBTN"
        Me.OKBTN.Size = New System.Drawing.Size(75, 23)
        Me.OKBTN.TabIndex = 6
        Me.OKBTN.Text = "&Save"
        Me.OKBTN.UseVisualStyleBackColor = True
        '
        'lvQuickView
        '
        Me.lvQuickView.FullRowSelect = True
        Me.lvQuickView.GridLines = True
        Me.lvQuickView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvQuickView.LabelEdit = True
        Me.lvQuickView.Location = New System.Drawing.Point(0, 54)
        Me.lvQuickView.MultiSelect = False
        Me.lvQuickView.Name = "lvQuickView"
        Me.lvQuickView.Size = New System.Drawing.Size(467, 250)
        Me.lvQuickView.TabIndex = 42
        Me.lvQuickView.UseCompatibleStateImageBehavior = False
        Me.lvQuickView.View = System.Windows.Forms.View.Details
        '
        'lblVerifyRecur
        '
        Me.lblVerifyRecur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVerifyRecur.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblVerifyRecur.Location = New System.Drawing.Point(90, 22)
        Me.lblVerifyRecur.Name = "lblVerifyRecur"
        Me.lblVerifyRecur.Size = New System.Drawing.Size(294, 13)
        Me.lblVerifyRecur.TabIndex = 43
        Me.lblVerifyRecur.Text = "Appointment will recur on the following dates:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.lblVerifyRecur.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RecurrenceScreenVerify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(467, 345)
        Me.Controls.Add(Me.lblVerifyRecur)
        Me.Controls.Add(Me.lvQuickView)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.OKBTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RecurrenceScreenVerify"
        Me.ShowInTaskbar = False
        Me.Text = "MibeRex - Save Recurring Appointments"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents OKBTN As System.Windows.Forms.Button
    Friend WithEvents lvQuickView As System.Windows.Forms.ListView
    Friend WithEvents lblVerifyRecur As System.Windows.Forms.Label
End Class

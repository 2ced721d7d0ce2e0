<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GWUpload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GWUpload))
        Me.TotalPB = New System.Windows.Forms.ProgressBar
        Me.BKWorker = New System.ComponentModel.BackgroundWorker
        Me.UploadingLBL = New System.Windows.Forms.Label
        Me.CloseBTN = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TotalPB
        '
        Me.TotalPB.Location = New System.Drawing.Point(12, 25)
        Me.TotalPB.Name = "TotalPB"
        Me.TotalPB.Size = New System.Drawing.Size(257, 23)
        Me.TotalPB.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.TotalPB.TabIndex = 0
        '
        'BKWorker
        '
        Me.BKWorker.WorkerReportsProgress = True
        Me.BKWorker.WorkerSupportsCancellation = True
        '
        'UploadingLBL
        '
        Me.UploadingLBL.AutoSize = True
        Me.UploadingLBL.Location = New System.Drawing.Point(12, 9)
        Me.UploadingLBL.Name = "UploadingLBL"
        Me.UploadingLBL.Size = New System.Drawing.Size(64, 13)
        Me.UploadingLBL.TabIndex = 1
        Me.UploadingLBL.Text = "Uploading..."
        '
        'CloseBTN
        '
        Me.CloseBTN.Location = New System.Drawing.Point(194, 54)
        Me.CloseBTN.Name = "CloseBTN"
        Me.CloseBTN.Size = New System.Drawing.Size(75, 23)
        Me.CloseBTN.TabIndex = 2
        Me.CloseBTN.Text = "&Cancel"
        Me.CloseBTN.UseVisualStyleBackColor = True
        '
        'GWUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 80)
        Me.Controls.Add(Me.CloseBTN)
        Me.Controls.Add(Me.UploadingLBL)
        Me.Controls.Add(Me.TotalPB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "GWUpload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Upload"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TotalPB As System.Windows.Forms.ProgressBar
    Friend WithEvents BKWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents UploadingLBL As System.Windows.Forms.Label
    Friend WithEvents CloseBTN As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DorteMexBatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DorteMexBatch))
        Me.BatchTVW = New System.Windows.Forms.TreeView()
        Me.BatchLVW = New System.Windows.Forms.ListView()
        Me.ClientNameHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.JobTypeHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FullPathHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TypeHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PopulateCHK = New System.Windows.Forms.CheckBox()
        Me.TradesCHK = New System.Windows.Forms.CheckBox()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.ScanBTN = New System.Windows.Forms.Button()
        Me.UploadBTN = New System.Windows.Forms.Button()
        Me.DuplexCHK = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TokensNeededLBL = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TokensAvailableLBL = New System.Windows.Forms.Label()
        Me.TokensUsedLBL = New System.Windows.Forms.Label()
        Me.TokensTotalLBL = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RemoveBTN = New System.Windows.Forms.Button()
        Me.SearchTXT = New System.Windows.Forms.TextBox()
        Me.SearchBTN = New System.Windows.Forms.Button()
        Me.ChangeBTN = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BatchTVW
        '
        Me.BatchTVW.HideSelection = False
        Me.BatchTVW.Location = New System.Drawing.Point(12, 41)
        Me.BatchTVW.Name = "BatchTVW"
        Me.BatchTVW.Size = New System.Drawing.Size(176, 319)
        Me.BatchTVW.TabIndex = 3
        '
        'BatchLVW
        '
        Me.BatchLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClientNameHDR, Me.JobTypeHDR, Me.FullPathHDR, Me.TypeHDR})
        Me.BatchLVW.FullRowSelect = True
        Me.BatchLVW.GridLines = True
        Me.BatchLVW.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.BatchLVW.HideSelection = False
        Me.BatchLVW.Location = New System.Drawing.Point(194, 172)
        Me.BatchLVW.MultiSelect = False
        Me.BatchLVW.Name = "BatchLVW"
        Me.BatchLVW.Size = New System.Drawing.Size(345, 188)
        Me.BatchLVW.TabIndex = 8
        Me.BatchLVW.UseCompatibleStateImageBehavior = False
        Me.BatchLVW.View = System.Windows.Forms.View.Details
        '
        'ClientNameHDR
        '
        Me.ClientNameHDR.Text = "Client"
        Me.ClientNameHDR.Width = 184
        '
        'JobTypeHDR
        '
        Me.JobTypeHDR.Text = "Job Type"
        Me.JobTypeHDR.Width = 151
        '
        'FullPathHDR
        '
        Me.FullPathHDR.Text = "Full Path"
        Me.FullPathHDR.Width = 0
        '
        'TypeHDR
        '
        Me.TypeHDR.Text = ""
        Me.TypeHDR.Width = 0
        '
        'PopulateCHK
        '
        Me.PopulateCHK.AutoSize = True
        Me.PopulateCHK.Location = New System.Drawing.Point(259, 120)
        Me.PopulateCHK.Name = "PopulateCHK"
        Me.PopulateCHK.Size = New System.Drawing.Size(124, 17)
        Me.PopulateCHK.TabIndex = 5
        Me.PopulateCHK.TabStop = False
        Me.PopulateCHK.Text = "Add Populate Option"
        Me.PopulateCHK.UseVisualStyleBackColor = True
        '
        'TradesCHK
        '
        Me.TradesCHK.AutoSize = True
        Me.TradesCHK.Location = New System.Drawing.Point(383, 120)
        Me.TradesCHK.Name = "TradesCHK"
        Me.TradesCHK.Size = New System.Drawing.Size(115, 17)
        Me.TradesCHK.TabIndex = 6
        Me.TradesCHK.TabStop = False
        Me.TradesCHK.Text = "Add Trades Option"
        Me.TradesCHK.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.Location = New System.Drawing.Point(464, 12)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 12
        Me.CancelBTN.Text = "&Close"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'ScanBTN
        '
        Me.ScanBTN.Location = New System.Drawing.Point(194, 143)
        Me.ScanBTN.Name = "ScanBTN"
        Me.ScanBTN.Size = New System.Drawing.Size(75, 23)
        Me.ScanBTN.TabIndex = 7
        Me.ScanBTN.Text = "&Scan"
        Me.ScanBTN.UseVisualStyleBackColor = True
        '
        'UploadBTN
        '
        Me.UploadBTN.Location = New System.Drawing.Point(383, 12)
        Me.UploadBTN.Name = "UploadBTN"
        Me.UploadBTN.Size = New System.Drawing.Size(75, 23)
        Me.UploadBTN.TabIndex = 11
        Me.UploadBTN.Text = "&Upload All"
        Me.UploadBTN.UseVisualStyleBackColor = True
        '
        'DuplexCHK
        '
        Me.DuplexCHK.AutoSize = True
        Me.DuplexCHK.Location = New System.Drawing.Point(194, 120)
        Me.DuplexCHK.Name = "DuplexCHK"
        Me.DuplexCHK.Size = New System.Drawing.Size(59, 17)
        Me.DuplexCHK.TabIndex = 4
        Me.DuplexCHK.Text = "Duplex"
        Me.DuplexCHK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TokensNeededLBL)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TokensAvailableLBL)
        Me.GroupBox1.Controls.Add(Me.TokensUsedLBL)
        Me.GroupBox1.Controls.Add(Me.TokensTotalLBL)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(194, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(189, 68)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Token Information"
        '
        'TokensNeededLBL
        '
        Me.TokensNeededLBL.AutoSize = True
        Me.TokensNeededLBL.Location = New System.Drawing.Point(159, 38)
        Me.TokensNeededLBL.Name = "TokensNeededLBL"
        Me.TokensNeededLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensNeededLBL.TabIndex = 7
        Me.TokensNeededLBL.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(105, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Needed:"
        '
        'TokensAvailableLBL
        '
        Me.TokensAvailableLBL.AutoSize = True
        Me.TokensAvailableLBL.Location = New System.Drawing.Point(78, 38)
        Me.TokensAvailableLBL.Name = "TokensAvailableLBL"
        Me.TokensAvailableLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensAvailableLBL.TabIndex = 5
        Me.TokensAvailableLBL.Text = "0"
        '
        'TokensUsedLBL
        '
        Me.TokensUsedLBL.AutoSize = True
        Me.TokensUsedLBL.Location = New System.Drawing.Point(159, 16)
        Me.TokensUsedLBL.Name = "TokensUsedLBL"
        Me.TokensUsedLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensUsedLBL.TabIndex = 4
        Me.TokensUsedLBL.Text = "0"
        '
        'TokensTotalLBL
        '
        Me.TokensTotalLBL.AutoSize = True
        Me.TokensTotalLBL.Location = New System.Drawing.Point(78, 16)
        Me.TokensTotalLBL.Name = "TokensTotalLBL"
        Me.TokensTotalLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensTotalLBL.TabIndex = 3
        Me.TokensTotalLBL.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Available:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(105, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Used:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Purchased:"
        '
        'RemoveBTN
        '
        Me.RemoveBTN.Location = New System.Drawing.Point(464, 143)
        Me.RemoveBTN.Name = "RemoveBTN"
        Me.RemoveBTN.Size = New System.Drawing.Size(75, 23)
        Me.RemoveBTN.TabIndex = 10
        Me.RemoveBTN.Text = "&Remove"
        Me.RemoveBTN.UseVisualStyleBackColor = True
        '
        'SearchTXT
        '
        Me.SearchTXT.Location = New System.Drawing.Point(12, 14)
        Me.SearchTXT.Name = "SearchTXT"
        Me.SearchTXT.Size = New System.Drawing.Size(97, 20)
        Me.SearchTXT.TabIndex = 1
        '
        'SearchBTN
        '
        Me.SearchBTN.Location = New System.Drawing.Point(115, 12)
        Me.SearchBTN.Name = "SearchBTN"
        Me.SearchBTN.Size = New System.Drawing.Size(73, 23)
        Me.SearchBTN.TabIndex = 2
        Me.SearchBTN.Text = "&Find Next"
        Me.SearchBTN.UseVisualStyleBackColor = True
        '
        'ChangeBTN
        '
        Me.ChangeBTN.Location = New System.Drawing.Point(383, 143)
        Me.ChangeBTN.Name = "ChangeBTN"
        Me.ChangeBTN.Size = New System.Drawing.Size(75, 23)
        Me.ChangeBTN.TabIndex = 9
        Me.ChangeBTN.Text = "C&hange"
        Me.ChangeBTN.UseVisualStyleBackColor = True
        '
        'DorteMexBatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(551, 372)
        Me.Controls.Add(Me.ChangeBTN)
        Me.Controls.Add(Me.SearchBTN)
        Me.Controls.Add(Me.SearchTXT)
        Me.Controls.Add(Me.RemoveBTN)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DuplexCHK)
        Me.Controls.Add(Me.UploadBTN)
        Me.Controls.Add(Me.ScanBTN)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.TradesCHK)
        Me.Controls.Add(Me.PopulateCHK)
        Me.Controls.Add(Me.BatchLVW)
        Me.Controls.Add(Me.BatchTVW)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DorteMexBatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex Multiple Upload"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BatchTVW As System.Windows.Forms.TreeView
    Friend WithEvents BatchLVW As System.Windows.Forms.ListView
    Friend WithEvents PopulateCHK As System.Windows.Forms.CheckBox
    Friend WithEvents TradesCHK As System.Windows.Forms.CheckBox
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents ScanBTN As System.Windows.Forms.Button
    Friend WithEvents ClientNameHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents JobTypeHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents FullPathHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents UploadBTN As System.Windows.Forms.Button
    Friend WithEvents DuplexCHK As System.Windows.Forms.CheckBox
    Friend WithEvents TypeHDR As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TokensAvailableLBL As System.Windows.Forms.Label
    Friend WithEvents TokensUsedLBL As System.Windows.Forms.Label
    Friend WithEvents TokensTotalLBL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RemoveBTN As System.Windows.Forms.Button
    Friend WithEvents SearchTXT As System.Windows.Forms.TextBox
    Friend WithEvents SearchBTN As System.Windows.Forms.Button
    Friend WithEvents TokensNeededLBL As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ChangeBTN As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PortalFolderList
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PortalFolderList))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UploadBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.ChangeBTN = New System.Windows.Forms.Button()
        Me.FoldersTVW = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SendEmailCHK = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(319, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select a folder to upload to, or press ""Change"" to select a different client fold" &
    "er:"
        '
        'UploadBTN
        '
        Me.UploadBTN.Location = New System.Drawing.Point(150, 27)
        Me.UploadBTN.Name = "UploadBTN"
        Me.UploadBTN.Size = New System.Drawing.Size(75, 23)
        Me.UploadBTN.TabIndex = 2
        Me.UploadBTN.Text = "&Upload"
        Me.UploadBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(231, 27)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 3
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'ChangeBTN
        '
        Me.ChangeBTN.Location = New System.Drawing.Point(12, 27)
        Me.ChangeBTN.Name = "ChangeBTN"
        Me.ChangeBTN.Size = New System.Drawing.Size(75, 23)
        Me.ChangeBTN.TabIndex = 4
        Me.ChangeBTN.Text = "Chan&ge Folder"
        Me.ChangeBTN.UseVisualStyleBackColor = True
        '
        'FoldersTVW
        '
        Me.FoldersTVW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FoldersTVW.HideSelection = False
        Me.FoldersTVW.ImageIndex = 0
        Me.FoldersTVW.ImageList = Me.ImageList1
        Me.FoldersTVW.Location = New System.Drawing.Point(0, 28)
        Me.FoldersTVW.Name = "FoldersTVW"
        Me.FoldersTVW.SelectedImageIndex = 0
        Me.FoldersTVW.Size = New System.Drawing.Size(319, 148)
        Me.FoldersTVW.TabIndex = 5
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "FOLDER 16x16.BMP")
        '
        'SendEmailCHK
        '
        Me.SendEmailCHK.AutoSize = True
        Me.SendEmailCHK.Location = New System.Drawing.Point(12, 6)
        Me.SendEmailCHK.Name = "SendEmailCHK"
        Me.SendEmailCHK.Size = New System.Drawing.Size(236, 17)
        Me.SendEmailCHK.TabIndex = 6
        Me.SendEmailCHK.Text = "Send Email alerting client the file is available."
        Me.SendEmailCHK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CancelBTN)
        Me.Panel1.Controls.Add(Me.SendEmailCHK)
        Me.Panel1.Controls.Add(Me.UploadBTN)
        Me.Panel1.Controls.Add(Me.ChangeBTN)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 176)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(319, 54)
        Me.Panel1.TabIndex = 7
        '
        'PortalFolderList
        '
        Me.AcceptButton = Me.UploadBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(319, 230)
        Me.Controls.Add(Me.FoldersTVW)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PortalFolderList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Folder List for "
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents UploadBTN As Windows.Forms.Button
    Friend WithEvents CancelBTN As Windows.Forms.Button
    Friend WithEvents ChangeBTN As Windows.Forms.Button
    Friend WithEvents FoldersTVW As Windows.Forms.TreeView
    Friend WithEvents ImageList1 As Windows.Forms.ImageList
    Friend WithEvents SendEmailCHK As Windows.Forms.CheckBox
    Friend WithEvents Panel1 As Windows.Forms.Panel
End Class

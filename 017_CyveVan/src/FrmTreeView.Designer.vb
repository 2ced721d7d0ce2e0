<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTreeView
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PortalLoginStatusLBL = New System.Windows.Forms.Label()
        Me.LogInOutLink = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TVWContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewCabinetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewDrawerForToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewFolderForToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.RenameToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExpandFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ButtonCollapse = New System.Windows.Forms.Button()
        Me.ShowHideBTN = New System.Windows.Forms.Button()
        Me.DdmTree1 = New CyveVan.DDMTree()
        Me.Panel2.SuspendLayout()
        Me.TVWContextMenu.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PortalLoginStatusLBL)
        Me.Panel2.Controls.Add(Me.LogInOutLink)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 633)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(309, 27)
        Me.Panel2.TabIndex = 8
        '
        'PortalLoginStatusLBL
        '
        Me.PortalLoginStatusLBL.AutoSize = True
        Me.PortalLoginStatusLBL.Enabled = False
        Me.PortalLoginStatusLBL.Location = New System.Drawing.Point(88, 5)
        Me.PortalLoginStatusLBL.Name = "PortalLoginStatusLBL"
        Me.PortalLoginStatusLBL.Size = New System.Drawing.Size(61, 13)
        Me.PortalLoginStatusLBL.TabIndex = 14
        Me.PortalLoginStatusLBL.Text = "Logged out"
        Me.PortalLoginStatusLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PortalLoginStatusLBL.Visible = False
        '
        'LogInOutLink
        '
        Me.LogInOutLink.AutoSize = True
        Me.LogInOutLink.Enabled = False
        Me.LogInOutLink.Location = New System.Drawing.Point(155, 5)
        Me.LogInOutLink.Name = "LogInOutLink"
        Me.LogInOutLink.Size = New System.Drawing.Size(37, 13)
        Me.LogInOutLink.TabIndex = 7
        Me.LogInOutLink.TabStop = True
        Me.LogInOutLink.Text = "Log In"
        Me.LogInOutLink.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LogInOutLink.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Enabled = False
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Portal Login:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Visible = False
        '
        'TVWContextMenu
        '
        Me.TVWContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TVWContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewCabinetToolStripMenuItem, Me.NewDrawerForToolStripMenuItem, Me.NewFolderForToolStripMenuItem, Me.ToolStripSeparator7, Me.RenameToolStripMenuItem1, Me.DeleteToolStripMenuItem1, Me.BackupToolStripMenuItem, Me.ExpandFoldersToolStripMenuItem})
        Me.TVWContextMenu.Name = "ContextMenuStrip1"
        Me.TVWContextMenu.Size = New System.Drawing.Size(181, 186)
        '
        'NewCabinetToolStripMenuItem
        '
        Me.NewCabinetToolStripMenuItem.Name = "NewCabinetToolStripMenuItem"
        Me.NewCabinetToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.NewCabinetToolStripMenuItem.Text = "NewCabinet"
        '
        'NewDrawerForToolStripMenuItem
        '
        Me.NewDrawerForToolStripMenuItem.Name = "NewDrawerForToolStripMenuItem"
        Me.NewDrawerForToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.NewDrawerForToolStripMenuItem.Text = "New Drawer"
        '
        'NewFolderForToolStripMenuItem
        '
        Me.NewFolderForToolStripMenuItem.Name = "NewFolderForToolStripMenuItem"
        Me.NewFolderForToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.NewFolderForToolStripMenuItem.Text = "New Folder"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(177, 6)
        '
        'RenameToolStripMenuItem1
        '
        Me.RenameToolStripMenuItem1.Name = "RenameToolStripMenuItem1"
        Me.RenameToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.RenameToolStripMenuItem1.Text = "Rename..."
        '
        'DeleteToolStripMenuItem1
        '
        Me.DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1"
        Me.DeleteToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.DeleteToolStripMenuItem1.Text = "Delete"
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.BackupToolStripMenuItem.Text = "Backup"
        '
        'ExpandFoldersToolStripMenuItem
        '
        Me.ExpandFoldersToolStripMenuItem.Name = "ExpandFoldersToolStripMenuItem"
        Me.ExpandFoldersToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ExpandFoldersToolStripMenuItem.Text = "Expand Folders"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ButtonCollapse)
        Me.Panel3.Controls.Add(Me.ShowHideBTN)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(309, 30)
        Me.Panel3.TabIndex = 9
        '
        'ButtonCollapse
        '
        Me.ButtonCollapse.Location = New System.Drawing.Point(70, 3)
        Me.ButtonCollapse.Name = "ButtonCollapse"
        Me.ButtonCollapse.Size = New System.Drawing.Size(61, 23)
        Me.ButtonCollapse.TabIndex = 6
        Me.ButtonCollapse.Text = "C&ollapse"
        Me.ButtonCollapse.UseVisualStyleBackColor = True
        '
        'ShowHideBTN
        '
        Me.ShowHideBTN.Location = New System.Drawing.Point(3, 3)
        Me.ShowHideBTN.Name = "ShowHideBTN"
        Me.ShowHideBTN.Size = New System.Drawing.Size(61, 23)
        Me.ShowHideBTN.TabIndex = 5
        Me.ShowHideBTN.Text = "Hide"
        Me.ShowHideBTN.UseVisualStyleBackColor = True
        '
        'DdmTree1
        '
        Me.DdmTree1.AllowDrop = True
        Me.DdmTree1.ContextMenuStrip = Me.TVWContextMenu
        Me.DdmTree1.CurrentMouseOverNodePath = ""
        Me.DdmTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DdmTree1.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.DdmTree1.HideSelection = False
        Me.DdmTree1.ImageIndex = 0
        Me.DdmTree1.Location = New System.Drawing.Point(0, 30)
        Me.DdmTree1.Name = "DdmTree1"
        Me.DdmTree1.rightButton = False
        Me.DdmTree1.SelectedImageIndex = 0
        Me.DdmTree1.Size = New System.Drawing.Size(309, 603)
        Me.DdmTree1.Sorted = True
        Me.DdmTree1.TabIndex = 7
        '
        'FrmTreeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(309, 660)
        Me.Controls.Add(Me.DdmTree1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmTreeView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "FrmTreeViewArchive"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TVWContextMenu.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DdmTree1 As DDMTree
    Friend WithEvents Panel2 As Panel
    Friend WithEvents PortalLoginStatusLBL As Label
    Friend WithEvents LogInOutLink As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents TVWContextMenu As ContextMenuStrip
    Friend WithEvents NewCabinetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewDrawerForToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewFolderForToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents RenameToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents BackupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Panel3 As Panel
    Friend WithEvents ShowHideBTN As Button
    Friend WithEvents ExpandFoldersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ButtonCollapse As Button
End Class

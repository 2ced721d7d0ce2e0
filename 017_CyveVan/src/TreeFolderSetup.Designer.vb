<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeFolderSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeFolderSetup))
        Me.CustTree = New System.Windows.Forms.TreeView()
        Me.TVWContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddBTN = New System.Windows.Forms.Button()
        Me.EditBTN = New System.Windows.Forms.Button()
        Me.RemoveBTN = New System.Windows.Forms.Button()
        Me.SaveBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.HelpBTN = New System.Windows.Forms.Button()
        Me.AddAllCHK = New System.Windows.Forms.CheckBox()
        Me.TVWContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'CustTree
        '
        Me.CustTree.ContextMenuStrip = Me.TVWContext
        Me.CustTree.Location = New System.Drawing.Point(12, 12)
        Me.CustTree.Name = "CustTree"
        Me.CustTree.Size = New System.Drawing.Size(255, 186)
        Me.CustTree.TabIndex = 0
        '
        'TVWContext
        '
        Me.TVWContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddItem, Me.EditItem, Me.RemoveItem})
        Me.TVWContext.Name = "TVWContext"
        Me.TVWContext.Size = New System.Drawing.Size(149, 70)
        '
        'AddItem
        '
        Me.AddItem.Name = "AddItem"
        Me.AddItem.Size = New System.Drawing.Size(148, 22)
        Me.AddItem.Text = "Add Folder To"
        '
        'EditItem
        '
        Me.EditItem.Name = "EditItem"
        Me.EditItem.Size = New System.Drawing.Size(148, 22)
        Me.EditItem.Text = "Edit"
        '
        'RemoveItem
        '
        Me.RemoveItem.Name = "RemoveItem"
        Me.RemoveItem.Size = New System.Drawing.Size(148, 22)
        Me.RemoveItem.Text = "Remove"
        '
        'AddBTN
        '
        Me.AddBTN.Location = New System.Drawing.Point(273, 53)
        Me.AddBTN.Name = "AddBTN"
        Me.AddBTN.Size = New System.Drawing.Size(75, 23)
        Me.AddBTN.TabIndex = 1
        Me.AddBTN.Text = "&Add"
        Me.AddBTN.UseVisualStyleBackColor = True
        '
        'EditBTN
        '
        Me.EditBTN.Location = New System.Drawing.Point(273, 82)
        Me.EditBTN.Name = "EditBTN"
        Me.EditBTN.Size = New System.Drawing.Size(75, 23)
        Me.EditBTN.TabIndex = 2
        Me.EditBTN.Text = "&Edit"
        Me.EditBTN.UseVisualStyleBackColor = True
        '
        'RemoveBTN
        '
        Me.RemoveBTN.Location = New System.Drawing.Point(273, 111)
        Me.RemoveBTN.Name = "RemoveBTN"
        Me.RemoveBTN.Size = New System.Drawing.Size(75, 23)
        Me.RemoveBTN.TabIndex = 3
        Me.RemoveBTN.Text = "&Remove"
        Me.RemoveBTN.UseVisualStyleBackColor = True
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(192, 245)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 4
        Me.SaveBTN.Text = "&Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(273, 245)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 5
        Me.CancelBTN.Text = "&Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'HelpBTN
        '
        Me.HelpBTN.Location = New System.Drawing.Point(12, 245)
        Me.HelpBTN.Name = "HelpBTN"
        Me.HelpBTN.Size = New System.Drawing.Size(75, 23)
        Me.HelpBTN.TabIndex = 6
        Me.HelpBTN.Text = "&Help"
        Me.HelpBTN.UseVisualStyleBackColor = True
        '
        'AddAllCHK
        '
        Me.AddAllCHK.Location = New System.Drawing.Point(12, 204)
        Me.AddAllCHK.Name = "AddAllCHK"
        Me.AddAllCHK.Size = New System.Drawing.Size(336, 35)
        Me.AddAllCHK.TabIndex = 7
        Me.AddAllCHK.Text = "Add custom folders to each client now.  (Folders will not be renamed or deleted. " &
    ")"
        Me.AddAllCHK.UseVisualStyleBackColor = True
        '
        'TreeFolderSetup
        '
        Me.AcceptButton = Me.SaveBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(351, 276)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.RemoveBTN)
        Me.Controls.Add(Me.HelpBTN)
        Me.Controls.Add(Me.SaveBTN)
        Me.Controls.Add(Me.EditBTN)
        Me.Controls.Add(Me.AddBTN)
        Me.Controls.Add(Me.CustTree)
        Me.Controls.Add(Me.AddAllCHK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TreeFolderSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup Custom Folders"
        Me.TVWContext.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CustTree As System.Windows.Forms.TreeView
    Friend WithEvents AddBTN As System.Windows.Forms.Button
    Friend WithEvents EditBTN As System.Windows.Forms.Button
    Friend WithEvents RemoveBTN As System.Windows.Forms.Button
    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
    Friend WithEvents TVWContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpBTN As System.Windows.Forms.Button
    Friend WithEvents AddAllCHK As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExternalCalHelp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExternalCalHelp))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.KnowledgeBase = New System.Windows.Forms.LinkLabel()
        Me.SoftwareManual = New System.Windows.Forms.LinkLabel()
        Me.SoftwareSupport = New System.Windows.Forms.LinkLabel()
        Me.Exit_Btn = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HelpMsg_Lbl = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.help1
        Me.PictureBox1.Location = New System.Drawing.Point(12, 77)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(131, 111)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'KnowledgeBase
        '
        Me.KnowledgeBase.AutoSize = True
        Me.KnowledgeBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KnowledgeBase.Location = New System.Drawing.Point(159, 253)
        Me.KnowledgeBase.Name = "KnowledgeBase"
        Me.KnowledgeBase.Size = New System.Drawing.Size(205, 16)
        Me.KnowledgeBase.TabIndex = 5
        Me.KnowledgeBase.TabStop = True
        Me.KnowledgeBase.Text = "Belritec Software Knowledge Base"
        '
        'SoftwareManual
        '
        Me.SoftwareManual.AutoSize = True
        Me.SoftwareManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SoftwareManual.Location = New System.Drawing.Point(159, 280)
        Me.SoftwareManual.Name = "SoftwareManual"
        Me.SoftwareManual.Size = New System.Drawing.Size(260, 16)
        Me.SoftwareManual.TabIndex = 6
        Me.SoftwareManual.TabStop = True
        Me.SoftwareManual.Text = "Belritec Software Manual & Online Resources"
        '
        'SoftwareSupport
        '
        Me.SoftwareSupport.AutoSize = True
        Me.SoftwareSupport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SoftwareSupport.Location = New System.Drawing.Point(159, 306)
        Me.SoftwareSupport.Name = "SoftwareSupport"
        Me.SoftwareSupport.Size = New System.Drawing.Size(150, 16)
        Me.SoftwareSupport.TabIndex = 7
        Me.SoftwareSupport.TabStop = True
        Me.SoftwareSupport.Text = "Belritec Software Support"
        '
        'Exit_Btn
        '
        Me.Exit_Btn.Location = New System.Drawing.Point(772, 9)
        Me.Exit_Btn.Name = "Exit_Btn"
        Me.Exit_Btn.Size = New System.Drawing.Size(75, 23)
        Me.Exit_Btn.TabIndex = 8
        Me.Exit_Btn.Text = "&Exit"
        Me.Exit_Btn.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Exit_Btn)
        Me.Panel1.Location = New System.Drawing.Point(-2, 326)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(863, 47)
        Me.Panel1.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(157, -4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(253, 29)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "External Appointments"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(158, 217)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(189, 24)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Additional Resources"
        '
        'HelpMsg_Lbl
        '
        Me.HelpMsg_Lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpMsg_Lbl.Location = New System.Drawing.Point(159, 35)
        Me.HelpMsg_Lbl.Name = "HelpMsg_Lbl"
        Me.HelpMsg_Lbl.Size = New System.Drawing.Size(688, 182)
        Me.HelpMsg_Lbl.TabIndex = 12
        Me.HelpMsg_Lbl.Text = resources.GetString("HelpMsg_Lbl.Text")
        '
        'ExternalCalHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(859, 372)
        Me.Controls.Add(Me.HelpMsg_Lbl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SoftwareSupport)
        Me.Controls.Add(Me.SoftwareManual)
        Me.Controls.Add(Me.KnowledgeBase)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExternalCalHelp"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents KnowledgeBase As System.Windows.Forms.LinkLabel
    Friend WithEvents SoftwareManual As System.Windows.Forms.LinkLabel
    Friend WithEvents SoftwareSupport As System.Windows.Forms.LinkLabel
    Friend WithEvents Exit_Btn As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HelpMsg_Lbl As System.Windows.Forms.Label
End Class

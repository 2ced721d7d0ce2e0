Partial Class DortemexStatus
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DortemexStatus))
        Me.JobsLVW = New System.Windows.Forms.ListView()
        Me.ClientIDHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ClientNameHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateSentHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateDownloadedHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ProductHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TokensHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.HeldHDR = New System.Windows.Forms.ColumnHeader()
        Me.FullPathHDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ReDownloadStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RedownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TokenGROUP2 = New System.Windows.Forms.GroupBox()
        Me.BalanceLBL4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.TokensAvailableLBL = New System.Windows.Forms.Label()
        Me.TokensTotalLBL = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DownloadBTN = New System.Windows.Forms.Button()
        Me.RefreshBTN = New System.Windows.Forms.Button()
        Me.CheckAllCBK = New System.Windows.Forms.CheckBox()
        Me.ExitBTN = New System.Windows.Forms.Button()
        Me.ShowCompleteCHK = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NotReorderCHK = New System.Windows.Forms.CheckBox()
        Me.EmailTXT = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BalanceGROUP = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BalanceLink = New System.Windows.Forms.LinkLabel()
        Me.BalanceLBL = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.FilestosubmitLBX = New System.Windows.Forms.ListBox()
        Me.AddFilesBTN = New System.Windows.Forms.Button()
        Me.RemoveFilesBTN = New System.Windows.Forms.Button()
        Me.ScanBTN = New System.Windows.Forms.Button()
        Me.DuplexCHK = New System.Windows.Forms.CheckBox()
        Me.VideoBTN = New System.Windows.Forms.Button()
        Me.ADDMBTN = New System.Windows.Forms.Button()
        Me.SubmitBTN = New System.Windows.Forms.Button()
        Me.WhichClientCMB = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TokenGROUP = New System.Windows.Forms.GroupBox()
        Me.BalanceLBL3 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PurchaseLink = New System.Windows.Forms.LinkLabel()
        Me.TokensNeededLBL = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TokensLeftLBL = New System.Windows.Forms.Label()
        Me.TokensBoughtLBL = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PricingLink = New System.Windows.Forms.LinkLabel()
        Me.PopulateRDO = New System.Windows.Forms.RadioButton()
        Me.TradesCHK = New System.Windows.Forms.CheckBox()
        Me.OrgLiteRDO = New System.Windows.Forms.RadioButton()
        Me.OrgRDO = New System.Windows.Forms.RadioButton()
        Me.StatusPAGE = New System.Windows.Forms.TabPage()
        Me.CSV = New System.Windows.Forms.Button()
        Me.BalanceGROUP2 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.BalanceLINK2 = New System.Windows.Forms.LinkLabel()
        Me.BalanceLBL2 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.SavedJobsCNTXT = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LoadJobCNTXT = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveJobCNTXT = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.AddFilesDLG = New System.Windows.Forms.OpenFileDialog()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ReDownloadStrip.SuspendLayout()
        Me.TokenGROUP2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.BalanceGROUP.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TokenGROUP.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.StatusPAGE.SuspendLayout()
        Me.BalanceGROUP2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SavedJobsCNTXT.SuspendLayout()
        Me.SuspendLayout()
        '
        'JobsLVW
        '
        Me.JobsLVW.CheckBoxes = True
        Me.JobsLVW.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClientIDHDR, Me.ClientNameHDR, Me.StatusHDR, Me.DateSentHDR, Me.DateDownloadedHDR, Me.ProductHDR, Me.TokensHDR, Me.HeldHDR, Me.FullPathHDR})
        Me.JobsLVW.ContextMenuStrip = Me.ReDownloadStrip
        Me.JobsLVW.FullRowSelect = True
        Me.JobsLVW.GridLines = True
        Me.JobsLVW.Location = New System.Drawing.Point(5, 102)
        Me.JobsLVW.Name = "JobsLVW"
        Me.JobsLVW.OwnerDraw = True
        Me.JobsLVW.Size = New System.Drawing.Size(613, 347)
        Me.JobsLVW.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.JobsLVW.TabIndex = 3
        Me.JobsLVW.UseCompatibleStateImageBehavior = False
        Me.JobsLVW.View = System.Windows.Forms.View.Details
        '
        'ClientIDHDR
        '
        Me.ClientIDHDR.Text = "      ID"
        Me.ClientIDHDR.Width = 46
        '
        'ClientNameHDR
        '
        Me.ClientNameHDR.Text = "Client Name"
        Me.ClientNameHDR.Width = 145
        '
        'StatusHDR
        '
        Me.StatusHDR.Text = "Status"
        Me.StatusHDR.Width = 63
        '
        'DateSentHDR
        '
        Me.DateSentHDR.Text = "Date Sent"
        Me.DateSentHDR.Width = 74
        '
        'DateDownloadedHDR
        '
        Me.DateDownloadedHDR.Text = "Downloaded"
        Me.DateDownloadedHDR.Width = 75
        '
        'ProductHDR
        '
        Me.ProductHDR.Text = "Product"
        Me.ProductHDR.Width = 77
        '
        'TokensHDR
        '
        Me.TokensHDR.Text = "Cost"
        Me.TokensHDR.Width = 48
        '
        'HeldHDR
        '
        Me.HeldHDR.Text = "Needed"
        '
        'FullPathHDR
        '
        Me.FullPathHDR.Text = ""
        Me.FullPathHDR.Width = 0
        '
        'ReDownloadStrip
        '
        Me.ReDownloadStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RedownloadToolStripMenuItem})
        Me.ReDownloadStrip.Name = "ReDownloadStrip"
        Me.ReDownloadStrip.Size = New System.Drawing.Size(146, 26)
        '
        'RedownloadToolStripMenuItem
        '
        Me.RedownloadToolStripMenuItem.Name = "RedownloadToolStripMenuItem"
        Me.RedownloadToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.RedownloadToolStripMenuItem.Text = "Re-download"
        '
        'TokenGROUP2
        '
        Me.TokenGROUP2.Controls.Add(Me.BalanceLBL4)
        Me.TokenGROUP2.Controls.Add(Me.Label2)
        Me.TokenGROUP2.Controls.Add(Me.LinkLabel3)
        Me.TokenGROUP2.Controls.Add(Me.TokensAvailableLBL)
        Me.TokenGROUP2.Controls.Add(Me.TokensTotalLBL)
        Me.TokenGROUP2.Controls.Add(Me.Label3)
        Me.TokenGROUP2.Controls.Add(Me.Label1)
        Me.TokenGROUP2.Location = New System.Drawing.Point(475, 6)
        Me.TokenGROUP2.Name = "TokenGROUP2"
        Me.TokenGROUP2.Size = New System.Drawing.Size(143, 90)
        Me.TokenGROUP2.TabIndex = 1
        Me.TokenGROUP2.TabStop = False
        Me.TokenGROUP2.Text = "Token Information"
        '
        'BalanceLBL4
        '
        Me.BalanceLBL4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BalanceLBL4.Location = New System.Drawing.Point(78, 56)
        Me.BalanceLBL4.Name = "BalanceLBL4"
        Me.BalanceLBL4.Size = New System.Drawing.Size(70, 16)
        Me.BalanceLBL4.TabIndex = 21
        Me.BalanceLBL4.Text = "$0.00"
        Me.BalanceLBL4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Dollar balance:"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(3, 71)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(79, 13)
        Me.LinkLabel3.TabIndex = 19
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "Add to balance"
        '
        'TokensAvailableLBL
        '
        Me.TokensAvailableLBL.AutoSize = True
        Me.TokensAvailableLBL.Location = New System.Drawing.Point(109, 31)
        Me.TokensAvailableLBL.Name = "TokensAvailableLBL"
        Me.TokensAvailableLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensAvailableLBL.TabIndex = 5
        Me.TokensAvailableLBL.Text = "0"
        '
        'TokensTotalLBL
        '
        Me.TokensTotalLBL.AutoSize = True
        Me.TokensTotalLBL.Location = New System.Drawing.Point(109, 16)
        Me.TokensTotalLBL.Name = "TokensTotalLBL"
        Me.TokensTotalLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensTotalLBL.TabIndex = 3
        Me.TokensTotalLBL.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 31)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Tokens Available:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tokens Purchased:"
        '
        'DownloadBTN
        '
        Me.DownloadBTN.Location = New System.Drawing.Point(381, 473)
        Me.DownloadBTN.Name = "DownloadBTN"
        Me.DownloadBTN.Size = New System.Drawing.Size(75, 23)
        Me.DownloadBTN.TabIndex = 4
        Me.DownloadBTN.Text = "&Download"
        Me.DownloadBTN.UseVisualStyleBackColor = True
        '
        'RefreshBTN
        '
        Me.RefreshBTN.Location = New System.Drawing.Point(462, 473)
        Me.RefreshBTN.Name = "RefreshBTN"
        Me.RefreshBTN.Size = New System.Drawing.Size(75, 23)
        Me.RefreshBTN.TabIndex = 5
        Me.RefreshBTN.Text = "&Refresh"
        Me.RefreshBTN.UseVisualStyleBackColor = True
        '
        'CheckAllCBK
        '
        Me.CheckAllCBK.AutoSize = True
        Me.CheckAllCBK.Location = New System.Drawing.Point(10, 109)
        Me.CheckAllCBK.Name = "CheckAllCBK"
        Me.CheckAllCBK.Size = New System.Drawing.Size(15, 14)
        Me.CheckAllCBK.TabIndex = 2
        Me.CheckAllCBK.UseVisualStyleBackColor = True
        '
        'ExitBTN
        '
        Me.ExitBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitBTN.Location = New System.Drawing.Point(543, 473)
        Me.ExitBTN.Name = "ExitBTN"
        Me.ExitBTN.Size = New System.Drawing.Size(75, 23)
        Me.ExitBTN.TabIndex = 6
        Me.ExitBTN.Text = "E&xit"
        Me.ExitBTN.UseVisualStyleBackColor = True
        '
        'ShowCompleteCHK
        '
        Me.ShowCompleteCHK.AutoSize = True
        Me.ShowCompleteCHK.Checked = True
        Me.ShowCompleteCHK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowCompleteCHK.Location = New System.Drawing.Point(245, 79)
        Me.ShowCompleteCHK.Name = "ShowCompleteCHK"
        Me.ShowCompleteCHK.Size = New System.Drawing.Size(131, 17)
        Me.ShowCompleteCHK.TabIndex = 1
        Me.ShowCompleteCHK.Text = "Hide downloaded jobs"
        Me.ShowCompleteCHK.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(183, 451)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Right-click on downloaded jobs to download again."
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.StatusPAGE)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(634, 559)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.BalanceGROUP)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.VideoBTN)
        Me.TabPage2.Controls.Add(Me.ADDMBTN)
        Me.TabPage2.Controls.Add(Me.SubmitBTN)
        Me.TabPage2.Controls.Add(Me.WhichClientCMB)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.TokenGROUP)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(626, 533)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Submit Jobs"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.NotReorderCHK)
        Me.GroupBox1.Controls.Add(Me.EmailTXT)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 348)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(606, 62)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Job Settings"
        '
        'NotReorderCHK
        '
        Me.NotReorderCHK.AutoSize = True
        Me.NotReorderCHK.Location = New System.Drawing.Point(9, 42)
        Me.NotReorderCHK.Name = "NotReorderCHK"
        Me.NotReorderCHK.Size = New System.Drawing.Size(129, 17)
        Me.NotReorderCHK.TabIndex = 23
        Me.NotReorderCHK.Text = "Do not re-order pages"
        Me.NotReorderCHK.UseVisualStyleBackColor = True
        '
        'EmailTXT
        '
        Me.EmailTXT.Location = New System.Drawing.Point(85, 17)
        Me.EmailTXT.Name = "EmailTXT"
        Me.EmailTXT.Size = New System.Drawing.Size(285, 20)
        Me.EmailTXT.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(12, 465)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(602, 2)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "Label7"
        '
        'BalanceGROUP
        '
        Me.BalanceGROUP.Controls.Add(Me.Panel1)
        Me.BalanceGROUP.Controls.Add(Me.LinkLabel2)
        Me.BalanceGROUP.Controls.Add(Me.Label13)
        Me.BalanceGROUP.Controls.Add(Me.Label19)
        Me.BalanceGROUP.Controls.Add(Me.Label28)
        Me.BalanceGROUP.Controls.Add(Me.Label29)
        Me.BalanceGROUP.Controls.Add(Me.Label30)
        Me.BalanceGROUP.Controls.Add(Me.Label31)
        Me.BalanceGROUP.Controls.Add(Me.Label32)
        Me.BalanceGROUP.Controls.Add(Me.Label33)
        Me.BalanceGROUP.Controls.Add(Me.Label34)
        Me.BalanceGROUP.Location = New System.Drawing.Point(495, 46)
        Me.BalanceGROUP.Name = "BalanceGROUP"
        Me.BalanceGROUP.Size = New System.Drawing.Size(121, 137)
        Me.BalanceGROUP.TabIndex = 14
        Me.BalanceGROUP.TabStop = False
        Me.BalanceGROUP.Text = "Balance Information"
        Me.BalanceGROUP.Visible = False
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.BalanceLink)
        Me.Panel1.Controls.Add(Me.BalanceLBL)
        Me.Panel1.Controls.Add(Me.Label35)
        Me.Panel1.Location = New System.Drawing.Point(3, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(117, 100)
        Me.Panel1.TabIndex = 10
        '
        'BalanceLink
        '
        Me.BalanceLink.AutoSize = True
        Me.BalanceLink.Location = New System.Drawing.Point(4, 66)
        Me.BalanceLink.Name = "BalanceLink"
        Me.BalanceLink.Size = New System.Drawing.Size(79, 13)
        Me.BalanceLink.TabIndex = 17
        Me.BalanceLink.TabStop = True
        Me.BalanceLink.Text = "Add to balance"
        '
        'BalanceLBL
        '
        Me.BalanceLBL.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BalanceLBL.Location = New System.Drawing.Point(51, 23)
        Me.BalanceLBL.Name = "BalanceLBL"
        Me.BalanceLBL.Size = New System.Drawing.Size(63, 13)
        Me.BalanceLBL.TabIndex = 12
        Me.BalanceLBL.Text = "$0.00"
        Me.BalanceLBL.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(4, 23)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(49, 13)
        Me.Label35.TabIndex = 11
        Me.Label35.Text = "Balance:"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(7, 101)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(87, 13)
        Me.LinkLabel2.TabIndex = 9
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Purchase tokens"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(109, 82)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(13, 13)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "1"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(7, 82)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(87, 13)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "Tokens Needed:"
        '
        'Label28
        '
        Me.Label28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label28.Location = New System.Drawing.Point(10, 75)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(120, 1)
        Me.Label28.TabIndex = 6
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(109, 56)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(13, 13)
        Me.Label29.TabIndex = 5
        Me.Label29.Text = "0"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(109, 37)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(13, 13)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "0"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(109, 15)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(13, 13)
        Me.Label31.TabIndex = 3
        Me.Label31.Text = "0"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(5, 56)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(91, 13)
        Me.Label32.TabIndex = 2
        Me.Label32.Text = "Tokens available:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(6, 37)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(72, 13)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "Tokens used:"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(5, 15)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(99, 13)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Tokens purchased:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.FilestosubmitLBX)
        Me.GroupBox5.Controls.Add(Me.AddFilesBTN)
        Me.GroupBox5.Controls.Add(Me.RemoveFilesBTN)
        Me.GroupBox5.Controls.Add(Me.ScanBTN)
        Me.GroupBox5.Controls.Add(Me.DuplexCHK)
        Me.GroupBox5.Location = New System.Drawing.Point(11, 189)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(606, 153)
        Me.GroupBox5.TabIndex = 43
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Files to submit with job:"
        '
        'FilestosubmitLBX
        '
        Me.FilestosubmitLBX.FormattingEnabled = True
        Me.FilestosubmitLBX.Location = New System.Drawing.Point(8, 13)
        Me.FilestosubmitLBX.Name = "FilestosubmitLBX"
        Me.FilestosubmitLBX.Size = New System.Drawing.Size(471, 134)
        Me.FilestosubmitLBX.TabIndex = 23
        '
        'AddFilesBTN
        '
        Me.AddFilesBTN.Location = New System.Drawing.Point(506, 13)
        Me.AddFilesBTN.Name = "AddFilesBTN"
        Me.AddFilesBTN.Size = New System.Drawing.Size(75, 23)
        Me.AddFilesBTN.TabIndex = 24
        Me.AddFilesBTN.Text = "&Add Files"
        Me.AddFilesBTN.UseVisualStyleBackColor = True
        '
        'RemoveFilesBTN
        '
        Me.RemoveFilesBTN.Location = New System.Drawing.Point(506, 124)
        Me.RemoveFilesBTN.Name = "RemoveFilesBTN"
        Me.RemoveFilesBTN.Size = New System.Drawing.Size(75, 23)
        Me.RemoveFilesBTN.TabIndex = 27
        Me.RemoveFilesBTN.Text = "Re&move"
        Me.RemoveFilesBTN.UseVisualStyleBackColor = True
        '
        'ScanBTN
        '
        Me.ScanBTN.Location = New System.Drawing.Point(506, 42)
        Me.ScanBTN.Name = "ScanBTN"
        Me.ScanBTN.Size = New System.Drawing.Size(75, 23)
        Me.ScanBTN.TabIndex = 25
        Me.ScanBTN.Text = "Sca&n"
        Me.ScanBTN.UseVisualStyleBackColor = True
        '
        'DuplexCHK
        '
        Me.DuplexCHK.Location = New System.Drawing.Point(515, 66)
        Me.DuplexCHK.Name = "DuplexCHK"
        Me.DuplexCHK.Size = New System.Drawing.Size(74, 32)
        Me.DuplexCHK.TabIndex = 26
        Me.DuplexCHK.Text = "Duplex Scanning"
        Me.DuplexCHK.UseVisualStyleBackColor = True
        '
        'VideoBTN
        '
        Me.VideoBTN.Image = CType(resources.GetObject("VideoBTN.Image"), System.Drawing.Image)
        Me.VideoBTN.Location = New System.Drawing.Point(583, 3)
        Me.VideoBTN.Name = "VideoBTN"
        Me.VideoBTN.Size = New System.Drawing.Size(33, 27)
        Me.VideoBTN.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.VideoBTN, "Show me!")
        Me.VideoBTN.UseVisualStyleBackColor = True
        '
        'ADDMBTN
        '
        Me.ADDMBTN.Location = New System.Drawing.Point(11, 477)
        Me.ADDMBTN.Name = "ADDMBTN"
        Me.ADDMBTN.Size = New System.Drawing.Size(75, 23)
        Me.ADDMBTN.TabIndex = 35
        Me.ADDMBTN.Text = "&Load DDM"
        Me.ADDMBTN.UseVisualStyleBackColor = True
        '
        'SubmitBTN
        '
        Me.SubmitBTN.Location = New System.Drawing.Point(516, 429)
        Me.SubmitBTN.Name = "SubmitBTN"
        Me.SubmitBTN.Size = New System.Drawing.Size(75, 23)
        Me.SubmitBTN.TabIndex = 37
        Me.SubmitBTN.Text = "&Submit"
        Me.SubmitBTN.UseVisualStyleBackColor = True
        '
        'WhichClientCMB
        '
        Me.WhichClientCMB.AllowDrop = True
        Me.WhichClientCMB.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.WhichClientCMB.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.WhichClientCMB.FormatString = "{200}"
        Me.WhichClientCMB.FormattingEnabled = True
        Me.WhichClientCMB.Location = New System.Drawing.Point(81, 9)
        Me.WhichClientCMB.Name = "WhichClientCMB"
        Me.WhichClientCMB.Size = New System.Drawing.Size(408, 21)
        Me.WhichClientCMB.Sorted = True
        Me.WhichClientCMB.TabIndex = 34
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(541, 477)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 33
        Me.Button2.Text = "E&xit"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(7, 12)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(68, 13)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Select client:"
        '
        'TokenGROUP
        '
        Me.TokenGROUP.Controls.Add(Me.BalanceLBL3)
        Me.TokenGROUP.Controls.Add(Me.Label10)
        Me.TokenGROUP.Controls.Add(Me.PurchaseLink)
        Me.TokenGROUP.Controls.Add(Me.TokensNeededLBL)
        Me.TokenGROUP.Controls.Add(Me.Label5)
        Me.TokenGROUP.Controls.Add(Me.Label6)
        Me.TokenGROUP.Controls.Add(Me.TokensLeftLBL)
        Me.TokenGROUP.Controls.Add(Me.TokensBoughtLBL)
        Me.TokenGROUP.Controls.Add(Me.Label9)
        Me.TokenGROUP.Controls.Add(Me.Label14)
        Me.TokenGROUP.Location = New System.Drawing.Point(495, 46)
        Me.TokenGROUP.Name = "TokenGROUP"
        Me.TokenGROUP.Size = New System.Drawing.Size(121, 122)
        Me.TokenGROUP.TabIndex = 13
        Me.TokenGROUP.TabStop = False
        Me.TokenGROUP.Text = "Token Information"
        Me.TokenGROUP.Visible = False
        '
        'BalanceLBL3
        '
        Me.BalanceLBL3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BalanceLBL3.Location = New System.Drawing.Point(77, 84)
        Me.BalanceLBL3.Name = "BalanceLBL3"
        Me.BalanceLBL3.Size = New System.Drawing.Size(43, 18)
        Me.BalanceLBL3.TabIndex = 13
        Me.BalanceLBL3.Text = "$0.00"
        Me.BalanceLBL3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 84)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Dollar balance:"
        '
        'PurchaseLink
        '
        Me.PurchaseLink.AutoSize = True
        Me.PurchaseLink.Location = New System.Drawing.Point(5, 101)
        Me.PurchaseLink.Name = "PurchaseLink"
        Me.PurchaseLink.Size = New System.Drawing.Size(79, 13)
        Me.PurchaseLink.TabIndex = 9
        Me.PurchaseLink.TabStop = True
        Me.PurchaseLink.Text = "Add to balance"
        '
        'TokensNeededLBL
        '
        Me.TokensNeededLBL.AutoSize = True
        Me.TokensNeededLBL.Location = New System.Drawing.Point(109, 57)
        Me.TokensNeededLBL.Name = "TokensNeededLBL"
        Me.TokensNeededLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensNeededLBL.TabIndex = 8
        Me.TokensNeededLBL.Text = "1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 57)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Tokens Needed:"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(10, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 1)
        Me.Label6.TabIndex = 6
        '
        'TokensLeftLBL
        '
        Me.TokensLeftLBL.AutoSize = True
        Me.TokensLeftLBL.Location = New System.Drawing.Point(109, 37)
        Me.TokensLeftLBL.Name = "TokensLeftLBL"
        Me.TokensLeftLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensLeftLBL.TabIndex = 5
        Me.TokensLeftLBL.Text = "0"
        '
        'TokensBoughtLBL
        '
        Me.TokensBoughtLBL.AutoSize = True
        Me.TokensBoughtLBL.Location = New System.Drawing.Point(109, 15)
        Me.TokensBoughtLBL.Name = "TokensBoughtLBL"
        Me.TokensBoughtLBL.Size = New System.Drawing.Size(13, 13)
        Me.TokensBoughtLBL.TabIndex = 3
        Me.TokensBoughtLBL.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 37)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Tokens available:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(99, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Tokens purchased:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PricingLink)
        Me.GroupBox3.Controls.Add(Me.PopulateRDO)
        Me.GroupBox3.Controls.Add(Me.TradesCHK)
        Me.GroupBox3.Controls.Add(Me.OrgLiteRDO)
        Me.GroupBox3.Controls.Add(Me.OrgRDO)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 46)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(479, 137)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Job Type"
        '
        'PricingLink
        '
        Me.PricingLink.AutoSize = True
        Me.PricingLink.Location = New System.Drawing.Point(413, 23)
        Me.PricingLink.Name = "PricingLink"
        Me.PricingLink.Size = New System.Drawing.Size(60, 13)
        Me.PricingLink.TabIndex = 18
        Me.PricingLink.TabStop = True
        Me.PricingLink.Text = "See pricing"
        '
        'PopulateRDO
        '
        Me.PopulateRDO.AutoSize = True
        Me.PopulateRDO.Location = New System.Drawing.Point(9, 67)
        Me.PopulateRDO.Name = "PopulateRDO"
        Me.PopulateRDO.Size = New System.Drawing.Size(262, 17)
        Me.PopulateRDO.TabIndex = 15
        Me.PopulateRDO.TabStop = True
        Me.PopulateRDO.Text = "Populate(Validated PDF output + Tax Data Import)"
        Me.PopulateRDO.UseVisualStyleBackColor = True
        '
        'TradesCHK
        '
        Me.TradesCHK.Location = New System.Drawing.Point(9, 90)
        Me.TradesCHK.Name = "TradesCHK"
        Me.TradesCHK.Size = New System.Drawing.Size(423, 32)
        Me.TradesCHK.TabIndex = 2
        Me.TradesCHK.Text = "Trades ADD-ON(Schedule D import file)(Not available with Organize Lite)"
        Me.TradesCHK.UseVisualStyleBackColor = True
        '
        'OrgLiteRDO
        '
        Me.OrgLiteRDO.AutoSize = True
        Me.OrgLiteRDO.Checked = True
        Me.OrgLiteRDO.Location = New System.Drawing.Point(9, 21)
        Me.OrgLiteRDO.Name = "OrgLiteRDO"
        Me.OrgLiteRDO.Size = New System.Drawing.Size(224, 17)
        Me.OrgLiteRDO.TabIndex = 14
        Me.OrgLiteRDO.TabStop = True
        Me.OrgLiteRDO.Text = "Organize Lite (Non-validated PDF Output) "
        Me.OrgLiteRDO.UseVisualStyleBackColor = True
        '
        'OrgRDO
        '
        Me.OrgRDO.AutoSize = True
        Me.OrgRDO.Location = New System.Drawing.Point(9, 44)
        Me.OrgRDO.Name = "OrgRDO"
        Me.OrgRDO.Size = New System.Drawing.Size(144, 17)
        Me.OrgRDO.TabIndex = 13
        Me.OrgRDO.TabStop = True
        Me.OrgRDO.Text = "Organize (Validated PDF)"
        Me.OrgRDO.UseVisualStyleBackColor = True
        '
        'StatusPAGE
        '
        Me.StatusPAGE.Controls.Add(Me.CSV)
        Me.StatusPAGE.Controls.Add(Me.BalanceGROUP2)
        Me.StatusPAGE.Controls.Add(Me.Label26)
        Me.StatusPAGE.Controls.Add(Me.Label25)
        Me.StatusPAGE.Controls.Add(Me.DownloadBTN)
        Me.StatusPAGE.Controls.Add(Me.RefreshBTN)
        Me.StatusPAGE.Controls.Add(Me.CheckAllCBK)
        Me.StatusPAGE.Controls.Add(Me.Label4)
        Me.StatusPAGE.Controls.Add(Me.ExitBTN)
        Me.StatusPAGE.Controls.Add(Me.ShowCompleteCHK)
        Me.StatusPAGE.Controls.Add(Me.JobsLVW)
        Me.StatusPAGE.Controls.Add(Me.TokenGROUP2)
        Me.StatusPAGE.Location = New System.Drawing.Point(4, 22)
        Me.StatusPAGE.Name = "StatusPAGE"
        Me.StatusPAGE.Padding = New System.Windows.Forms.Padding(3)
        Me.StatusPAGE.Size = New System.Drawing.Size(626, 533)
        Me.StatusPAGE.TabIndex = 0
        Me.StatusPAGE.Text = "Job Status"
        Me.StatusPAGE.UseVisualStyleBackColor = True
        '
        'CSV
        '
        Me.CSV.Location = New System.Drawing.Point(10, 473)
        Me.CSV.Name = "CSV"
        Me.CSV.Size = New System.Drawing.Size(75, 23)
        Me.CSV.TabIndex = 16
        Me.CSV.Text = "&Export"
        Me.CSV.UseVisualStyleBackColor = True
        '
        'BalanceGROUP2
        '
        Me.BalanceGROUP2.Controls.Add(Me.Panel2)
        Me.BalanceGROUP2.Location = New System.Drawing.Point(475, 6)
        Me.BalanceGROUP2.Name = "BalanceGROUP2"
        Me.BalanceGROUP2.Size = New System.Drawing.Size(145, 93)
        Me.BalanceGROUP2.TabIndex = 15
        Me.BalanceGROUP2.TabStop = False
        Me.BalanceGROUP2.Text = "Balance Information"
        Me.BalanceGROUP2.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.BalanceLINK2)
        Me.Panel2.Controls.Add(Me.BalanceLBL2)
        Me.Panel2.Controls.Add(Me.Label37)
        Me.Panel2.Location = New System.Drawing.Point(3, 11)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(136, 76)
        Me.Panel2.TabIndex = 10
        '
        'BalanceLINK2
        '
        Me.BalanceLINK2.AutoSize = True
        Me.BalanceLINK2.Location = New System.Drawing.Point(4, 48)
        Me.BalanceLINK2.Name = "BalanceLINK2"
        Me.BalanceLINK2.Size = New System.Drawing.Size(79, 13)
        Me.BalanceLINK2.TabIndex = 18
        Me.BalanceLINK2.TabStop = True
        Me.BalanceLINK2.Text = "Add to balance"
        '
        'BalanceLBL2
        '
        Me.BalanceLBL2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BalanceLBL2.Location = New System.Drawing.Point(59, 21)
        Me.BalanceLBL2.Name = "BalanceLBL2"
        Me.BalanceLBL2.Size = New System.Drawing.Size(68, 13)
        Me.BalanceLBL2.TabIndex = 12
        Me.BalanceLBL2.Text = "$0.00"
        Me.BalanceLBL2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(4, 23)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(49, 13)
        Me.Label37.TabIndex = 11
        Me.Label37.Text = "Balance:"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(6, 6)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(419, 35)
        Me.Label26.TabIndex = 11
        Me.Label26.Text = "Once a job is completed, it is available to download.  To show previously downloa" & _
    "ded jobs, clear the 'Hide downloaded jobs' box."
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(6, 6)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(0, 13)
        Me.Label25.TabIndex = 10
        '
        'SavedJobsCNTXT
        '
        Me.SavedJobsCNTXT.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadJobCNTXT, Me.RemoveJobCNTXT})
        Me.SavedJobsCNTXT.Name = "SavedJobsCNTXT"
        Me.SavedJobsCNTXT.Size = New System.Drawing.Size(126, 48)
        '
        'LoadJobCNTXT
        '
        Me.LoadJobCNTXT.Name = "LoadJobCNTXT"
        Me.LoadJobCNTXT.Size = New System.Drawing.Size(125, 22)
        Me.LoadJobCNTXT.Text = "Load/Edit"
        '
        'RemoveJobCNTXT
        '
        Me.RemoveJobCNTXT.Name = "RemoveJobCNTXT"
        Me.RemoveJobCNTXT.Size = New System.Drawing.Size(125, 22)
        Me.RemoveJobCNTXT.Text = "Remove"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(640, 193)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(341, 23)
        Me.Label21.TabIndex = 29
        Me.Label21.Text = "Step 5:  Click ""Save"" once all files have been added to this clients"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(640, 59)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(356, 13)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "Step 1:  Click ""Select Client"" to select or change which client needs a job."
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(640, 112)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(452, 34)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "Step 3: Select ""Add Files"" to browse for PDF documents; you may also select ""Scan" & _
    """ to scan client documents now."
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(640, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(452, 30)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Step 2: Select the job types desired (by default, all Jobs begin with Organize)  " & _
    "You may select Populate or Trades or both."
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(640, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(480, 34)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = resources.GetString("Label12.Text")
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(640, 155)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(452, 26)
        Me.Label20.TabIndex = 28
        Me.Label20.Text = "Step 4 (Optional):  To receive an e-mail once the job is complete, mark the box a" & _
    "nd enter your email address."
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(640, 216)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(452, 27)
        Me.Label22.TabIndex = 34
        Me.Label22.Text = "Step 6: Submit selected jobs.  You may unselect a job or right-click and delete a" & _
    " job that is not ready to submit."
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(640, 252)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(410, 49)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Once a job is completed, it is available to download.  To show previously downloa" & _
    "ded jobs, clear the ""Hide downloaded jobs"" box."
        '
        'AddFilesDLG
        '
        Me.AddFilesDLG.Filter = "PDF/JPG/PNG/JPEG files|*.pdf; *.jpg; *.png; *.jpeg"
        Me.AddFilesDLG.Multiselect = True
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerReportsProgress = True
        Me.BackgroundWorker2.WorkerSupportsCancellation = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Email Address"
        '
        'DortemexStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ExitBTN
        Me.ClientSize = New System.Drawing.Size(632, 534)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "DortemexStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DorteMex"
        Me.ReDownloadStrip.ResumeLayout(False)
        Me.TokenGROUP2.ResumeLayout(False)
        Me.TokenGROUP2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.BalanceGROUP.ResumeLayout(False)
        Me.BalanceGROUP.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.TokenGROUP.ResumeLayout(False)
        Me.TokenGROUP.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.StatusPAGE.ResumeLayout(False)
        Me.StatusPAGE.PerformLayout()
        Me.BalanceGROUP2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SavedJobsCNTXT.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

namespace GuestExchange
{
    partial class FrmOutgoing
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.ZALNETECAccountSetupLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.dgvOutgoingDetails = new System.Windows.Forms.DataGridView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miEditExpiration = new System.Windows.Forms.ToolStripMenuItem();
            this.miResendNotification = new System.Windows.Forms.ToolStripMenuItem();
            this.panelDetails = new System.Windows.Forms.Panel();
            this.label4 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panelGridMenu = new System.Windows.Forms.Panel();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.btnExportToExcel = new System.Windows.Forms.Button();
            this.btnResendNotification = new System.Windows.Forms.Button();
            this.btnEditExpiration = new System.Windows.Forms.Button();
            this.panelClientList = new System.Windows.Forms.Panel();
            this.dgvOutgoingSummary = new System.Windows.Forms.DataGridView();
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miDeleteExchange = new System.Windows.Forms.ToolStripMenuItem();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnDeleteOutgoingExchange = new System.Windows.Forms.Button();
            this.PanelTop = new System.Windows.Forms.Panel();
            this.label5 = new System.Windows.Forms.Label();
            this.cbStatus = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.cbPreparer = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.lblClientList = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.labelDownloadCode = new System.Windows.Forms.Label();
            this.txtMessage = new System.Windows.Forms.TextBox();
            this.txtMailTo = new System.Windows.Forms.TextBox();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.ZALNETECAccountSetupLayoutPanel.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvOutgoingDetails)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.panelDetails.SuspendLayout();
            this.panelGridMenu.SuspendLayout();
            this.panelClientList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvOutgoingSummary)).BeginInit();
            this.contextMenuStrip2.SuspendLayout();
            this.panel2.SuspendLayout();
            this.PanelTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // MessagesPadding
            // 
            this.MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPadding.Controls.Add(this.MessagesPanel);
            this.MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MessagesPadding.Location = new System.Drawing.Point(0, 0);
            this.MessagesPadding.Margin = new System.Windows.Forms.Padding(1);
            this.MessagesPadding.Name = "MessagesPadding";
            this.MessagesPadding.Padding = new System.Windows.Forms.Padding(6);
            this.MessagesPadding.Size = new System.Drawing.Size(1064, 660);
            this.MessagesPadding.TabIndex = 15;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPanel.Controls.Add(this.ZALNETECAccountSetupLayoutPanel);
            this.MessagesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPanel.Location = new System.Drawing.Point(6, 6);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(1052, 648);
            this.MessagesPanel.TabIndex = 0;
            // 
            // ZALNETECAccountSetupLayoutPanel
            // 
            this.ZALNETECAccountSetupLayoutPanel.AutoScroll = true;
            this.ZALNETECAccountSetupLayoutPanel.AutoSize = true;
            this.ZALNETECAccountSetupLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ZALNETECAccountSetupLayoutPanel.ColumnCount = 3;
            this.ZALNETECAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18F));
            this.ZALNETECAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57F));
            this.ZALNETECAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.ZALNETECAccountSetupLayoutPanel.Controls.Add(this.panel1, 0, 2);
            this.ZALNETECAccountSetupLayoutPanel.Controls.Add(this.panelClientList, 0, 1);
            this.ZALNETECAccountSetupLayoutPanel.Controls.Add(this.PanelTop, 0, 0);
            this.ZALNETECAccountSetupLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ZALNETECAccountSetupLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.ZALNETECAccountSetupLayoutPanel.Name = "ZALNETECAccountSetupLayoutPanel";
            this.ZALNETECAccountSetupLayoutPanel.RowCount = 1;
            this.ZALNETECAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69F));
            this.ZALNETECAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 275F));
            this.ZALNETECAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 249F));
            this.ZALNETECAccountSetupLayoutPanel.Size = new System.Drawing.Size(1052, 648);
            this.ZALNETECAccountSetupLayoutPanel.TabIndex = 0;
            // 
            // panel1
            // 
            this.ZALNETECAccountSetupLayoutPanel.SetColumnSpan(this.panel1, 3);
            this.panel1.Controls.Add(this.dgvOutgoingDetails);
            this.panel1.Controls.Add(this.panelDetails);
            this.panel1.Controls.Add(this.panelGridMenu);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(3, 347);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1046, 298);
            this.panel1.TabIndex = 30;
            // 
            // dgvOutgoingDetails
            // 
            this.dgvOutgoingDetails.AllowUserToAddRows = false;
            this.dgvOutgoingDetails.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
            this.dgvOutgoingDetails.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvOutgoingDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvOutgoingDetails.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvOutgoingDetails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvOutgoingDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvOutgoingDetails.Location = new System.Drawing.Point(326, 0);
            this.dgvOutgoingDetails.MultiSelect = false;
            this.dgvOutgoingDetails.Name = "dgvOutgoingDetails";
            this.dgvOutgoingDetails.ReadOnly = true;
            this.dgvOutgoingDetails.RowHeadersVisible = false;
            this.dgvOutgoingDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvOutgoingDetails.Size = new System.Drawing.Size(720, 257);
            this.dgvOutgoingDetails.TabIndex = 3;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miEditExpiration,
            this.miResendNotification});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(251, 48);
            // 
            // miEditExpiration
            // 
            this.miEditExpiration.Name = "miEditExpiration";
            this.miEditExpiration.Size = new System.Drawing.Size(250, 22);
            this.miEditExpiration.Text = "Edit Expiration";
            this.miEditExpiration.Click += new System.EventHandler(this.miEditClient_Click);
            // 
            // miResendNotification
            // 
            this.miResendNotification.Name = "miResendNotification";
            this.miResendNotification.Size = new System.Drawing.Size(250, 22);
            this.miResendNotification.Text = "Resend Notifiction Email to client";
            this.miResendNotification.Click += new System.EventHandler(this.miSendOrgEmail_Click);
            // 
            // panelDetails
            // 
            this.panelDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelDetails.Controls.Add(this.txtMailTo);
            this.panelDetails.Controls.Add(this.txtMessage);
            this.panelDetails.Controls.Add(this.labelDownloadCode);
            this.panelDetails.Controls.Add(this.label9);
            this.panelDetails.Controls.Add(this.label4);
            this.panelDetails.Controls.Add(this.label2);
            this.panelDetails.Controls.Add(this.label1);
            this.panelDetails.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelDetails.Location = new System.Drawing.Point(0, 0);
            this.panelDetails.Name = "panelDetails";
            this.panelDetails.Size = new System.Drawing.Size(326, 257);
            this.panelDetails.TabIndex = 4;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(8, 129);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(61, 13);
            this.label4.TabIndex = 2;
            this.label4.Text = "Message:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(8, 59);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(26, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "To:";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(4, 14);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(46, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Details";
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.Controls.Add(this.label8);
            this.panelGridMenu.Controls.Add(this.label7);
            this.panelGridMenu.Controls.Add(this.btnExportToExcel);
            this.panelGridMenu.Controls.Add(this.btnResendNotification);
            this.panelGridMenu.Controls.Add(this.btnEditExpiration);
            this.panelGridMenu.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelGridMenu.Location = new System.Drawing.Point(0, 257);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new System.Drawing.Size(1046, 41);
            this.panelGridMenu.TabIndex = 2;
            // 
            // label8
            // 
            this.label8.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(850, 11);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(98, 13);
            this.label8.TabIndex = 12;
            this.label8.Text = "Resend notification";
            // 
            // label7
            // 
            this.label7.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(637, 11);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(74, 13);
            this.label7.TabIndex = 11;
            this.label7.Text = "Edit Expiration";
            // 
            // btnExportToExcel
            // 
            this.btnExportToExcel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnExportToExcel.ForeColor = System.Drawing.SystemColors.Highlight;
            this.btnExportToExcel.Location = new System.Drawing.Point(74, 8);
            this.btnExportToExcel.Name = "btnExportToExcel";
            this.btnExportToExcel.Size = new System.Drawing.Size(144, 25);
            this.btnExportToExcel.TabIndex = 10;
            this.btnExportToExcel.Text = "Export to Excel";
            this.btnExportToExcel.UseVisualStyleBackColor = false;
            this.btnExportToExcel.Visible = false;
            // 
            // btnResendNotification
            // 
            this.btnResendNotification.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnResendNotification.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnResendNotification.Location = new System.Drawing.Point(954, 6);
            this.btnResendNotification.Name = "btnResendNotification";
            this.btnResendNotification.Size = new System.Drawing.Size(75, 23);
            this.btnResendNotification.TabIndex = 9;
            this.btnResendNotification.Text = "Resend Notification";
            this.btnResendNotification.UseVisualStyleBackColor = true;
            this.btnResendNotification.Click += new System.EventHandler(this.btnResendNotification_Click);
            // 
            // btnEditExpiration
            // 
            this.btnEditExpiration.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnEditExpiration.Location = new System.Drawing.Point(717, 6);
            this.btnEditExpiration.Name = "btnEditExpiration";
            this.btnEditExpiration.Size = new System.Drawing.Size(75, 23);
            this.btnEditExpiration.TabIndex = 8;
            this.btnEditExpiration.Text = "Edit Expiration";
            this.btnEditExpiration.UseVisualStyleBackColor = true;
            this.btnEditExpiration.Click += new System.EventHandler(this.btnEditExpiration_Click);
            // 
            // panelClientList
            // 
            this.ZALNETECAccountSetupLayoutPanel.SetColumnSpan(this.panelClientList, 3);
            this.panelClientList.Controls.Add(this.dgvOutgoingSummary);
            this.panelClientList.Controls.Add(this.panel2);
            this.panelClientList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelClientList.Location = new System.Drawing.Point(3, 72);
            this.panelClientList.Name = "panelClientList";
            this.panelClientList.Size = new System.Drawing.Size(1046, 269);
            this.panelClientList.TabIndex = 2;
            // 
            // dgvOutgoingSummary
            // 
            this.dgvOutgoingSummary.AllowUserToAddRows = false;
            this.dgvOutgoingSummary.AllowUserToDeleteRows = false;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.LightGray;
            this.dgvOutgoingSummary.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvOutgoingSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvOutgoingSummary.ContextMenuStrip = this.contextMenuStrip2;
            this.dgvOutgoingSummary.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvOutgoingSummary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvOutgoingSummary.Location = new System.Drawing.Point(0, 0);
            this.dgvOutgoingSummary.MultiSelect = false;
            this.dgvOutgoingSummary.Name = "dgvOutgoingSummary";
            this.dgvOutgoingSummary.ReadOnly = true;
            this.dgvOutgoingSummary.RowHeadersVisible = false;
            this.dgvOutgoingSummary.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvOutgoingSummary.Size = new System.Drawing.Size(1046, 228);
            this.dgvOutgoingSummary.TabIndex = 0;
            this.dgvOutgoingSummary.SelectionChanged += new System.EventHandler(this.dgvOutgoingSummary_SelectionChanged);
            this.dgvOutgoingSummary.SortCompare += new System.Windows.Forms.DataGridViewSortCompareEventHandler(this.dgvClientList_SortCompare);
            // 
            // contextMenuStrip2
            // 
            this.contextMenuStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miDeleteExchange});
            this.contextMenuStrip2.Name = "contextMenuStrip1";
            this.contextMenuStrip2.Size = new System.Drawing.Size(183, 26);
            // 
            // miDeleteExchange
            // 
            this.miDeleteExchange.Name = "miDeleteExchange";
            this.miDeleteExchange.Size = new System.Drawing.Size(182, 22);
            this.miDeleteExchange.Text = "Delete this exchange";
            this.miDeleteExchange.ToolTipText = "Delete Exchange.";
            this.miDeleteExchange.Click += new System.EventHandler(this.miDeleteExchange_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.btnDeleteOutgoingExchange);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(0, 228);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(1046, 41);
            this.panel2.TabIndex = 3;
            // 
            // btnDeleteOutgoingExchange
            // 
            this.btnDeleteOutgoingExchange.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDeleteOutgoingExchange.Location = new System.Drawing.Point(954, 6);
            this.btnDeleteOutgoingExchange.Name = "btnDeleteOutgoingExchange";
            this.btnDeleteOutgoingExchange.Size = new System.Drawing.Size(75, 23);
            this.btnDeleteOutgoingExchange.TabIndex = 13;
            this.btnDeleteOutgoingExchange.Text = "Delete Exchange";
            this.btnDeleteOutgoingExchange.UseVisualStyleBackColor = true;
            this.btnDeleteOutgoingExchange.Click += new System.EventHandler(this.btnDeleteOutgoingExchange_Click);
            // 
            // PanelTop
            // 
            this.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ZALNETECAccountSetupLayoutPanel.SetColumnSpan(this.PanelTop, 3);
            this.PanelTop.Controls.Add(this.label5);
            this.PanelTop.Controls.Add(this.cbStatus);
            this.PanelTop.Controls.Add(this.label6);
            this.PanelTop.Controls.Add(this.cbPreparer);
            this.PanelTop.Controls.Add(this.label3);
            this.PanelTop.Controls.Add(this.textBox1);
            this.PanelTop.Controls.Add(this.lblClientList);
            this.PanelTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.PanelTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.PanelTop.Location = new System.Drawing.Point(3, 3);
            this.PanelTop.Name = "PanelTop";
            this.PanelTop.Size = new System.Drawing.Size(1046, 63);
            this.PanelTop.TabIndex = 0;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(537, 37);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(40, 13);
            this.label5.TabIndex = 52;
            this.label5.Text = "Status:";
            // 
            // cbStatus
            // 
            this.cbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbStatus.FormattingEnabled = true;
            this.cbStatus.Location = new System.Drawing.Point(583, 34);
            this.cbStatus.Name = "cbStatus";
            this.cbStatus.Size = new System.Drawing.Size(130, 21);
            this.cbStatus.TabIndex = 51;
            this.cbStatus.SelectedIndexChanged += new System.EventHandler(this.cbStatus_SelectedIndexChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new System.Drawing.Point(330, 37);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(50, 13);
            this.label6.TabIndex = 50;
            this.label6.Text = "Preparer:";
            // 
            // cbPreparer
            // 
            this.cbPreparer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPreparer.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbPreparer.FormattingEnabled = true;
            this.cbPreparer.Location = new System.Drawing.Point(391, 34);
            this.cbPreparer.Name = "cbPreparer";
            this.cbPreparer.Size = new System.Drawing.Size(130, 21);
            this.cbPreparer.TabIndex = 49;
            this.cbPreparer.SelectedIndexChanged += new System.EventHandler(this.cbPreparer_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(17, 37);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(44, 13);
            this.label3.TabIndex = 44;
            this.label3.Text = "Search:";
            // 
            // textBox1
            // 
            this.textBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBox1.Location = new System.Drawing.Point(73, 34);
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new System.Drawing.Size(233, 20);
            this.textBox1.TabIndex = 43;
            this.textBox1.TextChanged += new System.EventHandler(this.textBox1_TextChanged);
            // 
            // lblClientList
            // 
            this.lblClientList.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClientList.Location = new System.Drawing.Point(3, 2);
            this.lblClientList.Name = "lblClientList";
            this.lblClientList.Size = new System.Drawing.Size(231, 19);
            this.lblClientList.TabIndex = 21;
            this.lblClientList.Text = "Outgoing File Summary";
            this.lblClientList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label9.Location = new System.Drawing.Point(8, 36);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(100, 13);
            this.label9.TabIndex = 5;
            this.label9.Text = "Download Code:";
            this.label9.Click += new System.EventHandler(this.label9_Click);
            // 
            // labelDownloadCode
            // 
            this.labelDownloadCode.Location = new System.Drawing.Point(117, 36);
            this.labelDownloadCode.Name = "labelDownloadCode";
            this.labelDownloadCode.Size = new System.Drawing.Size(100, 13);
            this.labelDownloadCode.TabIndex = 6;
            // 
            // txtMessage
            // 
            this.txtMessage.Location = new System.Drawing.Point(73, 130);
            this.txtMessage.Multiline = true;
            this.txtMessage.Name = "txtMessage";
            this.txtMessage.ReadOnly = true;
            this.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtMessage.Size = new System.Drawing.Size(239, 62);
            this.txtMessage.TabIndex = 7;
            // 
            // txtMailTo
            // 
            this.txtMailTo.Location = new System.Drawing.Point(73, 58);
            this.txtMailTo.Multiline = true;
            this.txtMailTo.Name = "txtMailTo";
            this.txtMailTo.ReadOnly = true;
            this.txtMailTo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtMailTo.Size = new System.Drawing.Size(239, 62);
            this.txtMailTo.TabIndex = 8;
            // 
            // FrmOutgoing
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1064, 660);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmOutgoing";
            this.Text = "FrmClientSetup";
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.ZALNETECAccountSetupLayoutPanel.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvOutgoingDetails)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.panelDetails.ResumeLayout(false);
            this.panelDetails.PerformLayout();
            this.panelGridMenu.ResumeLayout(false);
            this.panelGridMenu.PerformLayout();
            this.panelClientList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvOutgoingSummary)).EndInit();
            this.contextMenuStrip2.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel ZALNETECAccountSetupLayoutPanel;
        private System.Windows.Forms.Panel panelClientList;
        internal System.Windows.Forms.Panel PanelTop;
        private System.Windows.Forms.Label lblClientList;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.DataGridView dgvOutgoingSummary;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem miEditExpiration;
        private System.Windows.Forms.ToolStripMenuItem miResendNotification;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ComboBox cbStatus;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbPreparer;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panelGridMenu;
        private System.Windows.Forms.Button btnDeleteOutgoingExchange;
        private System.Windows.Forms.Button btnExportToExcel;
        private System.Windows.Forms.Button btnResendNotification;
        private System.Windows.Forms.Button btnEditExpiration;
        private System.Windows.Forms.DataGridView dgvOutgoingDetails;
        private System.Windows.Forms.Panel panelDetails;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip2;
        private System.Windows.Forms.ToolStripMenuItem miDeleteExchange;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label labelDownloadCode;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox txtMessage;
        private System.Windows.Forms.TextBox txtMailTo;
    }
}

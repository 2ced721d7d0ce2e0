namespace GuestExchange
{
    partial class FrmIncoming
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
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miDeleteFiles = new System.Windows.Forms.ToolStripMenuItem();
            this.miDownloadFiles = new System.Windows.Forms.ToolStripMenuItem();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.SFPAccountSetupLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.dgvOutgoingDetails = new System.Windows.Forms.DataGridView();
            this.panelDetails = new System.Windows.Forms.Panel();
            this.labelMessage = new System.Windows.Forms.Label();
            this.labelTo = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panelGridMenu = new System.Windows.Forms.Panel();
            this.label7 = new System.Windows.Forms.Label();
            this.chkboxShowFileDownload = new System.Windows.Forms.CheckBox();
            this.btnExportToExcel = new System.Windows.Forms.Button();
            this.btnDownloadFiles = new System.Windows.Forms.Button();
            this.btnDeleteFiles = new System.Windows.Forms.Button();
            this.panelClientList = new System.Windows.Forms.Panel();
            this.dgvIncomingSummary = new System.Windows.Forms.DataGridView();
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miDeleteExchange = new System.Windows.Forms.ToolStripMenuItem();
            this.panel2 = new System.Windows.Forms.Panel();
            this.btnDeleteExchange = new System.Windows.Forms.Button();
            this.PanelTop = new System.Windows.Forms.Panel();
            this.label5 = new System.Windows.Forms.Label();
            this.cbStatus = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.cbPreparer = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.lblClientList = new System.Windows.Forms.Label();
            this.contextMenuStrip1.SuspendLayout();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.SFPAccountSetupLayoutPanel.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvOutgoingDetails)).BeginInit();
            this.panelDetails.SuspendLayout();
            this.panelGridMenu.SuspendLayout();
            this.panelClientList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvIncomingSummary)).BeginInit();
            this.contextMenuStrip2.SuspendLayout();
            this.panel2.SuspendLayout();
            this.PanelTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miDeleteFiles,
            this.miDownloadFiles});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(161, 48);
            // 
            // miDeleteFiles
            // 
            this.miDeleteFiles.Name = "miDeleteFiles";
            this.miDeleteFiles.Size = new System.Drawing.Size(160, 22);
            this.miDeleteFiles.Text = "Delete file(s)";
            this.miDeleteFiles.ToolTipText = "Select a file or files (ctrl-left mouse click) to delete.";
            this.miDeleteFiles.Click += new System.EventHandler(this.miDeleteFiles_Click_1);
            // 
            // miDownloadFiles
            // 
            this.miDownloadFiles.Name = "miDownloadFiles";
            this.miDownloadFiles.Size = new System.Drawing.Size(160, 22);
            this.miDownloadFiles.Text = "Download file(s)";
            this.miDownloadFiles.ToolTipText = "Select a file or files (ctrl-left mouse click) to download to your local drive.";
            this.miDownloadFiles.Click += new System.EventHandler(this.miDownloadFiles_Click);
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
            this.MessagesPadding.Size = new System.Drawing.Size(873, 742);
            this.MessagesPadding.TabIndex = 16;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPanel.Controls.Add(this.SFPAccountSetupLayoutPanel);
            this.MessagesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPanel.Location = new System.Drawing.Point(6, 6);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(861, 730);
            this.MessagesPanel.TabIndex = 0;
            // 
            // SFPAccountSetupLayoutPanel
            // 
            this.SFPAccountSetupLayoutPanel.AutoScroll = true;
            this.SFPAccountSetupLayoutPanel.AutoSize = true;
            this.SFPAccountSetupLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.SFPAccountSetupLayoutPanel.ColumnCount = 3;
            this.SFPAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18F));
            this.SFPAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57F));
            this.SFPAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.SFPAccountSetupLayoutPanel.Controls.Add(this.panel1, 0, 2);
            this.SFPAccountSetupLayoutPanel.Controls.Add(this.panelClientList, 0, 1);
            this.SFPAccountSetupLayoutPanel.Controls.Add(this.PanelTop, 0, 0);
            this.SFPAccountSetupLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SFPAccountSetupLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.SFPAccountSetupLayoutPanel.Name = "SFPAccountSetupLayoutPanel";
            this.SFPAccountSetupLayoutPanel.RowCount = 1;
            this.SFPAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69F));
            this.SFPAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 320F));
            this.SFPAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 204F));
            this.SFPAccountSetupLayoutPanel.Size = new System.Drawing.Size(861, 730);
            this.SFPAccountSetupLayoutPanel.TabIndex = 0;
            // 
            // panel1
            // 
            this.SFPAccountSetupLayoutPanel.SetColumnSpan(this.panel1, 3);
            this.panel1.Controls.Add(this.dgvOutgoingDetails);
            this.panel1.Controls.Add(this.panelDetails);
            this.panel1.Controls.Add(this.panelGridMenu);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(3, 392);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(855, 335);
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
            this.dgvOutgoingDetails.Location = new System.Drawing.Point(307, 0);
            this.dgvOutgoingDetails.Name = "dgvOutgoingDetails";
            this.dgvOutgoingDetails.ReadOnly = true;
            this.dgvOutgoingDetails.RowHeadersVisible = false;
            this.dgvOutgoingDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvOutgoingDetails.Size = new System.Drawing.Size(548, 294);
            this.dgvOutgoingDetails.TabIndex = 3;
            // 
            // panelDetails
            // 
            this.panelDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelDetails.Controls.Add(this.labelMessage);
            this.panelDetails.Controls.Add(this.labelTo);
            this.panelDetails.Controls.Add(this.label4);
            this.panelDetails.Controls.Add(this.label2);
            this.panelDetails.Controls.Add(this.label1);
            this.panelDetails.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelDetails.Location = new System.Drawing.Point(0, 0);
            this.panelDetails.Name = "panelDetails";
            this.panelDetails.Size = new System.Drawing.Size(307, 294);
            this.panelDetails.TabIndex = 4;
            // 
            // labelMessage
            // 
            this.labelMessage.Location = new System.Drawing.Point(77, 147);
            this.labelMessage.Name = "labelMessage";
            this.labelMessage.Size = new System.Drawing.Size(218, 101);
            this.labelMessage.TabIndex = 4;
            // 
            // labelTo
            // 
            this.labelTo.Location = new System.Drawing.Point(77, 46);
            this.labelTo.Name = "labelTo";
            this.labelTo.Size = new System.Drawing.Size(218, 91);
            this.labelTo.TabIndex = 3;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(8, 147);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(61, 13);
            this.label4.TabIndex = 2;
            this.label4.Text = "Message:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(8, 46);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(38, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "From:";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(4, 14);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(46, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Details";
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.Controls.Add(this.label7);
            this.panelGridMenu.Controls.Add(this.chkboxShowFileDownload);
            this.panelGridMenu.Controls.Add(this.btnExportToExcel);
            this.panelGridMenu.Controls.Add(this.btnDownloadFiles);
            this.panelGridMenu.Controls.Add(this.btnDeleteFiles);
            this.panelGridMenu.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelGridMenu.Location = new System.Drawing.Point(0, 294);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new System.Drawing.Size(855, 41);
            this.panelGridMenu.TabIndex = 2;
            // 
            // label7
            // 
            this.label7.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(647, 11);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(34, 13);
            this.label7.TabIndex = 12;
            this.label7.Text = "File(s)";
            // 
            // chkboxShowFileDownload
            // 
            this.chkboxShowFileDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.chkboxShowFileDownload.AutoSize = true;
            this.chkboxShowFileDownload.Location = new System.Drawing.Point(88, 10);
            this.chkboxShowFileDownload.Name = "chkboxShowFileDownload";
            this.chkboxShowFileDownload.Size = new System.Drawing.Size(68, 17);
            this.chkboxShowFileDownload.TabIndex = 11;
            this.chkboxShowFileDownload.Text = "View File";
            this.chkboxShowFileDownload.UseVisualStyleBackColor = true;
            this.chkboxShowFileDownload.Visible = false;
            // 
            // btnExportToExcel
            // 
            this.btnExportToExcel.Location = new System.Drawing.Point(7, 6);
            this.btnExportToExcel.Name = "btnExportToExcel";
            this.btnExportToExcel.Size = new System.Drawing.Size(75, 23);
            this.btnExportToExcel.TabIndex = 10;
            this.btnExportToExcel.Text = "Export Excel";
            this.btnExportToExcel.UseVisualStyleBackColor = true;
            this.btnExportToExcel.Visible = false;
            // 
            // btnDownloadFiles
            // 
            this.btnDownloadFiles.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDownloadFiles.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnDownloadFiles.Location = new System.Drawing.Point(768, 6);
            this.btnDownloadFiles.Name = "btnDownloadFiles";
            this.btnDownloadFiles.Size = new System.Drawing.Size(75, 23);
            this.btnDownloadFiles.TabIndex = 9;
            this.btnDownloadFiles.Text = "Download File(s)";
            this.btnDownloadFiles.UseVisualStyleBackColor = true;
            this.btnDownloadFiles.Click += new System.EventHandler(this.btnDownloadFiles_Click);
            // 
            // btnDeleteFiles
            // 
            this.btnDeleteFiles.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDeleteFiles.Location = new System.Drawing.Point(687, 6);
            this.btnDeleteFiles.Name = "btnDeleteFiles";
            this.btnDeleteFiles.Size = new System.Drawing.Size(75, 23);
            this.btnDeleteFiles.TabIndex = 8;
            this.btnDeleteFiles.Text = "Delete File(s)";
            this.btnDeleteFiles.UseVisualStyleBackColor = true;
            this.btnDeleteFiles.Click += new System.EventHandler(this.btnDeleteFiles_Click);
            // 
            // panelClientList
            // 
            this.SFPAccountSetupLayoutPanel.SetColumnSpan(this.panelClientList, 3);
            this.panelClientList.Controls.Add(this.dgvIncomingSummary);
            this.panelClientList.Controls.Add(this.panel2);
            this.panelClientList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelClientList.Location = new System.Drawing.Point(3, 72);
            this.panelClientList.Name = "panelClientList";
            this.panelClientList.Size = new System.Drawing.Size(855, 314);
            this.panelClientList.TabIndex = 2;
            // 
            // dgvIncomingSummary
            // 
            this.dgvIncomingSummary.AllowUserToAddRows = false;
            this.dgvIncomingSummary.AllowUserToDeleteRows = false;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.LightGray;
            this.dgvIncomingSummary.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvIncomingSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvIncomingSummary.ContextMenuStrip = this.contextMenuStrip2;
            this.dgvIncomingSummary.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvIncomingSummary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvIncomingSummary.Location = new System.Drawing.Point(0, 0);
            this.dgvIncomingSummary.MultiSelect = false;
            this.dgvIncomingSummary.Name = "dgvIncomingSummary";
            this.dgvIncomingSummary.ReadOnly = true;
            this.dgvIncomingSummary.RowHeadersVisible = false;
            this.dgvIncomingSummary.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvIncomingSummary.Size = new System.Drawing.Size(855, 273);
            this.dgvIncomingSummary.TabIndex = 0;
            this.dgvIncomingSummary.SelectionChanged += new System.EventHandler(this.dgvIncomingSummary_SelectionChanged);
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
            this.panel2.Controls.Add(this.btnDeleteExchange);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel2.Location = new System.Drawing.Point(0, 273);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(855, 41);
            this.panel2.TabIndex = 3;
            // 
            // btnDeleteExchange
            // 
            this.btnDeleteExchange.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDeleteExchange.Location = new System.Drawing.Point(768, 6);
            this.btnDeleteExchange.Name = "btnDeleteExchange";
            this.btnDeleteExchange.Size = new System.Drawing.Size(75, 23);
            this.btnDeleteExchange.TabIndex = 13;
            this.btnDeleteExchange.Text = "Delete Exchange";
            this.btnDeleteExchange.UseVisualStyleBackColor = true;
            this.btnDeleteExchange.Click += new System.EventHandler(this.btnDeleteExchange_Click);
            // 
            // PanelTop
            // 
            this.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPAccountSetupLayoutPanel.SetColumnSpan(this.PanelTop, 3);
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
            this.PanelTop.Size = new System.Drawing.Size(855, 63);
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
            this.textBox1.TextChanged += new System.EventHandler(this.textBox1_TextChanged_1);
            // 
            // lblClientList
            // 
            this.lblClientList.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClientList.Location = new System.Drawing.Point(3, 2);
            this.lblClientList.Name = "lblClientList";
            this.lblClientList.Size = new System.Drawing.Size(231, 19);
            this.lblClientList.TabIndex = 21;
            this.lblClientList.Text = "Incoming File Summary";
            this.lblClientList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FrmIncoming
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(873, 742);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmIncoming";
            this.Text = "FrmEmployeeSetup";
            this.contextMenuStrip1.ResumeLayout(false);
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.SFPAccountSetupLayoutPanel.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvOutgoingDetails)).EndInit();
            this.panelDetails.ResumeLayout(false);
            this.panelDetails.PerformLayout();
            this.panelGridMenu.ResumeLayout(false);
            this.panelGridMenu.PerformLayout();
            this.panelClientList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvIncomingSummary)).EndInit();
            this.contextMenuStrip2.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem miDeleteFiles;
        private System.Windows.Forms.ToolStripMenuItem miDownloadFiles;
        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel SFPAccountSetupLayoutPanel;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.DataGridView dgvOutgoingDetails;
        private System.Windows.Forms.Panel panelDetails;
        private System.Windows.Forms.Label labelMessage;
        private System.Windows.Forms.Label labelTo;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panelGridMenu;
        private System.Windows.Forms.Button btnExportToExcel;
        private System.Windows.Forms.Button btnDownloadFiles;
        private System.Windows.Forms.Button btnDeleteFiles;
        private System.Windows.Forms.Panel panelClientList;
        private System.Windows.Forms.DataGridView dgvIncomingSummary;
        internal System.Windows.Forms.Panel PanelTop;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ComboBox cbStatus;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbPreparer;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.Label lblClientList;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button btnDeleteExchange;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip2;
        private System.Windows.Forms.ToolStripMenuItem miDeleteExchange;
        private System.Windows.Forms.CheckBox chkboxShowFileDownload;
        private System.Windows.Forms.Label label7;
    }
}

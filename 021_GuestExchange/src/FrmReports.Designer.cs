namespace GuestExchange
{
    partial class FrmReports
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.SFPReportLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelReportList = new System.Windows.Forms.Panel();
            this.dgvReportList = new System.Windows.Forms.DataGridView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miEditClient = new System.Windows.Forms.ToolStripMenuItem();
            this.panelGridMenu = new System.Windows.Forms.Panel();
            this.btnExcel = new System.Windows.Forms.Button();
            this.btnOpenFileLocation = new System.Windows.Forms.Button();
            this.PanelTop = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.cbAction = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cbDefaultClientView = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.lblClientList = new System.Windows.Forms.Label();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.SFPReportLayoutPanel.SuspendLayout();
            this.panelReportList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvReportList)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.panelGridMenu.SuspendLayout();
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
            this.MessagesPadding.Size = new System.Drawing.Size(821, 575);
            this.MessagesPadding.TabIndex = 17;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.MessagesPanel.Controls.Add(this.SFPReportLayoutPanel);
            this.MessagesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPanel.Location = new System.Drawing.Point(6, 6);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(809, 563);
            this.MessagesPanel.TabIndex = 0;
            // 
            // SFPReportLayoutPanel
            // 
            this.SFPReportLayoutPanel.AutoSize = true;
            this.SFPReportLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.SFPReportLayoutPanel.ColumnCount = 3;
            this.SFPReportLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18F));
            this.SFPReportLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57F));
            this.SFPReportLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.SFPReportLayoutPanel.Controls.Add(this.panelReportList, 0, 1);
            this.SFPReportLayoutPanel.Controls.Add(this.PanelTop, 0, 0);
            this.SFPReportLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SFPReportLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.SFPReportLayoutPanel.Name = "SFPReportLayoutPanel";
            this.SFPReportLayoutPanel.RowCount = 2;
            this.SFPReportLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.SFPReportLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 360F));
            this.SFPReportLayoutPanel.Size = new System.Drawing.Size(809, 563);
            this.SFPReportLayoutPanel.TabIndex = 0;
            // 
            // panelReportList
            // 
            this.panelReportList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPReportLayoutPanel.SetColumnSpan(this.panelReportList, 3);
            this.panelReportList.Controls.Add(this.dgvReportList);
            this.panelReportList.Controls.Add(this.panelGridMenu);
            this.panelReportList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelReportList.Location = new System.Drawing.Point(3, 103);
            this.panelReportList.Name = "panelReportList";
            this.panelReportList.Size = new System.Drawing.Size(803, 457);
            this.panelReportList.TabIndex = 2;
            // 
            // dgvReportList
            // 
            this.dgvReportList.AllowUserToAddRows = false;
            this.dgvReportList.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
            this.dgvReportList.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvReportList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvReportList.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvReportList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvReportList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvReportList.Location = new System.Drawing.Point(0, 0);
            this.dgvReportList.MultiSelect = false;
            this.dgvReportList.Name = "dgvReportList";
            this.dgvReportList.ReadOnly = true;
            this.dgvReportList.RowHeadersVisible = false;
            this.dgvReportList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvReportList.Size = new System.Drawing.Size(801, 414);
            this.dgvReportList.TabIndex = 0;
            this.dgvReportList.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvReportList_CellClick);
            this.dgvReportList.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dgvReportList_DataBindingComplete);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miEditClient});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(169, 26);
            // 
            // miEditClient
            // 
            this.miEditClient.Name = "miEditClient";
            this.miEditClient.Size = new System.Drawing.Size(168, 22);
            this.miEditClient.Text = "Open file location";
            this.miEditClient.Click += new System.EventHandler(this.miEditClient_Click);
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.Controls.Add(this.btnExcel);
            this.panelGridMenu.Controls.Add(this.btnOpenFileLocation);
            this.panelGridMenu.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelGridMenu.Location = new System.Drawing.Point(0, 414);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new System.Drawing.Size(801, 41);
            this.panelGridMenu.TabIndex = 1;
            // 
            // btnExcel
            // 
            this.btnExcel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExcel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnExcel.ForeColor = System.Drawing.SystemColors.Highlight;
            this.btnExcel.Location = new System.Drawing.Point(621, 8);
            this.btnExcel.Name = "btnExcel";
            this.btnExcel.Size = new System.Drawing.Size(151, 25);
            this.btnExcel.TabIndex = 13;
            this.btnExcel.Text = "Send to Excel";
            this.btnExcel.UseVisualStyleBackColor = false;
            this.btnExcel.Click += new System.EventHandler(this.btnExcel_Click);
            // 
            // btnOpenFileLocation
            // 
            this.btnOpenFileLocation.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnOpenFileLocation.ForeColor = System.Drawing.SystemColors.Highlight;
            this.btnOpenFileLocation.Location = new System.Drawing.Point(83, 8);
            this.btnOpenFileLocation.Name = "btnOpenFileLocation";
            this.btnOpenFileLocation.Size = new System.Drawing.Size(151, 25);
            this.btnOpenFileLocation.TabIndex = 12;
            this.btnOpenFileLocation.Text = "Open file location";
            this.btnOpenFileLocation.UseVisualStyleBackColor = false;
            this.btnOpenFileLocation.Visible = false;
            this.btnOpenFileLocation.Click += new System.EventHandler(this.btnOpenFileLocation_Click);
            // 
            // PanelTop
            // 
            this.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPReportLayoutPanel.SetColumnSpan(this.PanelTop, 3);
            this.PanelTop.Controls.Add(this.label2);
            this.PanelTop.Controls.Add(this.cbAction);
            this.PanelTop.Controls.Add(this.label1);
            this.PanelTop.Controls.Add(this.cbDefaultClientView);
            this.PanelTop.Controls.Add(this.label3);
            this.PanelTop.Controls.Add(this.textBox1);
            this.PanelTop.Controls.Add(this.lblClientList);
            this.PanelTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.PanelTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.PanelTop.Location = new System.Drawing.Point(3, 3);
            this.PanelTop.Name = "PanelTop";
            this.PanelTop.Size = new System.Drawing.Size(803, 89);
            this.PanelTop.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(466, 36);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(40, 13);
            this.label2.TabIndex = 48;
            this.label2.Text = "Action:";
            // 
            // cbAction
            // 
            this.cbAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbAction.FormattingEnabled = true;
            this.cbAction.Location = new System.Drawing.Point(509, 33);
            this.cbAction.Name = "cbAction";
            this.cbAction.Size = new System.Drawing.Size(130, 21);
            this.cbAction.TabIndex = 47;
            this.cbAction.SelectedIndexChanged += new System.EventHandler(this.cbAction_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(299, 36);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(25, 13);
            this.label1.TabIndex = 46;
            this.label1.Text = "For:";
            // 
            // cbDefaultClientView
            // 
            this.cbDefaultClientView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbDefaultClientView.FormattingEnabled = true;
            this.cbDefaultClientView.Location = new System.Drawing.Point(330, 33);
            this.cbDefaultClientView.Name = "cbDefaultClientView";
            this.cbDefaultClientView.Size = new System.Drawing.Size(130, 21);
            this.cbDefaultClientView.TabIndex = 45;
            this.cbDefaultClientView.SelectedIndexChanged += new System.EventHandler(this.cbDefaultClientView_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(3, 37);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(44, 13);
            this.label3.TabIndex = 44;
            this.label3.Text = "Search:";
            this.label3.Click += new System.EventHandler(this.label3_Click);
            // 
            // textBox1
            // 
            this.textBox1.Location = new System.Drawing.Point(53, 34);
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new System.Drawing.Size(233, 20);
            this.textBox1.TabIndex = 43;
            this.textBox1.TextChanged += new System.EventHandler(this.textBox1_TextChanged);
            this.textBox1.Enter += new System.EventHandler(this.textBox1_Enter);
            this.textBox1.MouseHover += new System.EventHandler(this.textBox1_MouseHover);
            // 
            // lblClientList
            // 
            this.lblClientList.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClientList.Location = new System.Drawing.Point(3, 2);
            this.lblClientList.Name = "lblClientList";
            this.lblClientList.Size = new System.Drawing.Size(231, 19);
            this.lblClientList.TabIndex = 21;
            this.lblClientList.Text = "File Reports";
            this.lblClientList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FrmReports
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(821, 575);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmReports";
            this.Text = "FrmmAccountBillingSetup";
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.SFPReportLayoutPanel.ResumeLayout(false);
            this.panelReportList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvReportList)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.panelGridMenu.ResumeLayout(false);
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem miEditClient;
        private System.Windows.Forms.TableLayoutPanel SFPReportLayoutPanel;
        private System.Windows.Forms.Panel panelReportList;
        private System.Windows.Forms.DataGridView dgvReportList;
        private System.Windows.Forms.Panel panelGridMenu;
        private System.Windows.Forms.Button btnOpenFileLocation;
        internal System.Windows.Forms.Panel PanelTop;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.Label lblClientList;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbAction;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbDefaultClientView;
        private System.Windows.Forms.Button btnExcel;
    }
}

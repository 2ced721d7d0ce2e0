namespace BackupRestore {
    partial class AutomaticBackupStatusWindow {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button backupNowButton;
        private System.Windows.Forms.Button hideWindowButton;
        private System.Windows.Forms.TableLayoutPanel contentGrid;
        private System.Windows.Forms.Label lastSuccessfulBackupText;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label lastBackupText;
        private System.Windows.Forms.Label nextBackupText;
        private System.Windows.Forms.Label lastBackupResultText;
        private System.Windows.Forms.Label errorLabelText;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.TextBox backupOutputToFSText;
        private System.Windows.Forms.Label backupToSFPLabel;
        private System.Windows.Forms.Label lastSuccessfulBackupLabel;
        private System.Windows.Forms.Label lastSuccessfulOutputToLabel;
        private System.Windows.Forms.Label lastBackupResultLabel;
        private System.Windows.Forms.Button closeButton;
        private System.Windows.Forms.LinkLabel backupOutputToFSOpenLink;
        private System.Windows.Forms.Label sfpErrorLabel;
        private System.Windows.Forms.LinkLabel sfpRetryLink;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lastBackupResultLabel = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.backupNowButton = new System.Windows.Forms.Button();
            this.hideWindowButton = new System.Windows.Forms.Button();
            this.closeButton = new System.Windows.Forms.Button();
            this.contentGrid = new System.Windows.Forms.TableLayoutPanel();
            this.label2 = new System.Windows.Forms.Label();
            this.lastBackupText = new System.Windows.Forms.Label();
            this.nextBackupText = new System.Windows.Forms.Label();
            this.lastBackupResultText = new System.Windows.Forms.Label();
            this.errorLabelText = new System.Windows.Forms.Label();
            this.lastSuccessfulBackupLabel = new System.Windows.Forms.Label();
            this.lastSuccessfulBackupText = new System.Windows.Forms.Label();
            this.lastSuccessfulOutputToLabel = new System.Windows.Forms.Label();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.backupOutputToFSText = new System.Windows.Forms.TextBox();
            this.backupOutputToFSOpenLink = new System.Windows.Forms.LinkLabel();
            this.backupToSFPLabel = new System.Windows.Forms.Label();
            this.sfpErrorLabel = new System.Windows.Forms.Label();
            this.sfpRetryLink = new System.Windows.Forms.LinkLabel();
            System.Windows.Forms.Label label4 = new System.Windows.Forms.Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.contentGrid.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label4
            // 
            label4.Anchor = System.Windows.Forms.AnchorStyles.Left;
            label4.AutoSize = true;
            label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            label4.Location = new System.Drawing.Point(3, 193);
            label4.Name = "label4";
            label4.Size = new System.Drawing.Size(190, 13);
            label4.TabIndex = 4;
            label4.Text = "Automatic backup will be run at:";
            // 
            // lastBackupResultLabel
            // 
            this.lastBackupResultLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lastBackupResultLabel.AutoSize = true;
            this.lastBackupResultLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lastBackupResultLabel.Location = new System.Drawing.Point(3, 28);
            this.lastBackupResultLabel.Name = "lastBackupResultLabel";
            this.lastBackupResultLabel.Size = new System.Drawing.Size(139, 13);
            this.lastBackupResultLabel.TabIndex = 6;
            this.lastBackupResultLabel.Text = "Automatic backup was:";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.contentGrid, 0, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(503, 248);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.ControlText;
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 217);
            this.panel1.Margin = new System.Windows.Forms.Padding(0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(503, 1);
            this.panel1.TabIndex = 0;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 3;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel2.Controls.Add(this.backupNowButton, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.hideWindowButton, 2, 0);
            this.tableLayoutPanel2.Controls.Add(this.closeButton, 0, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 218);
            this.tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(503, 30);
            this.tableLayoutPanel2.TabIndex = 1;
            // 
            // backupNowButton
            // 
            this.backupNowButton.Location = new System.Drawing.Point(326, 3);
            this.backupNowButton.Name = "backupNowButton";
            this.backupNowButton.Size = new System.Drawing.Size(94, 23);
            this.backupNowButton.TabIndex = 1;
            this.backupNowButton.Text = "&Backup Now";
            this.backupNowButton.UseVisualStyleBackColor = true;
            this.backupNowButton.Click += new System.EventHandler(this.backupNowButton_Click);
            // 
            // hideWindowButton
            // 
            this.hideWindowButton.Location = new System.Drawing.Point(426, 3);
            this.hideWindowButton.Name = "hideWindowButton";
            this.hideWindowButton.Size = new System.Drawing.Size(74, 23);
            this.hideWindowButton.TabIndex = 2;
            this.hideWindowButton.Text = "&Hide";
            this.hideWindowButton.UseVisualStyleBackColor = true;
            this.hideWindowButton.Click += new System.EventHandler(this.hideWindowButton_Click);
            // 
            // closeButton
            // 
            this.closeButton.Location = new System.Drawing.Point(3, 3);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new System.Drawing.Size(75, 23);
            this.closeButton.TabIndex = 0;
            this.closeButton.Text = "&Close";
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new System.EventHandler(this.closeButton_Click);
            // 
            // contentGrid
            // 
            this.contentGrid.ColumnCount = 2;
            this.contentGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 263F));
            this.contentGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.contentGrid.Controls.Add(this.label2, 0, 0);
            this.contentGrid.Controls.Add(this.lastBackupText, 1, 0);
            this.contentGrid.Controls.Add(label4, 0, 6);
            this.contentGrid.Controls.Add(this.nextBackupText, 1, 6);
            this.contentGrid.Controls.Add(this.lastBackupResultLabel, 0, 1);
            this.contentGrid.Controls.Add(this.lastBackupResultText, 1, 1);
            this.contentGrid.Controls.Add(this.errorLabelText, 0, 2);
            this.contentGrid.Controls.Add(this.lastSuccessfulBackupLabel, 0, 4);
            this.contentGrid.Controls.Add(this.lastSuccessfulBackupText, 1, 4);
            this.contentGrid.Controls.Add(this.lastSuccessfulOutputToLabel, 0, 5);
            this.contentGrid.Controls.Add(this.flowLayoutPanel1, 1, 5);
            this.contentGrid.Controls.Add(this.sfpErrorLabel, 0, 3);
            this.contentGrid.Controls.Add(this.sfpRetryLink, 1, 3);
            this.contentGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.contentGrid.Location = new System.Drawing.Point(3, 3);
            this.contentGrid.Name = "contentGrid";
            this.contentGrid.RowCount = 7;
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23F));
            this.contentGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.contentGrid.Size = new System.Drawing.Size(497, 211);
            this.contentGrid.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(3, 5);
            this.label2.Margin = new System.Windows.Forms.Padding(3);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(211, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "Automatic backup previously run at:\r\n";
            // 
            // lastBackupText
            // 
            this.lastBackupText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lastBackupText.AutoSize = true;
            this.lastBackupText.Location = new System.Drawing.Point(266, 5);
            this.lastBackupText.Margin = new System.Windows.Forms.Padding(3);
            this.lastBackupText.Name = "lastBackupText";
            this.lastBackupText.Size = new System.Drawing.Size(35, 13);
            this.lastBackupText.TabIndex = 3;
            this.lastBackupText.Text = "label3";
            // 
            // nextBackupText
            // 
            this.nextBackupText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.nextBackupText.AutoSize = true;
            this.nextBackupText.Location = new System.Drawing.Point(266, 193);
            this.nextBackupText.Margin = new System.Windows.Forms.Padding(3);
            this.nextBackupText.Name = "nextBackupText";
            this.nextBackupText.Size = new System.Drawing.Size(114, 13);
            this.nextBackupText.TabIndex = 5;
            this.nextBackupText.Text = "next backup date/time";
            // 
            // lastBackupResultText
            // 
            this.lastBackupResultText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lastBackupResultText.AutoSize = true;
            this.lastBackupResultText.Location = new System.Drawing.Point(266, 28);
            this.lastBackupResultText.Name = "lastBackupResultText";
            this.lastBackupResultText.Size = new System.Drawing.Size(35, 13);
            this.lastBackupResultText.TabIndex = 7;
            this.lastBackupResultText.Text = "label6";
            this.lastBackupResultText.Visible = false;
            // 
            // errorLabelText
            // 
            this.errorLabelText.AutoSize = true;
            this.contentGrid.SetColumnSpan(this.errorLabelText, 2);
            this.errorLabelText.Location = new System.Drawing.Point(3, 49);
            this.errorLabelText.Margin = new System.Windows.Forms.Padding(3);
            this.errorLabelText.Name = "errorLabelText";
            this.errorLabelText.Size = new System.Drawing.Size(380, 13);
            this.errorLabelText.TabIndex = 8;
            this.errorLabelText.Text = "The last attempt to create an automatic backup failed; no backup was created.";
            // 
            // lastSuccessfulBackupLabel
            // 
            this.lastSuccessfulBackupLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lastSuccessfulBackupLabel.AutoSize = true;
            this.lastSuccessfulBackupLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lastSuccessfulBackupLabel.Location = new System.Drawing.Point(3, 97);
            this.lastSuccessfulBackupLabel.Margin = new System.Windows.Forms.Padding(3);
            this.lastSuccessfulBackupLabel.Name = "lastSuccessfulBackupLabel";
            this.lastSuccessfulBackupLabel.Size = new System.Drawing.Size(253, 13);
            this.lastSuccessfulBackupLabel.TabIndex = 0;
            this.lastSuccessfulBackupLabel.Text = "Last successful automatic backup made at:";
            // 
            // lastSuccessfulBackupText
            // 
            this.lastSuccessfulBackupText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.lastSuccessfulBackupText.AutoSize = true;
            this.lastSuccessfulBackupText.Location = new System.Drawing.Point(266, 97);
            this.lastSuccessfulBackupText.Margin = new System.Windows.Forms.Padding(3);
            this.lastSuccessfulBackupText.Name = "lastSuccessfulBackupText";
            this.lastSuccessfulBackupText.Size = new System.Drawing.Size(103, 13);
            this.lastSuccessfulBackupText.TabIndex = 1;
            this.lastSuccessfulBackupText.Text = "successfulDateTime";
            // 
            // lastSuccessfulOutputToLabel
            // 
            this.lastSuccessfulOutputToLabel.AutoSize = true;
            this.lastSuccessfulOutputToLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lastSuccessfulOutputToLabel.Location = new System.Drawing.Point(3, 118);
            this.lastSuccessfulOutputToLabel.Margin = new System.Windows.Forms.Padding(3);
            this.lastSuccessfulOutputToLabel.Name = "lastSuccessfulOutputToLabel";
            this.lastSuccessfulOutputToLabel.Size = new System.Drawing.Size(188, 13);
            this.lastSuccessfulOutputToLabel.TabIndex = 9;
            this.lastSuccessfulOutputToLabel.Text = "Last successful backup sent to:";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.backupOutputToFSText);
            this.flowLayoutPanel1.Controls.Add(this.backupOutputToFSOpenLink);
            this.flowLayoutPanel1.Controls.Add(this.backupToSFPLabel);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(263, 115);
            this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(234, 73);
            this.flowLayoutPanel1.TabIndex = 10;
            // 
            // backupOutputToFSText
            // 
            this.backupOutputToFSText.Location = new System.Drawing.Point(3, 3);
            this.backupOutputToFSText.Multiline = true;
            this.backupOutputToFSText.Name = "backupOutputToFSText";
            this.backupOutputToFSText.ReadOnly = true;
            this.backupOutputToFSText.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal;
            this.backupOutputToFSText.Size = new System.Drawing.Size(228, 39);
            this.backupOutputToFSText.TabIndex = 0;
            this.backupOutputToFSText.TabStop = false;
            this.backupOutputToFSText.WordWrap = false;
            // 
            // backupOutputToFSOpenLink
            // 
            this.backupOutputToFSOpenLink.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.backupOutputToFSOpenLink.AutoSize = true;
            this.backupOutputToFSOpenLink.Location = new System.Drawing.Point(3, 48);
            this.backupOutputToFSOpenLink.Margin = new System.Windows.Forms.Padding(3, 3, 3, 6);
            this.backupOutputToFSOpenLink.Name = "backupOutputToFSOpenLink";
            this.backupOutputToFSOpenLink.Size = new System.Drawing.Size(121, 13);
            this.backupOutputToFSOpenLink.TabIndex = 1;
            this.backupOutputToFSOpenLink.TabStop = true;
            this.backupOutputToFSOpenLink.Text = "Open Destination Folder";
            this.backupOutputToFSOpenLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.openFolderLink_LinkClicked);
            // 
            // backupToSFPLabel
            // 
            this.backupToSFPLabel.AutoSize = true;
            this.backupToSFPLabel.Location = new System.Drawing.Point(237, 3);
            this.backupToSFPLabel.Margin = new System.Windows.Forms.Padding(3);
            this.backupToSFPLabel.Name = "backupToSFPLabel";
            this.backupToSFPLabel.Size = new System.Drawing.Size(79, 13);
            this.backupToSFPLabel.TabIndex = 1;
            this.backupToSFPLabel.Text = "Secure File Pro";
            // 
            // sfpErrorLabel
            // 
            this.sfpErrorLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.sfpErrorLabel.AutoSize = true;
            this.sfpErrorLabel.Location = new System.Drawing.Point(3, 74);
            this.sfpErrorLabel.Margin = new System.Windows.Forms.Padding(3);
            this.sfpErrorLabel.Name = "sfpErrorLabel";
            this.sfpErrorLabel.Size = new System.Drawing.Size(154, 13);
            this.sfpErrorLabel.TabIndex = 11;
            this.sfpErrorLabel.Text = "Sending backup to SFP Failed.";
            // 
            // sfpRetryLink
            // 
            this.sfpRetryLink.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.sfpRetryLink.AutoSize = true;
            this.sfpRetryLink.Location = new System.Drawing.Point(266, 74);
            this.sfpRetryLink.Margin = new System.Windows.Forms.Padding(3);
            this.sfpRetryLink.Name = "sfpRetryLink";
            this.sfpRetryLink.Size = new System.Drawing.Size(69, 13);
            this.sfpRetryLink.TabIndex = 12;
            this.sfpRetryLink.TabStop = true;
            this.sfpRetryLink.Text = "Retry Upload";
            this.sfpRetryLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.sfpRetryLink_LinkClicked);
            // 
            // AutomaticBackupStatusWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(503, 248);
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AutomaticBackupStatusWindow";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Fabrikam Task Monitor {year}";
            this.Load += new System.EventHandler(this.AutomaticBackupStatusWindow_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.contentGrid.ResumeLayout(false);
            this.contentGrid.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}

namespace BackupRestore.SelectiveBackupRestoreComponents
{
    partial class AllFilesControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.filterLabel = new System.Windows.Forms.Label();
            this.filterPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.returnCheck = new System.Windows.Forms.CheckBox();
            this.setupCheck = new System.Windows.Forms.CheckBox();
            this.systemCheck = new System.Windows.Forms.CheckBox();
            this.filesModifiedAfterCheck = new System.Windows.Forms.CheckBox();
            this.fileModifiedAfterPicker = new System.Windows.Forms.DateTimePicker();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.selectAllButton = new System.Windows.Forms.Button();
            this.unselectAllButton = new System.Windows.Forms.Button();
            this.fileView = new System.Windows.Forms.ListView();
            this.descriptionColumn = new System.Windows.Forms.ColumnHeader();
            this.typeColumn = new System.Windows.Forms.ColumnHeader();
            this.modifiedColumn = new System.Windows.Forms.ColumnHeader();
            WindowTextBorderGroupBox windowTextBorderGroupBox1 = new WindowTextBorderGroupBox();
            System.Windows.Forms.Label label2 = new System.Windows.Forms.Label();
            windowTextBorderGroupBox1.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.filterPanel.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // windowTextBorderGroupBox1
            // 
            windowTextBorderGroupBox1.Controls.Add(this.tableLayoutPanel1);
            windowTextBorderGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            windowTextBorderGroupBox1.Location = new System.Drawing.Point(0, 0);
            windowTextBorderGroupBox1.Name = "windowTextBorderGroupBox1";
            windowTextBorderGroupBox1.Size = new System.Drawing.Size(612, 400);
            windowTextBorderGroupBox1.TabIndex = 0;
            windowTextBorderGroupBox1.TabStop = false;
            windowTextBorderGroupBox1.Text = "All Nordvale Files";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.filterLabel, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.filterPanel, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.fileView, 0, 3);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 4;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(606, 381);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // filterLabel
            // 
            this.filterLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.filterLabel.AutoSize = true;
            this.filterLabel.Location = new System.Drawing.Point(3, 3);
            this.filterLabel.Name = "filterLabel";
            this.filterLabel.Size = new System.Drawing.Size(105, 13);
            this.filterLabel.TabIndex = 0;
            this.filterLabel.Text = "Filter Files Displayed:";
            // 
            // filterPanel
            // 
            this.filterPanel.Controls.Add(this.returnCheck);
            this.filterPanel.Controls.Add(this.setupCheck);
            this.filterPanel.Controls.Add(this.systemCheck);
            this.filterPanel.Controls.Add(this.filesModifiedAfterCheck);
            this.filterPanel.Controls.Add(this.fileModifiedAfterPicker);
            this.filterPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.filterPanel.Location = new System.Drawing.Point(15, 20);
            this.filterPanel.Margin = new System.Windows.Forms.Padding(15, 0, 0, 0);
            this.filterPanel.Name = "filterPanel";
            this.filterPanel.Size = new System.Drawing.Size(591, 25);
            this.filterPanel.TabIndex = 1;
            // 
            // returnCheck
            // 
            this.returnCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.returnCheck.AutoSize = true;
            this.returnCheck.Checked = true;
            this.returnCheck.CheckState = System.Windows.Forms.CheckState.Checked;
            this.returnCheck.Location = new System.Drawing.Point(3, 4);
            this.returnCheck.Name = "returnCheck";
            this.returnCheck.Size = new System.Drawing.Size(84, 17);
            this.returnCheck.TabIndex = 0;
            this.returnCheck.Text = "Tax Returns";
            this.returnCheck.UseVisualStyleBackColor = true;
            this.returnCheck.CheckedChanged += new System.EventHandler(this.filter_CheckedChanged);
            // 
            // setupCheck
            // 
            this.setupCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.setupCheck.AutoSize = true;
            this.setupCheck.Checked = true;
            this.setupCheck.CheckState = System.Windows.Forms.CheckState.Checked;
            this.setupCheck.Location = new System.Drawing.Point(93, 4);
            this.setupCheck.Name = "setupCheck";
            this.setupCheck.Size = new System.Drawing.Size(78, 17);
            this.setupCheck.TabIndex = 1;
            this.setupCheck.Text = "Setup Files";
            this.setupCheck.UseVisualStyleBackColor = true;
            this.setupCheck.CheckedChanged += new System.EventHandler(this.filter_CheckedChanged);
            // 
            // systemCheck
            // 
            this.systemCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.systemCheck.AutoSize = true;
            this.systemCheck.Checked = true;
            this.systemCheck.CheckState = System.Windows.Forms.CheckState.Checked;
            this.systemCheck.Location = new System.Drawing.Point(177, 4);
            this.systemCheck.Name = "systemCheck";
            this.systemCheck.Size = new System.Drawing.Size(84, 17);
            this.systemCheck.TabIndex = 2;
            this.systemCheck.Text = "System Files";
            this.systemCheck.UseVisualStyleBackColor = true;
            this.systemCheck.CheckedChanged += new System.EventHandler(this.filter_CheckedChanged);
            // 
            // filesModifiedAfterCheck
            // 
            this.filesModifiedAfterCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.filesModifiedAfterCheck.AutoSize = true;
            this.filesModifiedAfterCheck.Enabled = false;
            this.filesModifiedAfterCheck.Location = new System.Drawing.Point(267, 5);
            this.filesModifiedAfterCheck.Margin = new System.Windows.Forms.Padding(3, 3, 3, 1);
            this.filesModifiedAfterCheck.Name = "filesModifiedAfterCheck";
            this.filesModifiedAfterCheck.Size = new System.Drawing.Size(118, 17);
            this.filesModifiedAfterCheck.TabIndex = 31;
            this.filesModifiedAfterCheck.Text = "Files Modified After:";
            this.filesModifiedAfterCheck.UseVisualStyleBackColor = true;
            this.filesModifiedAfterCheck.CheckedChanged += new System.EventHandler(this.filesModifiedAfterCheck_CheckedChanged);
            // 
            // fileModifiedAfterPicker
            // 
            this.fileModifiedAfterPicker.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.fileModifiedAfterPicker.Enabled = false;
            this.fileModifiedAfterPicker.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.fileModifiedAfterPicker.Location = new System.Drawing.Point(391, 3);
            this.fileModifiedAfterPicker.Name = "fileModifiedAfterPicker";
            this.fileModifiedAfterPicker.Size = new System.Drawing.Size(99, 20);
            this.fileModifiedAfterPicker.TabIndex = 32;
            this.fileModifiedAfterPicker.ValueChanged += new System.EventHandler(this.fileModifiedAfterPicker_ValueChanged);
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 3;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel2.Controls.Add(label2, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.selectAllButton, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.unselectAllButton, 2, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 45);
            this.tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(606, 30);
            this.tableLayoutPanel2.TabIndex = 2;
            // 
            // label2
            // 
            label2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            label2.AutoSize = true;
            label2.Location = new System.Drawing.Point(3, 8);
            label2.Name = "label2";
            label2.Size = new System.Drawing.Size(31, 13);
            label2.TabIndex = 0;
            label2.Text = "Files:";
            // 
            // selectAllButton
            // 
            this.selectAllButton.Location = new System.Drawing.Point(449, 3);
            this.selectAllButton.Name = "selectAllButton";
            this.selectAllButton.Size = new System.Drawing.Size(74, 23);
            this.selectAllButton.TabIndex = 1;
            this.selectAllButton.Text = "Select &All";
            this.selectAllButton.UseVisualStyleBackColor = true;
            this.selectAllButton.Click += new System.EventHandler(this.selectAllButton_Click);
            // 
            // unselectAllButton
            // 
            this.unselectAllButton.Location = new System.Drawing.Point(529, 3);
            this.unselectAllButton.Name = "unselectAllButton";
            this.unselectAllButton.Size = new System.Drawing.Size(74, 23);
            this.unselectAllButton.TabIndex = 2;
            this.unselectAllButton.Text = "&Unselect All";
            this.unselectAllButton.UseVisualStyleBackColor = true;
            this.unselectAllButton.Click += new System.EventHandler(this.unselectAllButton_Click);
            // 
            // fileView
            // 
            this.fileView.CheckBoxes = true;
            this.fileView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.descriptionColumn,
            this.typeColumn,
            this.modifiedColumn});
            this.fileView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.fileView.GridLines = true;
            this.fileView.Location = new System.Drawing.Point(3, 78);
            this.fileView.Name = "fileView";
            this.fileView.ShowItemToolTips = true;
            this.fileView.Size = new System.Drawing.Size(600, 300);
            this.fileView.TabIndex = 3;
            this.fileView.UseCompatibleStateImageBehavior = false;
            this.fileView.View = System.Windows.Forms.View.Details;
            this.fileView.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.fileView_ColumnClick);
            this.fileView.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.fileView_ItemChecked);
            // 
            // descriptionColumn
            // 
            this.descriptionColumn.Text = "File Description";
            this.descriptionColumn.Width = 320;
            // 
            // typeColumn
            // 
            this.typeColumn.Text = "Type";
            this.typeColumn.Width = 110;
            // 
            // modifiedColumn
            // 
            this.modifiedColumn.Text = "Last Modified At";
            this.modifiedColumn.Width = 108;
            // 
            // AllFilesControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(windowTextBorderGroupBox1);
            this.Name = "AllFilesControl";
            this.Size = new System.Drawing.Size(612, 400);
            windowTextBorderGroupBox1.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.filterPanel.ResumeLayout(false);
            this.filterPanel.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.CheckBox returnCheck;
        private System.Windows.Forms.CheckBox setupCheck;
        private System.Windows.Forms.CheckBox systemCheck;
        private System.Windows.Forms.CheckBox filesModifiedAfterCheck;
        private System.Windows.Forms.DateTimePicker fileModifiedAfterPicker;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button selectAllButton;
        private System.Windows.Forms.Button unselectAllButton;
        private System.Windows.Forms.ListView fileView;
        private System.Windows.Forms.ColumnHeader descriptionColumn;
        private System.Windows.Forms.ColumnHeader typeColumn;
        private System.Windows.Forms.ColumnHeader modifiedColumn;
        public System.Windows.Forms.Label filterLabel;
        internal System.Windows.Forms.FlowLayoutPanel filterPanel;
    }
}

namespace BackupRestore.SelectiveBackupRestoreComponents
{
    partial class CustomItemsControl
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
            this.foldersView = new System.Windows.Forms.ListView();
            this.folderPathColumn = new System.Windows.Forms.ColumnHeader();
            this.customFolderLabel = new System.Windows.Forms.Label();
            this.customFolderButtonPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.resetFolderButton = new System.Windows.Forms.Button();
            this.setFolderRestoreButton = new System.Windows.Forms.Button();
            this.removeFolderButton = new System.Windows.Forms.Button();
            this.addFolderButton = new System.Windows.Forms.Button();
            this.customFileLabel = new System.Windows.Forms.Label();
            this.customFileButtonPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.resetFileButton = new System.Windows.Forms.Button();
            this.setFileRestoreButton = new System.Windows.Forms.Button();
            this.removeFileButton = new System.Windows.Forms.Button();
            this.addFileButton = new System.Windows.Forms.Button();
            this.filesView = new System.Windows.Forms.ListView();
            WindowTextBorderGroupBox windowTextBorderGroupBox1 = new WindowTextBorderGroupBox();
            System.Windows.Forms.TableLayoutPanel tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            System.Windows.Forms.ColumnHeader folderDescriptionColumn = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.TableLayoutPanel tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            System.Windows.Forms.Label label1 = new System.Windows.Forms.Label();
            System.Windows.Forms.TableLayoutPanel tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            System.Windows.Forms.ColumnHeader fileDescriptionColumn = new System.Windows.Forms.ColumnHeader();
            System.Windows.Forms.ColumnHeader filePathColumn = new System.Windows.Forms.ColumnHeader();
            windowTextBorderGroupBox1.SuspendLayout();
            tableLayoutPanel1.SuspendLayout();
            tableLayoutPanel3.SuspendLayout();
            this.customFolderButtonPanel.SuspendLayout();
            tableLayoutPanel2.SuspendLayout();
            this.customFileButtonPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // windowTextBorderGroupBox1
            // 
            windowTextBorderGroupBox1.Controls.Add(tableLayoutPanel1);
            windowTextBorderGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            windowTextBorderGroupBox1.Location = new System.Drawing.Point(0, 0);
            windowTextBorderGroupBox1.Name = "windowTextBorderGroupBox1";
            windowTextBorderGroupBox1.Size = new System.Drawing.Size(761, 370);
            windowTextBorderGroupBox1.TabIndex = 0;
            windowTextBorderGroupBox1.TabStop = false;
            windowTextBorderGroupBox1.Text = "Custom Files and Folders";
            // 
            // tableLayoutPanel1
            // 
            tableLayoutPanel1.ColumnCount = 1;
            tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel1.Controls.Add(this.foldersView, 0, 4);
            tableLayoutPanel1.Controls.Add(tableLayoutPanel3, 0, 3);
            tableLayoutPanel1.Controls.Add(label1, 0, 0);
            tableLayoutPanel1.Controls.Add(tableLayoutPanel2, 0, 1);
            tableLayoutPanel1.Controls.Add(this.filesView, 0, 2);
            tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            tableLayoutPanel1.Location = new System.Drawing.Point(3, 16);
            tableLayoutPanel1.Name = "tableLayoutPanel1";
            tableLayoutPanel1.RowCount = 5;
            tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40F));
            tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            tableLayoutPanel1.Size = new System.Drawing.Size(755, 351);
            tableLayoutPanel1.TabIndex = 0;
            // 
            // foldersView
            // 
            this.foldersView.CheckBoxes = true;
            this.foldersView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            folderDescriptionColumn,
            this.folderPathColumn});
            this.foldersView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.foldersView.FullRowSelect = true;
            this.foldersView.GridLines = true;
            this.foldersView.LabelEdit = true;
            this.foldersView.Location = new System.Drawing.Point(3, 228);
            this.foldersView.MultiSelect = false;
            this.foldersView.Name = "foldersView";
            this.foldersView.ShowItemToolTips = true;
            this.foldersView.Size = new System.Drawing.Size(749, 120);
            this.foldersView.TabIndex = 5;
            this.foldersView.UseCompatibleStateImageBehavior = false;
            this.foldersView.View = System.Windows.Forms.View.Details;
            this.foldersView.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.foldersView_ItemChecked);
            this.foldersView.SelectedIndexChanged += new System.EventHandler(this.foldersView_SelectedIndexChanged);
            this.foldersView.Click += new System.EventHandler(this.foldersView_Click);
            // 
            // folderDescriptionColumn
            // 
            folderDescriptionColumn.Text = "Folder Description";
            folderDescriptionColumn.Width = 170;
            // 
            // folderPathColumn
            // 
            this.folderPathColumn.Text = "Original Location";
            this.folderPathColumn.Width = 493;
            // 
            // tableLayoutPanel3
            // 
            tableLayoutPanel3.ColumnCount = 2;
            tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150F));
            tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel3.Controls.Add(this.customFolderLabel, 0, 0);
            tableLayoutPanel3.Controls.Add(this.customFolderButtonPanel, 1, 0);
            tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            tableLayoutPanel3.Location = new System.Drawing.Point(0, 195);
            tableLayoutPanel3.Margin = new System.Windows.Forms.Padding(0);
            tableLayoutPanel3.Name = "tableLayoutPanel3";
            tableLayoutPanel3.RowCount = 1;
            tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel3.Size = new System.Drawing.Size(755, 30);
            tableLayoutPanel3.TabIndex = 4;
            // 
            // customFolderLabel
            // 
            this.customFolderLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.customFolderLabel.AutoSize = true;
            this.customFolderLabel.Location = new System.Drawing.Point(3, 8);
            this.customFolderLabel.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.customFolderLabel.Name = "customFolderLabel";
            this.customFolderLabel.Size = new System.Drawing.Size(132, 13);
            this.customFolderLabel.TabIndex = 0;
            this.customFolderLabel.Text = "Custom Folders to Include:";
            // 
            // customFolderButtonPanel
            // 
            this.customFolderButtonPanel.AutoSize = true;
            this.customFolderButtonPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.customFolderButtonPanel.Controls.Add(this.resetFolderButton);
            this.customFolderButtonPanel.Controls.Add(this.setFolderRestoreButton);
            this.customFolderButtonPanel.Controls.Add(this.removeFolderButton);
            this.customFolderButtonPanel.Controls.Add(this.addFolderButton);
            this.customFolderButtonPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.customFolderButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.customFolderButtonPanel.Location = new System.Drawing.Point(334, 0);
            this.customFolderButtonPanel.Margin = new System.Windows.Forms.Padding(0);
            this.customFolderButtonPanel.Name = "customFolderButtonPanel";
            this.customFolderButtonPanel.Size = new System.Drawing.Size(421, 30);
            this.customFolderButtonPanel.TabIndex = 2;
            // 
            // resetFolderButton
            // 
            this.resetFolderButton.Enabled = false;
            this.resetFolderButton.Location = new System.Drawing.Point(317, 3);
            this.resetFolderButton.Name = "resetFolderButton";
            this.resetFolderButton.Size = new System.Drawing.Size(101, 23);
            this.resetFolderButton.TabIndex = 6;
            this.resetFolderButton.Text = "Reset Location";
            this.resetFolderButton.UseVisualStyleBackColor = true;
            this.resetFolderButton.Visible = false;
            this.resetFolderButton.Click += new System.EventHandler(this.resetFolderButton_Click);
            // 
            // setFolderRestoreButton
            // 
            this.setFolderRestoreButton.Enabled = false;
            this.setFolderRestoreButton.Location = new System.Drawing.Point(155, 3);
            this.setFolderRestoreButton.Name = "setFolderRestoreButton";
            this.setFolderRestoreButton.Size = new System.Drawing.Size(156, 23);
            this.setFolderRestoreButton.TabIndex = 5;
            this.setFolderRestoreButton.Text = "Set Folder Restore Location";
            this.setFolderRestoreButton.UseVisualStyleBackColor = true;
            this.setFolderRestoreButton.Visible = false;
            this.setFolderRestoreButton.Click += new System.EventHandler(this.setFolderRestoreButton_Click);
            // 
            // removeFolderButton
            // 
            this.removeFolderButton.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.removeFolderButton.Enabled = false;
            this.removeFolderButton.Location = new System.Drawing.Point(74, 3);
            this.removeFolderButton.Name = "removeFolderButton";
            this.removeFolderButton.Size = new System.Drawing.Size(75, 23);
            this.removeFolderButton.TabIndex = 3;
            this.removeFolderButton.Text = "Remove";
            this.removeFolderButton.UseVisualStyleBackColor = true;
            this.removeFolderButton.Click += new System.EventHandler(this.removeFolderButton_Click);
            // 
            // addFolderButton
            // 
            this.addFolderButton.Location = new System.Drawing.Point(3, 3);
            this.addFolderButton.Name = "addFolderButton";
            this.addFolderButton.Size = new System.Drawing.Size(65, 23);
            this.addFolderButton.TabIndex = 1;
            this.addFolderButton.Text = "Add";
            this.addFolderButton.UseVisualStyleBackColor = true;
            this.addFolderButton.Click += new System.EventHandler(this.addFolderButton_Click);
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Location = new System.Drawing.Point(3, 3);
            label1.Margin = new System.Windows.Forms.Padding(3);
            label1.Name = "label1";
            label1.Size = new System.Drawing.Size(343, 13);
            label1.TabIndex = 0;
            label1.Text = "This page can be used to include arbitrary files and folders in a  backup";
            // 
            // tableLayoutPanel2
            // 
            tableLayoutPanel2.ColumnCount = 2;
            tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130F));
            tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            tableLayoutPanel2.Controls.Add(this.customFileLabel, 0, 0);
            tableLayoutPanel2.Controls.Add(this.customFileButtonPanel, 1, 0);
            tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            tableLayoutPanel2.Location = new System.Drawing.Point(0, 40);
            tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            tableLayoutPanel2.Name = "tableLayoutPanel2";
            tableLayoutPanel2.RowCount = 1;
            tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            tableLayoutPanel2.Size = new System.Drawing.Size(755, 30);
            tableLayoutPanel2.TabIndex = 1;
            // 
            // customFileLabel
            // 
            this.customFileLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.customFileLabel.AutoSize = true;
            this.customFileLabel.Location = new System.Drawing.Point(3, 8);
            this.customFileLabel.Margin = new System.Windows.Forms.Padding(3, 3, 0, 3);
            this.customFileLabel.Name = "customFileLabel";
            this.customFileLabel.Size = new System.Drawing.Size(119, 13);
            this.customFileLabel.TabIndex = 0;
            this.customFileLabel.Text = "Custom Files to Include:";
            // 
            // customFileButtonPanel
            // 
            this.customFileButtonPanel.AutoSize = true;
            this.customFileButtonPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.customFileButtonPanel.Controls.Add(this.resetFileButton);
            this.customFileButtonPanel.Controls.Add(this.setFileRestoreButton);
            this.customFileButtonPanel.Controls.Add(this.removeFileButton);
            this.customFileButtonPanel.Controls.Add(this.addFileButton);
            this.customFileButtonPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.customFileButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.customFileButtonPanel.Location = new System.Drawing.Point(344, 0);
            this.customFileButtonPanel.Margin = new System.Windows.Forms.Padding(0);
            this.customFileButtonPanel.Name = "customFileButtonPanel";
            this.customFileButtonPanel.Size = new System.Drawing.Size(411, 30);
            this.customFileButtonPanel.TabIndex = 2;
            // 
            // resetFileButton
            // 
            this.resetFileButton.Enabled = false;
            this.resetFileButton.Location = new System.Drawing.Point(307, 3);
            this.resetFileButton.Name = "resetFileButton";
            this.resetFileButton.Size = new System.Drawing.Size(101, 23);
            this.resetFileButton.TabIndex = 7;
            this.resetFileButton.Text = "Reset Location";
            this.resetFileButton.UseVisualStyleBackColor = true;
            this.resetFileButton.Visible = false;
            this.resetFileButton.Click += new System.EventHandler(this.resetFileButton_Click);
            // 
            // setFileRestoreButton
            // 
            this.setFileRestoreButton.Enabled = false;
            this.setFileRestoreButton.Location = new System.Drawing.Point(155, 3);
            this.setFileRestoreButton.Name = "setFileRestoreButton";
            this.setFileRestoreButton.Size = new System.Drawing.Size(146, 23);
            this.setFileRestoreButton.TabIndex = 4;
            this.setFileRestoreButton.Text = "Set File Restore Location";
            this.setFileRestoreButton.UseVisualStyleBackColor = true;
            this.setFileRestoreButton.Visible = false;
            this.setFileRestoreButton.Click += new System.EventHandler(this.setFileRestoreButton_Click);
            // 
            // removeFileButton
            // 
            this.removeFileButton.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.removeFileButton.Enabled = false;
            this.removeFileButton.Location = new System.Drawing.Point(74, 3);
            this.removeFileButton.Name = "removeFileButton";
            this.removeFileButton.Size = new System.Drawing.Size(75, 23);
            this.removeFileButton.TabIndex = 3;
            this.removeFileButton.Text = "Remove";
            this.removeFileButton.UseVisualStyleBackColor = true;
            this.removeFileButton.Click += new System.EventHandler(this.removeFileButton_Click);
            // 
            // addFileButton
            // 
            this.addFileButton.Location = new System.Drawing.Point(3, 3);
            this.addFileButton.Name = "addFileButton";
            this.addFileButton.Size = new System.Drawing.Size(65, 23);
            this.addFileButton.TabIndex = 1;
            this.addFileButton.Text = "Add";
            this.addFileButton.UseVisualStyleBackColor = true;
            this.addFileButton.Click += new System.EventHandler(this.addFileButton_Click);
            // 
            // filesView
            // 
            this.filesView.CheckBoxes = true;
            this.filesView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            fileDescriptionColumn,
            filePathColumn});
            this.filesView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.filesView.FullRowSelect = true;
            this.filesView.GridLines = true;
            this.filesView.LabelEdit = true;
            this.filesView.Location = new System.Drawing.Point(3, 73);
            this.filesView.MultiSelect = false;
            this.filesView.Name = "filesView";
            this.filesView.ShowItemToolTips = true;
            this.filesView.Size = new System.Drawing.Size(749, 119);
            this.filesView.TabIndex = 3;
            this.filesView.UseCompatibleStateImageBehavior = false;
            this.filesView.View = System.Windows.Forms.View.Details;
            this.filesView.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.filesView_ItemChecked);
            this.filesView.SelectedIndexChanged += new System.EventHandler(this.filesView_SelectedIndexChanged);
            this.filesView.Click += new System.EventHandler(this.filesView_Click);
            // 
            // fileDescriptionColumn
            // 
            fileDescriptionColumn.Text = "File Description";
            fileDescriptionColumn.Width = 170;
            // 
            // filePathColumn
            // 
            filePathColumn.Text = "Original Location";
            filePathColumn.Width = 492;
            // 
            // CustomItemsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(windowTextBorderGroupBox1);
            this.Name = "CustomItemsControl";
            this.Size = new System.Drawing.Size(761, 370);
            windowTextBorderGroupBox1.ResumeLayout(false);
            tableLayoutPanel1.ResumeLayout(false);
            tableLayoutPanel1.PerformLayout();
            tableLayoutPanel3.ResumeLayout(false);
            tableLayoutPanel3.PerformLayout();
            this.customFolderButtonPanel.ResumeLayout(false);
            tableLayoutPanel2.ResumeLayout(false);
            tableLayoutPanel2.PerformLayout();
            this.customFileButtonPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.FlowLayoutPanel customFileButtonPanel;
        private System.Windows.Forms.Button removeFileButton;
        private System.Windows.Forms.Button addFileButton;
        public System.Windows.Forms.ListView filesView;
        public System.Windows.Forms.ListView foldersView;
        private System.Windows.Forms.ColumnHeader folderPathColumn;
        private System.Windows.Forms.FlowLayoutPanel customFolderButtonPanel;
        private System.Windows.Forms.Button removeFolderButton;
        private System.Windows.Forms.Button addFolderButton;
        private System.Windows.Forms.Label customFolderLabel;
        private System.Windows.Forms.Label customFileLabel;
        private System.Windows.Forms.Button setFolderRestoreButton;
        private System.Windows.Forms.Button setFileRestoreButton;
        private System.Windows.Forms.Button resetFolderButton;
        private System.Windows.Forms.Button resetFileButton;
    }
}

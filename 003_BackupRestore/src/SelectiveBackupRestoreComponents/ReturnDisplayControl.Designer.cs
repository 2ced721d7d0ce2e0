using System.Windows.Forms;
namespace BackupRestore.SelectiveBackupRestoreComponents
{
    partial class ReturnDisplayControl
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
            this.windowTextBorderGroupBox1 = new WindowTextBorderGroupBox();
            this.mainPanel = new TableLayoutPanel();
            this.returnView = new ListView();
            this.idColumn = new ColumnHeader();
            this.nameColumn = new ColumnHeader();
            this.typeColumn = new ColumnHeader();
            this.lastModifiedColumn = new ColumnHeader();
            this.filterLabel = new System.Windows.Forms.Label();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.unselectAllButton = new System.Windows.Forms.Button();
            this.selectAllButton = new System.Windows.Forms.Button();
            this.filterGrid = new System.Windows.Forms.TableLayoutPanel();
            this.allTypesCheck = new System.Windows.Forms.CheckBox();
            this.returnIdText = new System.Windows.Forms.TextBox();
            this.returnsModifiedAfterCheck = new System.Windows.Forms.CheckBox();
            this.returnIdCheck = new System.Windows.Forms.CheckBox();
            this._1040Check = new System.Windows.Forms.CheckBox();
            this._706Check = new System.Windows.Forms.CheckBox();
            this._1120sCheck = new System.Windows.Forms.CheckBox();
            this._1120Check = new System.Windows.Forms.CheckBox();
            this._990Check = new System.Windows.Forms.CheckBox();
            this._1041Check = new System.Windows.Forms.CheckBox();
            this.returnModifiedAfterPicker = new System.Windows.Forms.DateTimePicker();
            this._1065Check = new System.Windows.Forms.CheckBox();
            this.notInInstallCheck = new System.Windows.Forms.CheckBox();
            System.Windows.Forms.Label label2 = new System.Windows.Forms.Label();
            this.windowTextBorderGroupBox1.SuspendLayout();
            this.mainPanel.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.filterGrid.SuspendLayout();
            this.SuspendLayout();
            // 
            // windowTextBorderGroupBox1
            // 
            this.windowTextBorderGroupBox1.Controls.Add(this.mainPanel);
            this.windowTextBorderGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.windowTextBorderGroupBox1.Location = new System.Drawing.Point(0, 0);
            this.windowTextBorderGroupBox1.Name = "windowTextBorderGroupBox1";
            this.windowTextBorderGroupBox1.Size = new System.Drawing.Size(612, 400);
            this.windowTextBorderGroupBox1.TabIndex = 0;
            this.windowTextBorderGroupBox1.TabStop = false;
            this.windowTextBorderGroupBox1.Text = "Tax Returns";
            // 
            // mainPanel
            // 
            this.mainPanel.ColumnCount = 1;
            this.mainPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.mainPanel.Controls.Add(this.returnView, 0, 3);
            this.mainPanel.Controls.Add(this.filterLabel, 0, 0);
            this.mainPanel.Controls.Add(this.tableLayoutPanel2, 0, 2);
            this.mainPanel.Controls.Add(this.filterGrid, 0, 1);
            this.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mainPanel.Location = new System.Drawing.Point(3, 16);
            this.mainPanel.Name = "mainPanel";
            this.mainPanel.RowCount = 4;
            this.mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.mainPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.mainPanel.Size = new System.Drawing.Size(606, 381);
            this.mainPanel.TabIndex = 0;
            // 
            // returnView
            // 
            this.returnView.CheckBoxes = true;
            this.returnView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.idColumn,
            this.nameColumn,
            this.typeColumn,
            this.lastModifiedColumn});
            this.returnView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.returnView.FullRowSelect = true;
            this.returnView.GridLines = true;
            this.returnView.Location = new System.Drawing.Point(3, 133);
            this.returnView.MultiSelect = false;
            this.returnView.Name = "returnView";
            this.returnView.ShowItemToolTips = true;
            this.returnView.Size = new System.Drawing.Size(600, 245);
            this.returnView.TabIndex = 2;
            this.returnView.UseCompatibleStateImageBehavior = false;
            this.returnView.View = System.Windows.Forms.View.Details;
            this.returnView.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.returnView_ColumnClick);
            this.returnView.ItemChecked += this.returnView_ItemChecked;
            // 
            // idColumn
            // 
            this.idColumn.Text = "ID";
            this.idColumn.Width = 80;
            // 
            // nameColumn
            // 
            this.nameColumn.Text = "Entity Name";
            this.nameColumn.Width = 265;
            // 
            // typeColumn
            // 
            this.typeColumn.Text = "Return Type";
            this.typeColumn.Width = 80;
            // 
            // lastModifiedColumn
            // 
            this.lastModifiedColumn.Text = "Last Modified At";
            this.lastModifiedColumn.Width = 118;
            // 
            // filterLabel
            // 
            this.filterLabel.AutoSize = true;
            this.filterLabel.Location = new System.Drawing.Point(3, 3);
            this.filterLabel.Margin = new System.Windows.Forms.Padding(3);
            this.filterLabel.Name = "filterLabel";
            this.filterLabel.Size = new System.Drawing.Size(121, 13);
            this.filterLabel.TabIndex = 2;
            this.filterLabel.Text = "Filter Returns Displayed:";
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 3;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80F));
            this.tableLayoutPanel2.Controls.Add(this.unselectAllButton, 2, 0);
            this.tableLayoutPanel2.Controls.Add(label2, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.selectAllButton, 1, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 100);
            this.tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(606, 30);
            this.tableLayoutPanel2.TabIndex = 1;
            // 
            // unselectAllButton
            // 
            this.unselectAllButton.Location = new System.Drawing.Point(529, 3);
            this.unselectAllButton.Name = "unselectAllButton";
            this.unselectAllButton.Size = new System.Drawing.Size(74, 23);
            this.unselectAllButton.TabIndex = 1;
            this.unselectAllButton.Text = "&Unselect All";
            this.unselectAllButton.UseVisualStyleBackColor = true;
            this.unselectAllButton.Click += new System.EventHandler(this.unselectAllButton_Click);
            // 
            // label2
            // 
            label2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            label2.AutoSize = true;
            label2.Location = new System.Drawing.Point(3, 8);
            label2.Margin = new System.Windows.Forms.Padding(3);
            label2.Name = "label2";
            label2.Size = new System.Drawing.Size(47, 13);
            label2.TabIndex = 5;
            label2.Text = "Returns:";
            // 
            // selectAllButton
            // 
            this.selectAllButton.Location = new System.Drawing.Point(449, 3);
            this.selectAllButton.Name = "selectAllButton";
            this.selectAllButton.Size = new System.Drawing.Size(74, 23);
            this.selectAllButton.TabIndex = 0;
            this.selectAllButton.Text = "Select &All";
            this.selectAllButton.UseVisualStyleBackColor = true;
            this.selectAllButton.Click += new System.EventHandler(this.selectAllButton_Click);
            // 
            // filterGrid
            // 
            this.filterGrid.ColumnCount = 6;
            this.filterGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 76F));
            this.filterGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 57F));
            this.filterGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65F));
            this.filterGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 61F));
            this.filterGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 147F));
            this.filterGrid.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 182F));
            this.filterGrid.Controls.Add(this.allTypesCheck, 0, 0);
            this.filterGrid.Controls.Add(this.returnIdText, 5, 1);
            this.filterGrid.Controls.Add(this.returnsModifiedAfterCheck, 4, 0);
            this.filterGrid.Controls.Add(this.returnIdCheck, 4, 1);
            this.filterGrid.Controls.Add(this._1040Check, 0, 1);
            this.filterGrid.Controls.Add(this._706Check, 3, 0);
            this.filterGrid.Controls.Add(this._1120sCheck, 2, 0);
            this.filterGrid.Controls.Add(this._1120Check, 1, 0);
            this.filterGrid.Controls.Add(this._990Check, 3, 1);
            this.filterGrid.Controls.Add(this._1041Check, 2, 1);
            this.filterGrid.Controls.Add(this.returnModifiedAfterPicker, 5, 0);
            this.filterGrid.Controls.Add(this._1065Check, 1, 1);
            this.filterGrid.Controls.Add(this.notInInstallCheck, 0, 2);
            this.filterGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.filterGrid.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns;
            this.filterGrid.Location = new System.Drawing.Point(15, 23);
            this.filterGrid.Margin = new System.Windows.Forms.Padding(15, 3, 3, 3);
            this.filterGrid.Name = "filterGrid";
            this.filterGrid.RowCount = 3;
            this.filterGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.filterGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.filterGrid.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.filterGrid.Size = new System.Drawing.Size(588, 74);
            this.filterGrid.TabIndex = 0;
            // 
            // allTypesCheck
            // 
            this.allTypesCheck.AutoSize = true;
            this.allTypesCheck.Checked = true;
            this.allTypesCheck.CheckState = System.Windows.Forms.CheckState.Checked;
            this.allTypesCheck.Location = new System.Drawing.Point(3, 3);
            this.allTypesCheck.Name = "allTypesCheck";
            this.allTypesCheck.Size = new System.Drawing.Size(69, 17);
            this.allTypesCheck.TabIndex = 0;
            this.allTypesCheck.Text = "All Types";
            this.allTypesCheck.UseVisualStyleBackColor = true;
            this.allTypesCheck.CheckedChanged += new System.EventHandler(this.allTypesCheck_CheckedChanged);
            // 
            // returnIdText
            // 
            this.returnIdText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.returnIdText.Enabled = false;
            this.returnIdText.Location = new System.Drawing.Point(409, 28);
            this.returnIdText.MaxLength = 9;
            this.returnIdText.Name = "returnIdText";
            this.returnIdText.Size = new System.Drawing.Size(99, 20);
            this.returnIdText.TabIndex = 11;
            this.returnIdText.TextChanged += new System.EventHandler(this.returnIdText_TextChanged);
            this.returnIdText.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.returnIdText_KeyPress);
            // 
            // returnsModifiedAfterCheck
            // 
            this.returnsModifiedAfterCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.returnsModifiedAfterCheck.AutoSize = true;
            this.returnsModifiedAfterCheck.Location = new System.Drawing.Point(262, 5);
            this.returnsModifiedAfterCheck.Margin = new System.Windows.Forms.Padding(3, 3, 3, 1);
            this.returnsModifiedAfterCheck.Name = "returnsModifiedAfterCheck";
            this.returnsModifiedAfterCheck.Size = new System.Drawing.Size(134, 17);
            this.returnsModifiedAfterCheck.TabIndex = 8;
            this.returnsModifiedAfterCheck.Text = "Returns Modified After:";
            this.returnsModifiedAfterCheck.UseVisualStyleBackColor = true;
            this.returnsModifiedAfterCheck.CheckedChanged += new System.EventHandler(this.returnsModifiedAfterCheck_CheckedChanged);
            // 
            // returnIdCheck
            // 
            this.returnIdCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.returnIdCheck.AutoSize = true;
            this.returnIdCheck.Location = new System.Drawing.Point(262, 29);
            this.returnIdCheck.Name = "returnIdCheck";
            this.returnIdCheck.Size = new System.Drawing.Size(139, 17);
            this.returnIdCheck.TabIndex = 10;
            this.returnIdCheck.Text = "Return ID Starting With:";
            this.returnIdCheck.UseVisualStyleBackColor = true;
            this.returnIdCheck.CheckedChanged += new System.EventHandler(this.returnIdCheck_CheckedChanged);
            // 
            // _1040Check
            // 
            this._1040Check.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._1040Check.AutoSize = true;
            this._1040Check.Enabled = false;
            this._1040Check.Location = new System.Drawing.Point(3, 29);
            this._1040Check.Name = "_1040Check";
            this._1040Check.Size = new System.Drawing.Size(50, 17);
            this._1040Check.TabIndex = 1;
            this._1040Check.Text = "1040";
            this._1040Check.UseVisualStyleBackColor = true;
            this._1040Check.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // _706Check
            // 
            this._706Check.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._706Check.AutoSize = true;
            this._706Check.Enabled = false;
            this._706Check.Location = new System.Drawing.Point(201, 4);
            this._706Check.Name = "_706Check";
            this._706Check.Size = new System.Drawing.Size(44, 17);
            this._706Check.TabIndex = 6;
            this._706Check.Text = "706";
            this._706Check.UseVisualStyleBackColor = true;
            this._706Check.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // _1120sCheck
            // 
            this._1120sCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._1120sCheck.AutoSize = true;
            this._1120sCheck.Enabled = false;
            this._1120sCheck.Location = new System.Drawing.Point(136, 4);
            this._1120sCheck.Name = "_1120sCheck";
            this._1120sCheck.Size = new System.Drawing.Size(57, 17);
            this._1120sCheck.TabIndex = 4;
            this._1120sCheck.Text = "1120S";
            this._1120sCheck.UseVisualStyleBackColor = true;
            this._1120sCheck.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // _1120Check
            // 
            this._1120Check.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._1120Check.AutoSize = true;
            this._1120Check.Enabled = false;
            this._1120Check.Location = new System.Drawing.Point(79, 4);
            this._1120Check.Name = "_1120Check";
            this._1120Check.Size = new System.Drawing.Size(50, 17);
            this._1120Check.TabIndex = 2;
            this._1120Check.Text = "1120";
            this._1120Check.UseVisualStyleBackColor = true;
            this._1120Check.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // _990Check
            // 
            this._990Check.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._990Check.AutoSize = true;
            this._990Check.Enabled = false;
            this._990Check.Location = new System.Drawing.Point(201, 29);
            this._990Check.Name = "_990Check";
            this._990Check.Size = new System.Drawing.Size(44, 17);
            this._990Check.TabIndex = 7;
            this._990Check.Text = "990";
            this._990Check.UseVisualStyleBackColor = true;
            this._990Check.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // _1041Check
            // 
            this._1041Check.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._1041Check.AutoSize = true;
            this._1041Check.Enabled = false;
            this._1041Check.Location = new System.Drawing.Point(136, 29);
            this._1041Check.Name = "_1041Check";
            this._1041Check.Size = new System.Drawing.Size(50, 17);
            this._1041Check.TabIndex = 5;
            this._1041Check.Text = "1041";
            this._1041Check.UseVisualStyleBackColor = true;
            this._1041Check.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // returnModifiedAfterPicker
            // 
            this.returnModifiedAfterPicker.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.returnModifiedAfterPicker.Enabled = false;
            this.returnModifiedAfterPicker.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.returnModifiedAfterPicker.Location = new System.Drawing.Point(409, 3);
            this.returnModifiedAfterPicker.Name = "returnModifiedAfterPicker";
            this.returnModifiedAfterPicker.Size = new System.Drawing.Size(99, 20);
            this.returnModifiedAfterPicker.TabIndex = 9;
            this.returnModifiedAfterPicker.ValueChanged += new System.EventHandler(this.returnModifiedAfterPicker_ValueChanged);
            // 
            // _1065Check
            // 
            this._1065Check.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this._1065Check.AutoSize = true;
            this._1065Check.Enabled = false;
            this._1065Check.Location = new System.Drawing.Point(79, 29);
            this._1065Check.Name = "_1065Check";
            this._1065Check.Size = new System.Drawing.Size(50, 17);
            this._1065Check.TabIndex = 3;
            this._1065Check.Text = "1065";
            this._1065Check.UseVisualStyleBackColor = true;
            this._1065Check.CheckedChanged += new System.EventHandler(this.ReturnTypeCheck_CheckedChanged);
            // 
            // notInInstallCheck
            // 
            this.notInInstallCheck.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.notInInstallCheck.AutoSize = true;
            this.filterGrid.SetColumnSpan(this.notInInstallCheck, 5);
            this.notInInstallCheck.Location = new System.Drawing.Point(3, 53);
            this.notInInstallCheck.Name = "notInInstallCheck";
            this.notInInstallCheck.Size = new System.Drawing.Size(262, 19);
            this.notInInstallCheck.TabIndex = 12;
            this.notInInstallCheck.Text = "Show only returns not currently available in Corvina Tax.";
            this.notInInstallCheck.UseVisualStyleBackColor = true;
            this.notInInstallCheck.CheckedChanged += new System.EventHandler(this.notInInstallCheck_CheckedChanged);
            // 
            // ReturnDisplayControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.windowTextBorderGroupBox1);
            this.DoubleBuffered = true;
            this.Name = "ReturnDisplayControl";
            this.Size = new System.Drawing.Size(612, 400);
            this.windowTextBorderGroupBox1.ResumeLayout(false);
            this.mainPanel.ResumeLayout(false);
            this.mainPanel.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.filterGrid.ResumeLayout(false);
            this.filterGrid.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private WindowTextBorderGroupBox windowTextBorderGroupBox1;
        private ListView returnView;
        private ColumnHeader idColumn;
        private ColumnHeader nameColumn;
        private ColumnHeader typeColumn;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button unselectAllButton;
        private System.Windows.Forms.Button selectAllButton;
        private System.Windows.Forms.TableLayoutPanel filterGrid;
        private System.Windows.Forms.CheckBox allTypesCheck;
        private System.Windows.Forms.TextBox returnIdText;
        private System.Windows.Forms.CheckBox _990Check;
        private System.Windows.Forms.CheckBox returnsModifiedAfterCheck;
        private System.Windows.Forms.DateTimePicker returnModifiedAfterPicker;
        private System.Windows.Forms.CheckBox returnIdCheck;
        private System.Windows.Forms.CheckBox _1040Check;
        private System.Windows.Forms.CheckBox _1041Check;
        private System.Windows.Forms.CheckBox _706Check;
        private System.Windows.Forms.CheckBox _1120sCheck;
        private System.Windows.Forms.CheckBox _1120Check;
        private System.Windows.Forms.CheckBox _1065Check;
        private ColumnHeader lastModifiedColumn;
        private Label filterLabel;
        private CheckBox notInInstallCheck;
        private TableLayoutPanel mainPanel;
    }
}

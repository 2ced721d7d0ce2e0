namespace BackupRestore
{
	public partial class ManageSFPBackupsWindow
	{
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.backupView = new System.Windows.Forms.ListView();
			this.descriptionColumn = new System.Windows.Forms.ColumnHeader();
			this.dateHeader = new System.Windows.Forms.ColumnHeader();
			this.sizecolumn = new System.Windows.Forms.ColumnHeader();
			this.helpButton = new System.Windows.Forms.Button();
			this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			this.closeButton = new System.Windows.Forms.Button();
			this.deleteButton = new System.Windows.Forms.Button();
			this.toolTips = new System.Windows.Forms.ToolTip(this.components);
			System.Windows.Forms.TableLayoutPanel tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			tableLayoutPanel1.SuspendLayout();
			this.flowLayoutPanel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanel1
			// 
			tableLayoutPanel1.ColumnCount = 2;
			tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.08949F));
			tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 223F));
			tableLayoutPanel1.Controls.Add(this.backupView, 0, 0);
			tableLayoutPanel1.Controls.Add(this.helpButton, 0, 1);
			tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 1, 1);
			tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			tableLayoutPanel1.Name = "tableLayoutPanel1";
			tableLayoutPanel1.RowCount = 2;
			tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 88.69863F));
			tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.30137F));
			tableLayoutPanel1.Size = new System.Drawing.Size(527, 292);
			tableLayoutPanel1.TabIndex = 0;
			// 
			// backupView
			// 
			this.backupView.CheckBoxes = true;
			this.backupView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.descriptionColumn,
			this.dateHeader,
			this.sizecolumn});
			tableLayoutPanel1.SetColumnSpan(this.backupView, 2);
			this.backupView.Dock = System.Windows.Forms.DockStyle.Fill;
			this.backupView.FullRowSelect = true;
			this.backupView.GridLines = true;
			this.backupView.Location = new System.Drawing.Point(3, 3);
			this.backupView.MultiSelect = false;
			this.backupView.Name = "backupView";
			this.backupView.Size = new System.Drawing.Size(521, 253);
			this.backupView.TabIndex = 0;
			this.backupView.UseCompatibleStateImageBehavior = false;
			this.backupView.View = System.Windows.Forms.View.Details;
			// 
			// descriptionColumn
			// 
			this.descriptionColumn.Text = "Description";
			this.descriptionColumn.Width = 249;
			// 
			// dateHeader
			// 
			this.dateHeader.Text = "Date/Time Created";
			this.dateHeader.Width = 143;
			// 
			// sizecolumn
			// 
			this.sizecolumn.Text = "Size";
			this.sizecolumn.Width = 125;
			// 
			// helpButton
			// 
			this.helpButton.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.helpButton.Location = new System.Drawing.Point(3, 264);
			this.helpButton.Name = "helpButton";
			this.helpButton.Size = new System.Drawing.Size(75, 23);
			this.helpButton.TabIndex = 2;
			this.helpButton.Text = "&Help";
			this.helpButton.UseVisualStyleBackColor = true;
			this.helpButton.Click += new System.EventHandler(this.helpButton_Click);
			// 
			// flowLayoutPanel1
			// 
			this.flowLayoutPanel1.Controls.Add(this.closeButton);
			this.flowLayoutPanel1.Controls.Add(this.deleteButton);
			this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
			this.flowLayoutPanel1.Location = new System.Drawing.Point(304, 259);
			this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
			this.flowLayoutPanel1.Name = "flowLayoutPanel1";
			this.flowLayoutPanel1.Size = new System.Drawing.Size(223, 33);
			this.flowLayoutPanel1.TabIndex = 1;
			// 
			// closeButton
			// 
			this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.closeButton.Location = new System.Drawing.Point(145, 5);
			this.closeButton.Margin = new System.Windows.Forms.Padding(3, 5, 3, 3);
			this.closeButton.Name = "closeButton";
			this.closeButton.Size = new System.Drawing.Size(75, 23);
			this.closeButton.TabIndex = 1;
			this.closeButton.Text = "&Close";
			this.closeButton.UseVisualStyleBackColor = true;
			// 
			// deleteButton
			// 
			this.deleteButton.Anchor = System.Windows.Forms.AnchorStyles.Left;
			this.deleteButton.Location = new System.Drawing.Point(61, 5);
			this.deleteButton.Margin = new System.Windows.Forms.Padding(3, 5, 6, 3);
			this.deleteButton.Name = "deleteButton";
			this.deleteButton.Size = new System.Drawing.Size(75, 23);
			this.deleteButton.TabIndex = 0;
			this.deleteButton.Text = "&Delete";
			this.deleteButton.UseVisualStyleBackColor = true;
			this.deleteButton.Click += new System.EventHandler(this.deleteButton_Click);
			// 
			// ManageSFPBackupsWindow
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.closeButton;
			this.ClientSize = new System.Drawing.Size(527, 292);
			this.Controls.Add(tableLayoutPanel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ManageSFPBackupsWindow";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Manage SFP One-Time Backups";
			this.Load += new System.EventHandler(this.ManageSFPBackupsWindow_Load);
			tableLayoutPanel1.ResumeLayout(false);
			this.flowLayoutPanel1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.ListView backupView;
		private System.Windows.Forms.Button helpButton;
		private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
		private System.Windows.Forms.Button closeButton;
		private System.Windows.Forms.Button deleteButton;
		private System.Windows.Forms.ToolTip toolTips;
		private System.Windows.Forms.ColumnHeader descriptionColumn;
		private System.Windows.Forms.ColumnHeader dateHeader;
		private System.Windows.Forms.ColumnHeader sizecolumn;
	}
}

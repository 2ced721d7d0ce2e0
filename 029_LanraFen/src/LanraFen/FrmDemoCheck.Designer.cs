namespace LanraFen
{
    partial class FrmDemoCheck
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
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.dataGridViewTaxPayer = new System.Windows.Forms.DataGridView();
            this.dataGridViewSpouse = new System.Windows.Forms.DataGridView();
            this.dataGridViewAddress = new System.Windows.Forms.DataGridView();
            this.LabelSeeAll = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.labelNoChanges = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnImport = new System.Windows.Forms.Button();
            this.flowLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewTaxPayer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewSpouse)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewAddress)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.flowLayoutPanel1.AutoScroll = true;
            this.flowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.flowLayoutPanel1.Controls.Add(this.dataGridViewTaxPayer);
            this.flowLayoutPanel1.Controls.Add(this.dataGridViewSpouse);
            this.flowLayoutPanel1.Controls.Add(this.dataGridViewAddress);
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 31);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(530, 365);
            this.flowLayoutPanel1.TabIndex = 5;
            // 
            // dataGridViewTaxPayer
            // 
            this.dataGridViewTaxPayer.AllowUserToAddRows = false;
            this.dataGridViewTaxPayer.AllowUserToDeleteRows = false;
            this.dataGridViewTaxPayer.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewTaxPayer.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridViewTaxPayer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewTaxPayer.Location = new System.Drawing.Point(3, 3);
            this.dataGridViewTaxPayer.MultiSelect = false;
            this.dataGridViewTaxPayer.Name = "dataGridViewTaxPayer";
            this.dataGridViewTaxPayer.ReadOnly = true;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewTaxPayer.RowHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridViewTaxPayer.RowHeadersVisible = false;
            this.dataGridViewTaxPayer.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dataGridViewTaxPayer.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dataGridViewTaxPayer.Size = new System.Drawing.Size(515, 113);
            this.dataGridViewTaxPayer.TabIndex = 4;
            this.dataGridViewTaxPayer.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewTaxPayer_CellContentClick);
            this.dataGridViewTaxPayer.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dataGridViewTaxPayer_DataBindingComplete);
            // 
            // dataGridViewSpouse
            // 
            this.dataGridViewSpouse.AllowUserToAddRows = false;
            this.dataGridViewSpouse.AllowUserToDeleteRows = false;
            this.dataGridViewSpouse.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewSpouse.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridViewSpouse.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewSpouse.Location = new System.Drawing.Point(3, 122);
            this.dataGridViewSpouse.MultiSelect = false;
            this.dataGridViewSpouse.Name = "dataGridViewSpouse";
            this.dataGridViewSpouse.ReadOnly = true;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewSpouse.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.dataGridViewSpouse.RowHeadersVisible = false;
            this.dataGridViewSpouse.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dataGridViewSpouse.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dataGridViewSpouse.Size = new System.Drawing.Size(515, 113);
            this.dataGridViewSpouse.TabIndex = 5;
            this.dataGridViewSpouse.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dataGridViewSpouse_DataBindingComplete);
            // 
            // dataGridViewAddress
            // 
            this.dataGridViewAddress.AllowUserToAddRows = false;
            this.dataGridViewAddress.AllowUserToDeleteRows = false;
            this.dataGridViewAddress.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewAddress.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle5;
            this.dataGridViewAddress.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewAddress.Location = new System.Drawing.Point(3, 241);
            this.dataGridViewAddress.MultiSelect = false;
            this.dataGridViewAddress.Name = "dataGridViewAddress";
            this.dataGridViewAddress.ReadOnly = true;
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewAddress.RowHeadersDefaultCellStyle = dataGridViewCellStyle6;
            this.dataGridViewAddress.RowHeadersVisible = false;
            this.dataGridViewAddress.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dataGridViewAddress.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dataGridViewAddress.Size = new System.Drawing.Size(515, 113);
            this.dataGridViewAddress.TabIndex = 6;
            this.dataGridViewAddress.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dataGridViewAddress_DataBindingComplete);
            // 
            // LabelSeeAll
            // 
            this.LabelSeeAll.AutoEllipsis = true;
            this.LabelSeeAll.BackColor = System.Drawing.SystemColors.Control;
            this.LabelSeeAll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.LabelSeeAll.Dock = System.Windows.Forms.DockStyle.Top;
            this.LabelSeeAll.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.LabelSeeAll.Location = new System.Drawing.Point(0, 0);
            this.LabelSeeAll.Name = "LabelSeeAll";
            this.LabelSeeAll.Size = new System.Drawing.Size(530, 31);
            this.LabelSeeAll.TabIndex = 2;
            this.LabelSeeAll.Text = "See All Data";
            this.LabelSeeAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.LabelSeeAll.Click += new System.EventHandler(this.LabelSeeAll_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.labelNoChanges);
            this.panel1.Controls.Add(this.btnCancel);
            this.panel1.Controls.Add(this.btnImport);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 396);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(530, 38);
            this.panel1.TabIndex = 9;
            // 
            // labelNoChanges
            // 
            this.labelNoChanges.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelNoChanges.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelNoChanges.Location = new System.Drawing.Point(13, 4);
            this.labelNoChanges.Name = "labelNoChanges";
            this.labelNoChanges.Size = new System.Drawing.Size(204, 32);
            this.labelNoChanges.TabIndex = 31;
            this.labelNoChanges.Text = "There are no changes between the tax return and the taxpayer data.\r\n";
            this.labelNoChanges.Visible = false;
            // 
            // btnCancel
            // 
            this.btnCancel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnCancel.Location = new System.Drawing.Point(324, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 29;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click_2);
            // 
            // btnImport
            // 
            this.btnImport.BackColor = System.Drawing.SystemColors.ControlLight;
            this.btnImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnImport.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnImport.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnImport.Location = new System.Drawing.Point(243, 6);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(75, 23);
            this.btnImport.TabIndex = 30;
            this.btnImport.Text = "Download";
            this.btnImport.UseVisualStyleBackColor = false;
            this.btnImport.Click += new System.EventHandler(this.btnImport_Click_1);
            // 
            // FrmDemoCheck
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(530, 434);
            this.Controls.Add(this.flowLayoutPanel1);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.LabelSeeAll);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmDemoCheck";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Personal Data Update";
            this.flowLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewTaxPayer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewSpouse)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewAddress)).EndInit();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.DataGridView dataGridViewTaxPayer;
        private System.Windows.Forms.DataGridView dataGridViewSpouse;
        private System.Windows.Forms.DataGridView dataGridViewAddress;
        internal System.Windows.Forms.Label LabelSeeAll;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnImport;
        private System.Windows.Forms.Label labelNoChanges;
    }
}

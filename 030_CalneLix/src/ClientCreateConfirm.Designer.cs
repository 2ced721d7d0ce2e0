using System.Windows.Forms;

namespace CalneLix
{
    partial class ClientCreateConfirm : Form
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            this.btnAddNewClient = new System.Windows.Forms.Button();
            this.panelGridMenu = new System.Windows.Forms.Panel();
            this.lblProgress = new System.Windows.Forms.Label();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkSendActEmail = new System.Windows.Forms.CheckBox();
            this.dgvClientList = new System.Windows.Forms.DataGridView();
            this.dataGridViewDeleteButton = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.taxPayerFullNameDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.taxPayerFirstNameDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.taxPayerLastNameDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.taxPayerIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.taxPayerEmailDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tPClientBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.panelGridMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvClientList)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tPClientBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // btnAddNewClient
            // 
            this.btnAddNewClient.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAddNewClient.Location = new System.Drawing.Point(20, 473);
            this.btnAddNewClient.Name = "btnAddNewClient";
            this.btnAddNewClient.Size = new System.Drawing.Size(75, 23);
            this.btnAddNewClient.TabIndex = 42;
            this.btnAddNewClient.Text = "&Create";
            this.btnAddNewClient.UseVisualStyleBackColor = true;
            this.btnAddNewClient.Click += new System.EventHandler(this.btnAddNewClient_Click);
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.Controls.Add(this.lblProgress);
            this.panelGridMenu.Controls.Add(this.progressBar1);
            this.panelGridMenu.Controls.Add(this.label3);
            this.panelGridMenu.Controls.Add(this.label2);
            this.panelGridMenu.Controls.Add(this.btnCancel);
            this.panelGridMenu.Controls.Add(this.chkSendActEmail);
            this.panelGridMenu.Controls.Add(this.btnAddNewClient);
            this.panelGridMenu.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelGridMenu.Location = new System.Drawing.Point(579, 0);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new System.Drawing.Size(190, 508);
            this.panelGridMenu.TabIndex = 3;
            // 
            // lblProgress
            // 
            this.lblProgress.Location = new System.Drawing.Point(20, 409);
            this.lblProgress.Name = "lblProgress";
            this.lblProgress.Size = new System.Drawing.Size(158, 23);
            this.lblProgress.TabIndex = 50;
            this.lblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblProgress.Visible = false;
            // 
            // progressBar1
            // 
            this.progressBar1.Location = new System.Drawing.Point(20, 435);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(158, 23);
            this.progressBar1.TabIndex = 49;
            this.progressBar1.Visible = false;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(9, 126);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(170, 52);
            this.label3.TabIndex = 48;
            this.label3.Text = "SecureFilePro accounts will be created for all the selected clients";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(9, 27);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(170, 52);
            this.label2.TabIndex = 47;
            this.label2.Text = "Send an activation email now with account setup instructions for the client.";
            this.label2.Click += new System.EventHandler(this.label2_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Location = new System.Drawing.Point(103, 473);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 45;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // chkSendActEmail
            // 
            this.chkSendActEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkSendActEmail.Location = new System.Drawing.Point(12, 6);
            this.chkSendActEmail.Name = "chkSendActEmail";
            this.chkSendActEmail.Size = new System.Drawing.Size(166, 18);
            this.chkSendActEmail.TabIndex = 43;
            this.chkSendActEmail.Text = "Send activation email";
            this.chkSendActEmail.UseVisualStyleBackColor = true;
            // 
            // dgvClientList
            // 
            this.dgvClientList.AllowUserToAddRows = false;
            this.dgvClientList.AllowUserToDeleteRows = false;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.ControlLight;
            this.dgvClientList.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvClientList.AutoGenerateColumns = false;
            this.dgvClientList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.dgvClientList.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvClientList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvClientList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewDeleteButton,
            this.taxPayerFullNameDataGridViewTextBoxColumn,
            this.taxPayerFirstNameDataGridViewTextBoxColumn,
            this.taxPayerLastNameDataGridViewTextBoxColumn,
            this.taxPayerIDDataGridViewTextBoxColumn,
            this.taxPayerEmailDataGridViewTextBoxColumn});
            this.dgvClientList.DataSource = this.tPClientBindingSource;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvClientList.DefaultCellStyle = dataGridViewCellStyle4;
            this.dgvClientList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvClientList.GridColor = System.Drawing.SystemColors.Window;
            this.dgvClientList.Location = new System.Drawing.Point(0, 0);
            this.dgvClientList.Name = "dgvClientList";
            this.dgvClientList.RowHeadersVisible = false;
            this.dgvClientList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvClientList.Size = new System.Drawing.Size(579, 508);
            this.dgvClientList.TabIndex = 4;
            this.dgvClientList.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvClientList_CellClick);
            this.dgvClientList.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvClientList_CellValidating);
            // 
            // dataGridViewDeleteButton
            // 
            this.dataGridViewDeleteButton.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewDeleteButton.FalseValue = "false";
            this.dataGridViewDeleteButton.FillWeight = 10F;
            this.dataGridViewDeleteButton.HeaderText = "";
            this.dataGridViewDeleteButton.Name = "dataGridViewDeleteButton";
            this.dataGridViewDeleteButton.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewDeleteButton.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.dataGridViewDeleteButton.TrueValue = "true";
            // 
            // taxPayerFullNameDataGridViewTextBoxColumn
            // 
            this.taxPayerFullNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.taxPayerFullNameDataGridViewTextBoxColumn.DataPropertyName = "TaxPayerFullName";
            this.taxPayerFullNameDataGridViewTextBoxColumn.FillWeight = 60F;
            this.taxPayerFullNameDataGridViewTextBoxColumn.HeaderText = "Name";
            this.taxPayerFullNameDataGridViewTextBoxColumn.Name = "taxPayerFullNameDataGridViewTextBoxColumn";
            // 
            // taxPayerFirstNameDataGridViewTextBoxColumn
            // 
            this.taxPayerFirstNameDataGridViewTextBoxColumn.DataPropertyName = "TaxPayerFirstName";
            this.taxPayerFirstNameDataGridViewTextBoxColumn.HeaderText = "TaxPayerFirstName";
            this.taxPayerFirstNameDataGridViewTextBoxColumn.Name = "taxPayerFirstNameDataGridViewTextBoxColumn";
            this.taxPayerFirstNameDataGridViewTextBoxColumn.Visible = false;
            // 
            // taxPayerLastNameDataGridViewTextBoxColumn
            // 
            this.taxPayerLastNameDataGridViewTextBoxColumn.DataPropertyName = "TaxPayerLastName";
            this.taxPayerLastNameDataGridViewTextBoxColumn.HeaderText = "TaxPayerLastName";
            this.taxPayerLastNameDataGridViewTextBoxColumn.Name = "taxPayerLastNameDataGridViewTextBoxColumn";
            this.taxPayerLastNameDataGridViewTextBoxColumn.Visible = false;
            // 
            // taxPayerIDDataGridViewTextBoxColumn
            // 
            this.taxPayerIDDataGridViewTextBoxColumn.DataPropertyName = "TaxPayerID";
            this.taxPayerIDDataGridViewTextBoxColumn.HeaderText = "TaxPayerID";
            this.taxPayerIDDataGridViewTextBoxColumn.Name = "taxPayerIDDataGridViewTextBoxColumn";
            this.taxPayerIDDataGridViewTextBoxColumn.Visible = false;
            // 
            // taxPayerEmailDataGridViewTextBoxColumn
            // 
            this.taxPayerEmailDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.taxPayerEmailDataGridViewTextBoxColumn.DataPropertyName = "TaxPayerEmail";
            this.taxPayerEmailDataGridViewTextBoxColumn.FillWeight = 30F;
            this.taxPayerEmailDataGridViewTextBoxColumn.HeaderText = "Email";
            this.taxPayerEmailDataGridViewTextBoxColumn.Name = "taxPayerEmailDataGridViewTextBoxColumn";
            // 
            // tPClientBindingSource
            // 
            this.tPClientBindingSource.DataSource = typeof(global::CalneLix.Models.TPClient2);
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            this.backgroundWorker1.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorker1_ProgressChanged);
            this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorker1_RunWorkerCompleted);
            // 
            // ClientCreateConfirm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(769, 508);
            this.Controls.Add(this.dgvClientList);
            this.Controls.Add(this.panelGridMenu);
            this.Name = "ClientCreateConfirm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Create SFP Client List";
            this.Load += new System.EventHandler(this.ClientCreateConfirm_Load);
            this.panelGridMenu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvClientList)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tPClientBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        private Button btnAddNewClient;
        private System.Windows.Forms.Panel panelGridMenu;
        private System.Windows.Forms.CheckBox chkSendActEmail;
        private System.Windows.Forms.DataGridView dgvClientList;
        private Button btnCancel;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.BindingSource tPClientBindingSource;
        private DataGridViewCheckBoxColumn dataGridViewDeleteButton;
        private DataGridViewTextBoxColumn taxPayerFullNameDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn taxPayerFirstNameDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn taxPayerLastNameDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn taxPayerIDDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn taxPayerEmailDataGridViewTextBoxColumn;
        private ProgressBar progressBar1;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private Label lblProgress;
    }
}

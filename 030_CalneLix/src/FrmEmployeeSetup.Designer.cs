namespace CalneLix
{
    partial class FrmEmployeeSetup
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
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.SFPEmployeeSetupLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelLeft = new System.Windows.Forms.Panel();
            this.panelRight = new System.Windows.Forms.Panel();
            this.MessageLabel = new System.Windows.Forms.Label();
            this.panelClientList = new System.Windows.Forms.Panel();
            this.dgvEmployeeList = new System.Windows.Forms.DataGridView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miEditClient = new System.Windows.Forms.ToolStripMenuItem();
            this.miResetPassword = new System.Windows.Forms.ToolStripMenuItem();
            this.miSendFilesMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.miSendOrgEmail = new System.Windows.Forms.ToolStripMenuItem();
            this.panelGridMenu = new System.Windows.Forms.Panel();
            this.btnExcel = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.btnEditEmployee = new System.Windows.Forms.Button();
            this.btnResendActivationEmail = new System.Windows.Forms.Button();
            this.btnResetPassword = new System.Windows.Forms.Button();
            this.btnDeleteEmployee = new System.Windows.Forms.Button();
            this.PanelTop = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lblPrimaryName = new System.Windows.Forms.Label();
            this.btnEmailNotificationSettings = new System.Windows.Forms.Button();
            this.lblPrimaryEmail = new System.Windows.Forms.Label();
            this.labelPrimaryAdmin = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.lblClientList = new System.Windows.Forms.Label();
            this.btnAddNewEmployee = new System.Windows.Forms.Button();
            this.panelEditClient = new System.Windows.Forms.Panel();
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbEmployeeAccessLevel = new System.Windows.Forms.ComboBox();
            this.lblEmployeeEditNew = new System.Windows.Forms.Label();
            this.btnEmployeeCancel = new System.Windows.Forms.Button();
            this.FirstTXT = new System.Windows.Forms.TextBox();
            this.LastTXT = new System.Windows.Forms.TextBox();
            this.txtEmail = new System.Windows.Forms.TextBox();
            this.labelAccessLevel = new System.Windows.Forms.Label();
            this.Label13 = new System.Windows.Forms.Label();
            this.txtConfirmEmail = new System.Windows.Forms.TextBox();
            this.Label12 = new System.Windows.Forms.Label();
            this.Label10 = new System.Windows.Forms.Label();
            this.btnEmployeeOk = new System.Windows.Forms.Button();
            this.Label9 = new System.Windows.Forms.Label();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.SFPEmployeeSetupLayoutPanel.SuspendLayout();
            this.panelRight.SuspendLayout();
            this.panelClientList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvEmployeeList)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.panelGridMenu.SuspendLayout();
            this.PanelTop.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panelEditClient.SuspendLayout();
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
            this.MessagesPadding.Size = new System.Drawing.Size(873, 762);
            this.MessagesPadding.TabIndex = 16;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPanel.Controls.Add(this.SFPEmployeeSetupLayoutPanel);
            this.MessagesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPanel.Location = new System.Drawing.Point(6, 6);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(861, 750);
            this.MessagesPanel.TabIndex = 0;
            // 
            // SFPEmployeeSetupLayoutPanel
            // 
            this.SFPEmployeeSetupLayoutPanel.AutoSize = true;
            this.SFPEmployeeSetupLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.SFPEmployeeSetupLayoutPanel.ColumnCount = 3;
            this.SFPEmployeeSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18F));
            this.SFPEmployeeSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57F));
            this.SFPEmployeeSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.SFPEmployeeSetupLayoutPanel.Controls.Add(this.panelLeft, 0, 2);
            this.SFPEmployeeSetupLayoutPanel.Controls.Add(this.panelRight, 2, 2);
            this.SFPEmployeeSetupLayoutPanel.Controls.Add(this.panelClientList, 0, 1);
            this.SFPEmployeeSetupLayoutPanel.Controls.Add(this.PanelTop, 0, 0);
            this.SFPEmployeeSetupLayoutPanel.Controls.Add(this.panelEditClient, 1, 2);
            this.SFPEmployeeSetupLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SFPEmployeeSetupLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.SFPEmployeeSetupLayoutPanel.Name = "SFPEmployeeSetupLayoutPanel";
            this.SFPEmployeeSetupLayoutPanel.RowCount = 3;
            this.SFPEmployeeSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75F));
            this.SFPEmployeeSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 333F));
            this.SFPEmployeeSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8F));
            this.SFPEmployeeSetupLayoutPanel.Size = new System.Drawing.Size(861, 750);
            this.SFPEmployeeSetupLayoutPanel.TabIndex = 0;
            // 
            // panelLeft
            // 
            this.panelLeft.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelLeft.Location = new System.Drawing.Point(3, 411);
            this.panelLeft.Name = "panelLeft";
            this.panelLeft.Size = new System.Drawing.Size(148, 336);
            this.panelLeft.TabIndex = 31;
            // 
            // panelRight
            // 
            this.panelRight.Controls.Add(this.MessageLabel);
            this.panelRight.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelRight.Location = new System.Drawing.Point(647, 411);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(211, 336);
            this.panelRight.TabIndex = 30;
            // 
            // MessageLabel
            // 
            this.MessageLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.MessageLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.MessageLabel.Location = new System.Drawing.Point(0, 0);
            this.MessageLabel.Name = "MessageLabel";
            this.MessageLabel.Size = new System.Drawing.Size(211, 209);
            this.MessageLabel.TabIndex = 30;
            // 
            // panelClientList
            // 
            this.panelClientList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPEmployeeSetupLayoutPanel.SetColumnSpan(this.panelClientList, 3);
            this.panelClientList.Controls.Add(this.dgvEmployeeList);
            this.panelClientList.Controls.Add(this.panelGridMenu);
            this.panelClientList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelClientList.Location = new System.Drawing.Point(3, 78);
            this.panelClientList.Name = "panelClientList";
            this.panelClientList.Size = new System.Drawing.Size(855, 327);
            this.panelClientList.TabIndex = 2;
            // 
            // dgvEmployeeList
            // 
            this.dgvEmployeeList.AllowUserToAddRows = false;
            this.dgvEmployeeList.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
            this.dgvEmployeeList.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvEmployeeList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvEmployeeList.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvEmployeeList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvEmployeeList.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvEmployeeList.Location = new System.Drawing.Point(0, 0);
            this.dgvEmployeeList.MultiSelect = false;
            this.dgvEmployeeList.Name = "dgvEmployeeList";
            this.dgvEmployeeList.ReadOnly = true;
            this.dgvEmployeeList.RowHeadersVisible = false;
            this.dgvEmployeeList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvEmployeeList.Size = new System.Drawing.Size(853, 279);
            this.dgvEmployeeList.TabIndex = 0;
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miEditClient,
            this.miResetPassword,
            this.miSendFilesMenu,
            this.miSendOrgEmail});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.ShowImageMargin = false;
            this.contextMenuStrip1.Size = new System.Drawing.Size(165, 114);
            // 
            // miEditClient
            // 
            this.miEditClient.Name = "miEditClient";
            this.miEditClient.Size = new System.Drawing.Size(164, 22);
            this.miEditClient.Text = "Edit Employee";
            this.miEditClient.Click += new System.EventHandler(this.miEditClient_Click);
            // 
            // miResetPassword
            // 
            this.miResetPassword.Name = "miResetPassword";
            this.miResetPassword.Size = new System.Drawing.Size(164, 22);
            this.miResetPassword.Text = "Delete Employee";
            this.miResetPassword.Click += new System.EventHandler(this.miResetPassword_Click);
            // 
            // miSendFilesMenu
            // 
            this.miSendFilesMenu.Name = "miSendFilesMenu";
            this.miSendFilesMenu.Size = new System.Drawing.Size(164, 22);
            this.miSendFilesMenu.Text = "Reset Password";
            this.miSendFilesMenu.Click += new System.EventHandler(this.miSendFilesMenu_Click);
            // 
            // miSendOrgEmail
            // 
            this.miSendOrgEmail.Name = "miSendOrgEmail";
            this.miSendOrgEmail.Size = new System.Drawing.Size(164, 22);
            this.miSendOrgEmail.Text = "Send Activation Email";
            this.miSendOrgEmail.Click += new System.EventHandler(this.miSendOrgEmail_Click);
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.Controls.Add(this.btnExcel);
            this.panelGridMenu.Controls.Add(this.label4);
            this.panelGridMenu.Controls.Add(this.label1);
            this.panelGridMenu.Controls.Add(this.btnEditEmployee);
            this.panelGridMenu.Controls.Add(this.btnResendActivationEmail);
            this.panelGridMenu.Controls.Add(this.btnResetPassword);
            this.panelGridMenu.Controls.Add(this.btnDeleteEmployee);
            this.panelGridMenu.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelGridMenu.Location = new System.Drawing.Point(0, 279);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new System.Drawing.Size(853, 46);
            this.panelGridMenu.TabIndex = 1;
            // 
            // btnExcel
            // 
            this.btnExcel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExcel.Location = new System.Drawing.Point(521, 21);
            this.btnExcel.Name = "btnExcel";
            this.btnExcel.Size = new System.Drawing.Size(94, 23);
            this.btnExcel.TabIndex = 48;
            this.btnExcel.Text = "E&xport to Excel";
            this.btnExcel.UseVisualStyleBackColor = true;
            this.btnExcel.Click += new System.EventHandler(this.btnExcel_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(133, 8);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(122, 13);
            this.label4.TabIndex = 44;
            this.label4.Text = "Resend Activation Email";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(37, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(84, 13);
            this.label1.TabIndex = 43;
            this.label1.Text = "Reset Password";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnEditEmployee
            // 
            this.btnEditEmployee.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnEditEmployee.Location = new System.Drawing.Point(639, 21);
            this.btnEditEmployee.Name = "btnEditEmployee";
            this.btnEditEmployee.Size = new System.Drawing.Size(75, 23);
            this.btnEditEmployee.TabIndex = 12;
            this.btnEditEmployee.Text = "Edit Employee";
            this.btnEditEmployee.UseVisualStyleBackColor = true;
            this.btnEditEmployee.Click += new System.EventHandler(this.btnEditEmployee_Click);
            // 
            // btnResendActivationEmail
            // 
            this.btnResendActivationEmail.Location = new System.Drawing.Point(157, 21);
            this.btnResendActivationEmail.Name = "btnResendActivationEmail";
            this.btnResendActivationEmail.Size = new System.Drawing.Size(75, 23);
            this.btnResendActivationEmail.TabIndex = 10;
            this.btnResendActivationEmail.Text = "Resend";
            this.btnResendActivationEmail.UseVisualStyleBackColor = true;
            this.btnResendActivationEmail.Click += new System.EventHandler(this.btnResendActivationEmail_Click);
            // 
            // btnResetPassword
            // 
            this.btnResetPassword.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnResetPassword.Location = new System.Drawing.Point(42, 21);
            this.btnResetPassword.Name = "btnResetPassword";
            this.btnResetPassword.Size = new System.Drawing.Size(75, 23);
            this.btnResetPassword.TabIndex = 9;
            this.btnResetPassword.Text = "Reset";
            this.btnResetPassword.UseVisualStyleBackColor = true;
            this.btnResetPassword.Click += new System.EventHandler(this.btnResetPassword_Click);
            // 
            // btnDeleteEmployee
            // 
            this.btnDeleteEmployee.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDeleteEmployee.Location = new System.Drawing.Point(738, 21);
            this.btnDeleteEmployee.Name = "btnDeleteEmployee";
            this.btnDeleteEmployee.Size = new System.Drawing.Size(75, 23);
            this.btnDeleteEmployee.TabIndex = 8;
            this.btnDeleteEmployee.Text = "Delete Employee";
            this.btnDeleteEmployee.UseVisualStyleBackColor = true;
            this.btnDeleteEmployee.Click += new System.EventHandler(this.btnDeleteEmployee_Click);
            // 
            // PanelTop
            // 
            this.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPEmployeeSetupLayoutPanel.SetColumnSpan(this.PanelTop, 3);
            this.PanelTop.Controls.Add(this.groupBox1);
            this.PanelTop.Controls.Add(this.label3);
            this.PanelTop.Controls.Add(this.textBox1);
            this.PanelTop.Controls.Add(this.lblClientList);
            this.PanelTop.Controls.Add(this.btnAddNewEmployee);
            this.PanelTop.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PanelTop.Location = new System.Drawing.Point(3, 3);
            this.PanelTop.Name = "PanelTop";
            this.PanelTop.Size = new System.Drawing.Size(855, 69);
            this.PanelTop.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.lblPrimaryName);
            this.groupBox1.Controls.Add(this.btnEmailNotificationSettings);
            this.groupBox1.Controls.Add(this.lblPrimaryEmail);
            this.groupBox1.Controls.Add(this.labelPrimaryAdmin);
            this.groupBox1.Location = new System.Drawing.Point(441, -1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(259, 70);
            this.groupBox1.TabIndex = 51;
            this.groupBox1.TabStop = false;
            // 
            // lblPrimaryName
            // 
            this.lblPrimaryName.AutoSize = true;
            this.lblPrimaryName.Location = new System.Drawing.Point(13, 35);
            this.lblPrimaryName.Name = "lblPrimaryName";
            this.lblPrimaryName.Size = new System.Drawing.Size(70, 13);
            this.lblPrimaryName.TabIndex = 48;
            this.lblPrimaryName.Text = "Primary name";
            // 
            // btnEmailNotificationSettings
            // 
            this.btnEmailNotificationSettings.AutoSize = true;
            this.btnEmailNotificationSettings.Location = new System.Drawing.Point(178, 7);
            this.btnEmailNotificationSettings.Name = "btnEmailNotificationSettings";
            this.btnEmailNotificationSettings.Size = new System.Drawing.Size(75, 23);
            this.btnEmailNotificationSettings.TabIndex = 47;
            this.btnEmailNotificationSettings.Text = "&Edit";
            this.btnEmailNotificationSettings.UseVisualStyleBackColor = true;
            this.btnEmailNotificationSettings.Click += new System.EventHandler(this.btnEmailNotificationSettings_Click);
            // 
            // lblPrimaryEmail
            // 
            this.lblPrimaryEmail.AutoSize = true;
            this.lblPrimaryEmail.Location = new System.Drawing.Point(15, 49);
            this.lblPrimaryEmail.Name = "lblPrimaryEmail";
            this.lblPrimaryEmail.Size = new System.Drawing.Size(68, 13);
            this.lblPrimaryEmail.TabIndex = 49;
            this.lblPrimaryEmail.Text = "Primary email";
            // 
            // labelPrimaryAdmin
            // 
            this.labelPrimaryAdmin.AutoSize = true;
            this.labelPrimaryAdmin.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPrimaryAdmin.Location = new System.Drawing.Point(6, 9);
            this.labelPrimaryAdmin.Name = "labelPrimaryAdmin";
            this.labelPrimaryAdmin.Size = new System.Drawing.Size(164, 17);
            this.labelPrimaryAdmin.TabIndex = 50;
            this.labelPrimaryAdmin.Text = "Primary Administrator";
            this.labelPrimaryAdmin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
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
            this.textBox1.Location = new System.Drawing.Point(67, 34);
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new System.Drawing.Size(190, 20);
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
            this.lblClientList.Text = "Employee List";
            this.lblClientList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnAddNewEmployee
            // 
            this.btnAddNewEmployee.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAddNewEmployee.Location = new System.Drawing.Point(775, 5);
            this.btnAddNewEmployee.Name = "btnAddNewEmployee";
            this.btnAddNewEmployee.Size = new System.Drawing.Size(75, 23);
            this.btnAddNewEmployee.TabIndex = 42;
            this.btnAddNewEmployee.Text = "Add New";
            this.btnAddNewEmployee.UseVisualStyleBackColor = true;
            this.btnAddNewEmployee.Click += new System.EventHandler(this.btnAddNewEmployee_Click);
            // 
            // panelEditClient
            // 
            this.panelEditClient.AutoScroll = true;
            this.panelEditClient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelEditClient.Controls.Add(this.txtUserName);
            this.panelEditClient.Controls.Add(this.label2);
            this.panelEditClient.Controls.Add(this.cbEmployeeAccessLevel);
            this.panelEditClient.Controls.Add(this.lblEmployeeEditNew);
            this.panelEditClient.Controls.Add(this.btnEmployeeCancel);
            this.panelEditClient.Controls.Add(this.FirstTXT);
            this.panelEditClient.Controls.Add(this.LastTXT);
            this.panelEditClient.Controls.Add(this.txtEmail);
            this.panelEditClient.Controls.Add(this.labelAccessLevel);
            this.panelEditClient.Controls.Add(this.Label13);
            this.panelEditClient.Controls.Add(this.txtConfirmEmail);
            this.panelEditClient.Controls.Add(this.Label12);
            this.panelEditClient.Controls.Add(this.Label10);
            this.panelEditClient.Controls.Add(this.btnEmployeeOk);
            this.panelEditClient.Controls.Add(this.Label9);
            this.panelEditClient.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelEditClient.Location = new System.Drawing.Point(157, 411);
            this.panelEditClient.Name = "panelEditClient";
            this.panelEditClient.Size = new System.Drawing.Size(484, 336);
            this.panelEditClient.TabIndex = 29;
            // 
            // txtUserName
            // 
            this.txtUserName.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtUserName.Location = new System.Drawing.Point(22, 126);
            this.txtUserName.MaxLength = 20;
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(198, 23);
            this.txtUserName.TabIndex = 3;
            // 
            // label2
            // 
            this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(19, 106);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(78, 17);
            this.label2.TabIndex = 46;
            this.label2.Text = "Username*";
            // 
            // cbEmployeeAccessLevel
            // 
            this.cbEmployeeAccessLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbEmployeeAccessLevel.FormattingEnabled = true;
            this.cbEmployeeAccessLevel.ItemHeight = 13;
            this.cbEmployeeAccessLevel.Location = new System.Drawing.Point(22, 241);
            this.cbEmployeeAccessLevel.Name = "cbEmployeeAccessLevel";
            this.cbEmployeeAccessLevel.Size = new System.Drawing.Size(181, 21);
            this.cbEmployeeAccessLevel.TabIndex = 6;
            // 
            // lblEmployeeEditNew
            // 
            this.lblEmployeeEditNew.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEmployeeEditNew.Location = new System.Drawing.Point(11, 4);
            this.lblEmployeeEditNew.Name = "lblEmployeeEditNew";
            this.lblEmployeeEditNew.Size = new System.Drawing.Size(243, 29);
            this.lblEmployeeEditNew.TabIndex = 28;
            this.lblEmployeeEditNew.Text = "Edit Employee";
            this.lblEmployeeEditNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnEmployeeCancel
            // 
            this.btnEmployeeCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnEmployeeCancel.Location = new System.Drawing.Point(326, 277);
            this.btnEmployeeCancel.Name = "btnEmployeeCancel";
            this.btnEmployeeCancel.Size = new System.Drawing.Size(75, 23);
            this.btnEmployeeCancel.TabIndex = 8;
            this.btnEmployeeCancel.Text = "Ca&ncel";
            this.btnEmployeeCancel.UseVisualStyleBackColor = true;
            this.btnEmployeeCancel.Click += new System.EventHandler(this.btnEmployeeCancel_Click);
            // 
            // FirstTXT
            // 
            this.FirstTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FirstTXT.Location = new System.Drawing.Point(22, 64);
            this.FirstTXT.Name = "FirstTXT";
            this.FirstTXT.Size = new System.Drawing.Size(198, 23);
            this.FirstTXT.TabIndex = 0;
            // 
            // LastTXT
            // 
            this.LastTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LastTXT.Location = new System.Drawing.Point(245, 64);
            this.LastTXT.Name = "LastTXT";
            this.LastTXT.Size = new System.Drawing.Size(198, 23);
            this.LastTXT.TabIndex = 1;
            // 
            // txtEmail
            // 
            this.txtEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtEmail.Location = new System.Drawing.Point(22, 185);
            this.txtEmail.MaxLength = 100;
            this.txtEmail.Name = "txtEmail";
            this.txtEmail.Size = new System.Drawing.Size(198, 23);
            this.txtEmail.TabIndex = 4;
            // 
            // labelAccessLevel
            // 
            this.labelAccessLevel.AutoSize = true;
            this.labelAccessLevel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelAccessLevel.Location = new System.Drawing.Point(19, 221);
            this.labelAccessLevel.Name = "labelAccessLevel";
            this.labelAccessLevel.Size = new System.Drawing.Size(96, 17);
            this.labelAccessLevel.TabIndex = 23;
            this.labelAccessLevel.Text = "Access Level*";
            // 
            // Label13
            // 
            this.Label13.AutoSize = true;
            this.Label13.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label13.Location = new System.Drawing.Point(242, 165);
            this.Label13.Name = "Label13";
            this.Label13.Size = new System.Drawing.Size(99, 17);
            this.Label13.TabIndex = 13;
            this.Label13.Text = "Confirm Email*";
            // 
            // txtConfirmEmail
            // 
            this.txtConfirmEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtConfirmEmail.Location = new System.Drawing.Point(245, 185);
            this.txtConfirmEmail.MaxLength = 100;
            this.txtConfirmEmail.Name = "txtConfirmEmail";
            this.txtConfirmEmail.Size = new System.Drawing.Size(198, 23);
            this.txtConfirmEmail.TabIndex = 5;
            // 
            // Label12
            // 
            this.Label12.AutoSize = true;
            this.Label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label12.Location = new System.Drawing.Point(19, 165);
            this.Label12.Name = "Label12";
            this.Label12.Size = new System.Drawing.Size(47, 17);
            this.Label12.TabIndex = 12;
            this.Label12.Text = "Email*";
            // 
            // Label10
            // 
            this.Label10.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.Label10.AutoSize = true;
            this.Label10.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label10.Location = new System.Drawing.Point(242, 44);
            this.Label10.Name = "Label10";
            this.Label10.Size = new System.Drawing.Size(79, 17);
            this.Label10.TabIndex = 11;
            this.Label10.Text = "Last name*";
            // 
            // btnEmployeeOk
            // 
            this.btnEmployeeOk.Location = new System.Drawing.Point(245, 277);
            this.btnEmployeeOk.Name = "btnEmployeeOk";
            this.btnEmployeeOk.Size = new System.Drawing.Size(75, 23);
            this.btnEmployeeOk.TabIndex = 7;
            this.btnEmployeeOk.Text = "&Save";
            this.btnEmployeeOk.UseVisualStyleBackColor = true;
            this.btnEmployeeOk.Click += new System.EventHandler(this.btnEmployeeOk_Click);
            // 
            // Label9
            // 
            this.Label9.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.Label9.AutoSize = true;
            this.Label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label9.Location = new System.Drawing.Point(19, 44);
            this.Label9.Name = "Label9";
            this.Label9.Size = new System.Drawing.Size(79, 17);
            this.Label9.TabIndex = 10;
            this.Label9.Text = "First name*";
            // 
            // FrmEmployeeSetup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(873, 762);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmEmployeeSetup";
            this.Text = "FrmEmployeeSetup";
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.SFPEmployeeSetupLayoutPanel.ResumeLayout(false);
            this.panelRight.ResumeLayout(false);
            this.panelClientList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvEmployeeList)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.panelGridMenu.ResumeLayout(false);
            this.panelGridMenu.PerformLayout();
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.panelEditClient.ResumeLayout(false);
            this.panelEditClient.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel SFPEmployeeSetupLayoutPanel;
        private System.Windows.Forms.Panel panelLeft;
        private System.Windows.Forms.Panel panelRight;
        private System.Windows.Forms.Panel panelClientList;
        private System.Windows.Forms.DataGridView dgvEmployeeList;
        private System.Windows.Forms.Panel panelGridMenu;
        private System.Windows.Forms.Button btnEditEmployee;
        private System.Windows.Forms.Button btnResendActivationEmail;
        private System.Windows.Forms.Button btnResetPassword;
        private System.Windows.Forms.Button btnDeleteEmployee;
        internal System.Windows.Forms.Panel PanelTop;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.Button btnAddNewEmployee;
        private System.Windows.Forms.Label lblClientList;
        private System.Windows.Forms.Panel panelEditClient;
        private System.Windows.Forms.Label lblEmployeeEditNew;
        private System.Windows.Forms.Button btnEmployeeCancel;
        internal System.Windows.Forms.TextBox FirstTXT;
        internal System.Windows.Forms.TextBox LastTXT;
        internal System.Windows.Forms.TextBox txtEmail;
        internal System.Windows.Forms.Label labelAccessLevel;
        internal System.Windows.Forms.Label Label13;
        internal System.Windows.Forms.TextBox txtConfirmEmail;
        internal System.Windows.Forms.Label Label12;
        internal System.Windows.Forms.Label Label10;
        private System.Windows.Forms.Button btnEmployeeOk;
        internal System.Windows.Forms.Label Label9;
        private System.Windows.Forms.Label MessageLabel;
        internal System.Windows.Forms.TextBox txtUserName;
        internal System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbEmployeeAccessLevel;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem miEditClient;
        private System.Windows.Forms.ToolStripMenuItem miResetPassword;
        private System.Windows.Forms.ToolStripMenuItem miSendFilesMenu;
        private System.Windows.Forms.ToolStripMenuItem miSendOrgEmail;
        private System.Windows.Forms.Label labelPrimaryAdmin;
        private System.Windows.Forms.Label lblPrimaryEmail;
        private System.Windows.Forms.Label lblPrimaryName;
        private System.Windows.Forms.Button btnEmailNotificationSettings;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button btnExcel;
    }
}

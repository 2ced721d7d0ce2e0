using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace LanraFen
{
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public partial class FrmLanraFen : WeifenLuo.WinFormsUI.Docking.DockContent
	{
		public class NotificationCombined
		{
			public string Text { get; set; }
			public DateTime LastDateCol { get; set; }
			public string NotificationTypeList { get; set; }
			public int UserID { get; set; }
			public string NotifyListOfIDs { get; set; }
		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}



		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.components = (new System.ComponentModel.Container());
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmLanraFen));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            this.panelLogout = new System.Windows.Forms.Panel();
            this.ClientSelectedLBL = new System.Windows.Forms.Label();
            this.ClientActionButton = new System.Windows.Forms.Panel();
            this.buttonChangeClient = new System.Windows.Forms.Button();
            this.lblCurrentClient = new System.Windows.Forms.Label();
            this.btnLogin = new System.Windows.Forms.Button();
            this.splitContainerNotification = new System.Windows.Forms.SplitContainer();
            this.PanelNotifications = new System.Windows.Forms.Panel();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.dataGridViewDeleteButton = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.textDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.NotificationTypeList = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.UserID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.NotifyListOfIDs = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lastDateCol = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.notificationCombinedBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.panelGridButtons = new System.Windows.Forms.Panel();
            this.btnGridClear = new System.Windows.Forms.Button();
            this.NotificationsLabelImage = new LanraFen.ImageLabel();
            this.NotificationsLabel = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.button1 = new System.Windows.Forms.Button();
            this.btnGuestExchange = new System.Windows.Forms.Button();
            this.FeaturesBTN = new System.Windows.Forms.Button();
            this.notifyListOfIDsDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lastDateColDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.notificationTypeListDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.userIDDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.NextHelpBTN = new System.Windows.Forms.Button();
            this.CloseHelpBTN = new System.Windows.Forms.Button();
            this.OverlayLinkPanel = new System.Windows.Forms.Panel();
            this.CloseHelpLink = new System.Windows.Forms.LinkLabel();
            this.NextHelpLink = new System.Windows.Forms.LinkLabel();
            this.ClientActionContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.editClientToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteClientToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sendNewFilesEmailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sendOrganizerEmailToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SiteIconConnectToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.SiteIconTraditionalToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.ChangeClientHelpPanel = new System.Windows.Forms.Panel();
            this.ClientNotFoundHelpPanel = new System.Windows.Forms.Panel();
            this.FeaturesHelpPanel = new System.Windows.Forms.Panel();
            this.FilesTabHelpPanel = new System.Windows.Forms.Panel();
            this.NotificationsHelpPanel = new System.Windows.Forms.Panel();
            this.SignaturesTabHelpPanel = new System.Windows.Forms.Panel();
            this.MessengerTabHelpPanel = new System.Windows.Forms.Panel();
            this.ConnectTabHelpPanel = new System.Windows.Forms.Panel();
            this.ProfileHelpPanel = new System.Windows.Forms.Panel();
            this.SignaturesHelpPanel = new System.Windows.Forms.Panel();
            this.QuestionnaireHelpPanel = new System.Windows.Forms.Panel();
            this.PaymentHelpPanel = new System.Windows.Forms.Panel();
            this.dataGridViewImageColumn1 = new System.Windows.Forms.DataGridViewImageColumn();
            this.notificationBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.frmLanraFenBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.panelLogout.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerNotification)).BeginInit();
            this.splitContainerNotification.Panel1.SuspendLayout();
            this.splitContainerNotification.Panel2.SuspendLayout();
            this.splitContainerNotification.SuspendLayout();
            this.PanelNotifications.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.notificationCombinedBindingSource)).BeginInit();
            this.panelGridButtons.SuspendLayout();
            this.panel1.SuspendLayout();
            this.OverlayLinkPanel.SuspendLayout();
            this.ClientActionContextMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.notificationBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.frmLanraFenBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // panelLogout
            // 
            this.panelLogout.Controls.Add(this.ClientSelectedLBL);
            this.panelLogout.Controls.Add(this.ClientActionButton);
            this.panelLogout.Controls.Add(this.buttonChangeClient);
            this.panelLogout.Controls.Add(this.lblCurrentClient);
            this.panelLogout.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLogout.Location = new System.Drawing.Point(0, 34);
            this.panelLogout.Name = "panelLogout";
            this.panelLogout.Size = new System.Drawing.Size(1212, 32);
            this.panelLogout.TabIndex = 0;
            this.panelLogout.Visible = false;
            // 
            // ClientSelectedLBL
            // 
            this.ClientSelectedLBL.AutoSize = true;
            this.ClientSelectedLBL.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ClientSelectedLBL.Location = new System.Drawing.Point(3, 10);
            this.ClientSelectedLBL.Name = "ClientSelectedLBL";
            this.ClientSelectedLBL.Size = new System.Drawing.Size(97, 13);
            this.ClientSelectedLBL.TabIndex = 16;
            this.ClientSelectedLBL.Text = "Client Selected:";
            // 
            // ClientActionButton
            // 
            this.ClientActionButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ClientActionButton.BackgroundImage")));
            this.ClientActionButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.ClientActionButton.Location = new System.Drawing.Point(209, 0);
            this.ClientActionButton.Name = "ClientActionButton";
            this.ClientActionButton.Size = new System.Drawing.Size(22, 32);
            this.ClientActionButton.TabIndex = 15;
            this.ClientActionButton.Click += new System.EventHandler(this.ClientActionButton_Click);
            // 
            // buttonChangeClient
            // 
            this.buttonChangeClient.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonChangeClient.Location = new System.Drawing.Point(1126, 3);
            this.buttonChangeClient.Name = "buttonChangeClient";
            this.buttonChangeClient.Size = new System.Drawing.Size(75, 23);
            this.buttonChangeClient.TabIndex = 14;
            this.buttonChangeClient.Text = "&Change";
            this.buttonChangeClient.UseVisualStyleBackColor = true;
            this.buttonChangeClient.Visible = false;
            this.buttonChangeClient.Click += new System.EventHandler(this.buttonChangeClient_Click);
            // 
            // lblCurrentClient
            // 
            this.lblCurrentClient.AutoSize = true;
            this.lblCurrentClient.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCurrentClient.Location = new System.Drawing.Point(106, 10);
            this.lblCurrentClient.Name = "lblCurrentClient";
            this.lblCurrentClient.Size = new System.Drawing.Size(0, 13);
            this.lblCurrentClient.TabIndex = 11;
            // 
            // btnLogin
            // 
            this.btnLogin.Location = new System.Drawing.Point(109, 3);
            this.btnLogin.Name = "btnLogin";
            this.btnLogin.Size = new System.Drawing.Size(75, 23);
            this.btnLogin.TabIndex = 13;
            this.btnLogin.Text = "&Logout";
            this.btnLogin.UseVisualStyleBackColor = true;
            this.btnLogin.Click += new System.EventHandler(this.btnLogin_Click);
            // 
            // splitContainerNotification
            // 
            this.splitContainerNotification.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.splitContainerNotification.Dock = System.Windows.Forms.DockStyle.Top;
            this.splitContainerNotification.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitContainerNotification.IsSplitterFixed = true;
            this.splitContainerNotification.Location = new System.Drawing.Point(0, 0);
            this.splitContainerNotification.Name = "splitContainerNotification";
            // 
            // splitContainerNotification.Panel1
            // 
            this.splitContainerNotification.Panel1.Controls.Add(this.PanelNotifications);
            // 
            // splitContainerNotification.Panel2
            // 
            this.splitContainerNotification.Panel2.Controls.Add(this.panel1);
            this.splitContainerNotification.Panel2MinSize = 150;
            this.splitContainerNotification.Size = new System.Drawing.Size(1212, 34);
            this.splitContainerNotification.SplitterDistance = 648;
            this.splitContainerNotification.SplitterWidth = 1;
            this.splitContainerNotification.TabIndex = 3;
            this.splitContainerNotification.SizeChanged += new System.EventHandler(this.splitContainerNotification_SizeChanged);
            // 
            // PanelNotifications
            // 
            this.PanelNotifications.BackColor = System.Drawing.SystemColors.Window;
            this.PanelNotifications.Controls.Add(this.dataGridView1);
            this.PanelNotifications.Controls.Add(this.panelGridButtons);
            this.PanelNotifications.Controls.Add(this.NotificationsLabelImage);
            this.PanelNotifications.Controls.Add(this.NotificationsLabel);
            this.PanelNotifications.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PanelNotifications.Location = new System.Drawing.Point(0, 0);
            this.PanelNotifications.Margin = new System.Windows.Forms.Padding(0);
            this.PanelNotifications.MinimumSize = new System.Drawing.Size(150, 0);
            this.PanelNotifications.Name = "PanelNotifications";
            this.PanelNotifications.Size = new System.Drawing.Size(646, 32);
            this.PanelNotifications.TabIndex = 3;
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.ControlLight;
            this.dataGridView1.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridView1.AutoGenerateColumns = false;
            this.dataGridView1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.dataGridView1.BackgroundColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView1.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewDeleteButton,
            this.textDataGridViewTextBoxColumn,
            this.NotificationTypeList,
            this.UserID,
            this.NotifyListOfIDs,
            this.lastDateCol});
            this.dataGridView1.DataSource = this.notificationCombinedBindingSource;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView1.DefaultCellStyle = dataGridViewCellStyle4;
            this.dataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView1.GridColor = System.Drawing.SystemColors.Window;
            this.dataGridView1.Location = new System.Drawing.Point(0, 33);
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridView1.Size = new System.Drawing.Size(557, 0);
            this.dataGridView1.TabIndex = 1;
            this.dataGridView1.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridView1_CellClick);
            // 
            // dataGridViewDeleteButton
            // 
            this.dataGridViewDeleteButton.FalseValue = "false";
            this.dataGridViewDeleteButton.HeaderText = "";
            this.dataGridViewDeleteButton.Name = "dataGridViewDeleteButton";
            this.dataGridViewDeleteButton.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridViewDeleteButton.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.dataGridViewDeleteButton.TrueValue = "true";
            this.dataGridViewDeleteButton.Width = 30;
            // 
            // textDataGridViewTextBoxColumn
            // 
            this.textDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.textDataGridViewTextBoxColumn.DataPropertyName = "Text";
            this.textDataGridViewTextBoxColumn.HeaderText = "Taxpayer";
            this.textDataGridViewTextBoxColumn.Name = "textDataGridViewTextBoxColumn";
            // 
            // NotificationTypeList
            // 
            this.NotificationTypeList.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.NotificationTypeList.DataPropertyName = "NotificationTypeList";
            this.NotificationTypeList.HeaderText = "Notification Type";
            this.NotificationTypeList.Name = "NotificationTypeList";
            // 
            // UserID
            // 
            this.UserID.DataPropertyName = "UserID";
            this.UserID.HeaderText = "UserID";
            this.UserID.Name = "UserID";
            this.UserID.Visible = false;
            // 
            // NotifyListOfIDs
            // 
            this.NotifyListOfIDs.DataPropertyName = "NotifyListOfIDs";
            this.NotifyListOfIDs.HeaderText = "NotifyListOfIDs";
            this.NotifyListOfIDs.Name = "NotifyListOfIDs";
            this.NotifyListOfIDs.Visible = false;
            // 
            // lastDateCol
            // 
            this.lastDateCol.DataPropertyName = "LastDateCol";
            this.lastDateCol.HeaderText = "Date Created";
            this.lastDateCol.Name = "lastDateCol";
            this.lastDateCol.Width = 200;
            // 
            // notificationCombinedBindingSource
            // 
            this.notificationCombinedBindingSource.DataSource = typeof(LanraFen.FrmLanraFen.NotificationCombined);
            // 
            // panelGridButtons
            // 
            this.panelGridButtons.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelGridButtons.Controls.Add(this.btnGridClear);
            this.panelGridButtons.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelGridButtons.Location = new System.Drawing.Point(557, 33);
            this.panelGridButtons.Name = "panelGridButtons";
            this.panelGridButtons.Size = new System.Drawing.Size(89, 0);
            this.panelGridButtons.TabIndex = 3;
            // 
            // btnGridClear
            // 
            this.btnGridClear.Location = new System.Drawing.Point(5, 3);
            this.btnGridClear.Name = "btnGridClear";
            this.btnGridClear.Size = new System.Drawing.Size(75, 23);
            this.btnGridClear.TabIndex = 14;
            this.btnGridClear.Text = "Clear";
            this.btnGridClear.UseVisualStyleBackColor = false;
            this.btnGridClear.Click += new System.EventHandler(this.btnGridClear_Click);
            this.btnGridClear.MouseHover += new System.EventHandler(this.btnGridClear_MouseHover);
            // 
            // NotificationsLabelImage
            // 
            this.NotificationsLabelImage.BackColor = System.Drawing.SystemColors.Control;
            this.NotificationsLabelImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.NotificationsLabelImage.Dock = System.Windows.Forms.DockStyle.Top;
            this.NotificationsLabelImage.Image2 = null;
            this.NotificationsLabelImage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.NotificationsLabelImage.ImageAlign2 = System.Drawing.ContentAlignment.MiddleLeft;
            this.NotificationsLabelImage.Location = new System.Drawing.Point(0, 0);
            this.NotificationsLabelImage.Name = "NotificationsLabelImage";
            this.NotificationsLabelImage.Size = new System.Drawing.Size(646, 33);
            this.NotificationsLabelImage.TabIndex = 2;
            this.NotificationsLabelImage.Text = "Notifications";
            this.NotificationsLabelImage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.NotificationsLabelImage.Click += new System.EventHandler(this.NotificationsLabelImage_Click);
            // 
            // NotificationsLabel
            // 
            this.NotificationsLabel.AutoEllipsis = true;
            this.NotificationsLabel.BackColor = System.Drawing.SystemColors.Control;
            this.NotificationsLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.NotificationsLabel.Enabled = false;
            this.NotificationsLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.NotificationsLabel.Location = new System.Drawing.Point(68, 365);
            this.NotificationsLabel.Name = "NotificationsLabel";
            this.NotificationsLabel.Size = new System.Drawing.Size(935, 16);
            this.NotificationsLabel.TabIndex = 0;
            this.NotificationsLabel.Text = "New Notifications";
            this.NotificationsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.NotificationsLabel.Visible = false;
            this.NotificationsLabel.Click += new System.EventHandler(this.NotificationsLabel_Click_1);
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.button1);
            this.panel1.Controls.Add(this.btnGuestExchange);
            this.panel1.Controls.Add(this.FeaturesBTN);
            this.panel1.Controls.Add(this.btnLogin);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(561, 32);
            this.panel1.TabIndex = 14;
            // 
            // button1
            // 
            this.button1.BackgroundImage = global::LanraFen.Properties.Resources.Help_Icon;
            this.button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.button1.FlatAppearance.BorderSize = 0;
            this.button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.button1.Location = new System.Drawing.Point(77, 2);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(24, 24);
            this.button1.TabIndex = 31;
            this.button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click_1);
            // 
            // btnGuestExchange
            // 
            this.btnGuestExchange.BackgroundImage = global::LanraFen.Properties.Resources.Guest_Exchange1x11;
            this.btnGuestExchange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnGuestExchange.FlatAppearance.BorderSize = 0;
            this.btnGuestExchange.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnGuestExchange.Location = new System.Drawing.Point(7, 2);
            this.btnGuestExchange.Name = "btnGuestExchange";
            this.btnGuestExchange.Size = new System.Drawing.Size(29, 24);
            this.btnGuestExchange.TabIndex = 30;
            this.btnGuestExchange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.btnGuestExchange.UseVisualStyleBackColor = true;
            this.btnGuestExchange.Click += new System.EventHandler(this.btnGuestExchange_Click);
            // 
            // FeaturesBTN
            // 
            this.FeaturesBTN.BackgroundImage = global::LanraFen.Properties.Resources.gear1;
            this.FeaturesBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.FeaturesBTN.FlatAppearance.BorderSize = 0;
            this.FeaturesBTN.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.FeaturesBTN.Location = new System.Drawing.Point(44, 2);
            this.FeaturesBTN.Name = "FeaturesBTN";
            this.FeaturesBTN.Size = new System.Drawing.Size(24, 24);
            this.FeaturesBTN.TabIndex = 12;
            this.FeaturesBTN.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.FeaturesBTN.UseVisualStyleBackColor = true;
            this.FeaturesBTN.Click += new System.EventHandler(this.button1_Click);
            // 
            // notifyListOfIDsDataGridViewTextBoxColumn
            // 
            this.notifyListOfIDsDataGridViewTextBoxColumn.DataPropertyName = "NotifyListOfIDs";
            this.notifyListOfIDsDataGridViewTextBoxColumn.HeaderText = "NotifyListOfIDs";
            this.notifyListOfIDsDataGridViewTextBoxColumn.Name = "notifyListOfIDsDataGridViewTextBoxColumn";
            // 
            // lastDateColDataGridViewTextBoxColumn
            // 
            this.lastDateColDataGridViewTextBoxColumn.DataPropertyName = "LastDateCol";
            this.lastDateColDataGridViewTextBoxColumn.HeaderText = "LastDateCol";
            this.lastDateColDataGridViewTextBoxColumn.Name = "lastDateColDataGridViewTextBoxColumn";
            // 
            // notificationTypeListDataGridViewTextBoxColumn
            // 
            this.notificationTypeListDataGridViewTextBoxColumn.DataPropertyName = "NotificationTypeList";
            this.notificationTypeListDataGridViewTextBoxColumn.HeaderText = "NotificationTypeList";
            this.notificationTypeListDataGridViewTextBoxColumn.Name = "notificationTypeListDataGridViewTextBoxColumn";
            // 
            // userIDDataGridViewTextBoxColumn
            // 
            this.userIDDataGridViewTextBoxColumn.DataPropertyName = "UserID";
            this.userIDDataGridViewTextBoxColumn.HeaderText = "UserID";
            this.userIDDataGridViewTextBoxColumn.Name = "userIDDataGridViewTextBoxColumn";
            // 
            // NextHelpBTN
            // 
            this.NextHelpBTN.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.NextHelpBTN.Location = new System.Drawing.Point(360, 65);
            this.NextHelpBTN.Name = "NextHelpBTN";
            this.NextHelpBTN.Size = new System.Drawing.Size(75, 23);
            this.NextHelpBTN.TabIndex = 0;
            this.NextHelpBTN.Text = "&Next";
            this.NextHelpBTN.UseVisualStyleBackColor = false;
            this.NextHelpBTN.Click += new System.EventHandler(this.NextHelpBTN_Click);
            // 
            // CloseHelpBTN
            // 
            this.CloseHelpBTN.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.CloseHelpBTN.Location = new System.Drawing.Point(435, 65);
            this.CloseHelpBTN.Name = "CloseHelpBTN";
            this.CloseHelpBTN.Size = new System.Drawing.Size(75, 23);
            this.CloseHelpBTN.TabIndex = 1;
            this.CloseHelpBTN.Text = "&Close";
            this.CloseHelpBTN.UseVisualStyleBackColor = false;
            this.CloseHelpBTN.Visible = false;
            this.CloseHelpBTN.Click += new System.EventHandler(this.CloseHelpBTN_Click);
            // 
            // OverlayLinkPanel
            // 
            this.OverlayLinkPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.OverlayLinkPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.OverlayLinkPanel.Controls.Add(this.CloseHelpLink);
            this.OverlayLinkPanel.Controls.Add(this.NextHelpLink);
            this.OverlayLinkPanel.Location = new System.Drawing.Point(350, 68);
            this.OverlayLinkPanel.Name = "OverlayLinkPanel";
            this.OverlayLinkPanel.Size = new System.Drawing.Size(128, 34);
            this.OverlayLinkPanel.TabIndex = 0;
            this.OverlayLinkPanel.Visible = false;
            // 
            // CloseHelpLink
            // 
            this.CloseHelpLink.AutoSize = true;
            this.CloseHelpLink.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CloseHelpLink.Location = new System.Drawing.Point(64, 5);
            this.CloseHelpLink.Name = "CloseHelpLink";
            this.CloseHelpLink.Size = new System.Drawing.Size(63, 17);
            this.CloseHelpLink.TabIndex = 1;
            this.CloseHelpLink.TabStop = true;
            this.CloseHelpLink.Text = " Close  ";
            this.CloseHelpLink.Click += new System.EventHandler(this.CloseHelpBTN_Click);
            // 
            // NextHelpLink
            // 
            this.NextHelpLink.AutoSize = true;
            this.NextHelpLink.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.NextHelpLink.Location = new System.Drawing.Point(3, 5);
            this.NextHelpLink.Name = "NextHelpLink";
            this.NextHelpLink.Size = new System.Drawing.Size(55, 17);
            this.NextHelpLink.TabIndex = 0;
            this.NextHelpLink.TabStop = true;
            this.NextHelpLink.Text = " Next  ";
            this.NextHelpLink.Click += new System.EventHandler(this.NextHelpBTN_Click);
            // 
            // ClientActionContextMenu
            // 
            this.ClientActionContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.editClientToolStripMenuItem,
            this.deleteClientToolStripMenuItem,
            this.sendNewFilesEmailToolStripMenuItem,
            this.sendOrganizerEmailToolStripMenuItem});
            this.ClientActionContextMenu.Name = "ClientActionContextMenu";
            this.ClientActionContextMenu.Size = new System.Drawing.Size(187, 92);
            // 
            // editClientToolStripMenuItem
            // 
            this.editClientToolStripMenuItem.Name = "editClientToolStripMenuItem";
            this.editClientToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.editClientToolStripMenuItem.Text = "Edit Client";
            this.editClientToolStripMenuItem.Click += new System.EventHandler(this.editClientToolStripMenuItem_Click);
            // 
            // deleteClientToolStripMenuItem
            // 
            this.deleteClientToolStripMenuItem.Name = "deleteClientToolStripMenuItem";
            this.deleteClientToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.deleteClientToolStripMenuItem.Text = "Reset Password";
            this.deleteClientToolStripMenuItem.Click += new System.EventHandler(this.deleteClientToolStripMenuItem_Click);
            // 
            // sendNewFilesEmailToolStripMenuItem
            // 
            this.sendNewFilesEmailToolStripMenuItem.Name = "sendNewFilesEmailToolStripMenuItem";
            this.sendNewFilesEmailToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.sendNewFilesEmailToolStripMenuItem.Text = "Send New Files Email";
            this.sendNewFilesEmailToolStripMenuItem.Click += new System.EventHandler(this.sendNewFilesEmailToolStripMenuItem_Click);
            // 
            // sendOrganizerEmailToolStripMenuItem
            // 
            this.sendOrganizerEmailToolStripMenuItem.Name = "sendOrganizerEmailToolStripMenuItem";
            this.sendOrganizerEmailToolStripMenuItem.Size = new System.Drawing.Size(186, 22);
            this.sendOrganizerEmailToolStripMenuItem.Text = "Send Organizer Email";
            this.sendOrganizerEmailToolStripMenuItem.Click += new System.EventHandler(this.sendOrganizerEmailToolStripMenuItem_Click_1);
            // 
            // SiteIconConnectToolTip
            // 
            this.SiteIconConnectToolTip.AutomaticDelay = 200;
            // 
            // SiteIconTraditionalToolTip
            // 
            this.SiteIconTraditionalToolTip.AutomaticDelay = 200;
            // 
            // ChangeClientHelpPanel
            // 
            this.ChangeClientHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ChangeClientHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.Help_ClientEditMenu;
            this.ChangeClientHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ChangeClientHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ChangeClientHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.ChangeClientHelpPanel.Name = "ChangeClientHelpPanel";
            this.ChangeClientHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.ChangeClientHelpPanel.TabIndex = 13;
            this.ChangeClientHelpPanel.Visible = false;
            // 
            // ClientNotFoundHelpPanel
            // 
            this.ClientNotFoundHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ClientNotFoundHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.ClientNotFound;
            this.ClientNotFoundHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ClientNotFoundHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ClientNotFoundHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.ClientNotFoundHelpPanel.Name = "ClientNotFoundHelpPanel";
            this.ClientNotFoundHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.ClientNotFoundHelpPanel.TabIndex = 12;
            this.ClientNotFoundHelpPanel.Visible = false;
            this.ClientNotFoundHelpPanel.Click += new System.EventHandler(this.ClientNotFoundHelpPanel_Click);
            // 
            // FeaturesHelpPanel
            // 
            this.FeaturesHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.FeaturesHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("FeaturesHelpPanel.BackgroundImage")));
            this.FeaturesHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.FeaturesHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FeaturesHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.FeaturesHelpPanel.Name = "FeaturesHelpPanel";
            this.FeaturesHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.FeaturesHelpPanel.TabIndex = 11;
            this.FeaturesHelpPanel.Visible = false;
            // 
            // FilesTabHelpPanel
            // 
            this.FilesTabHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.FilesTabHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("FilesTabHelpPanel.BackgroundImage")));
            this.FilesTabHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.FilesTabHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FilesTabHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.FilesTabHelpPanel.Name = "FilesTabHelpPanel";
            this.FilesTabHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.FilesTabHelpPanel.TabIndex = 10;
            this.FilesTabHelpPanel.Visible = false;
            // 
            // NotificationsHelpPanel
            // 
            this.NotificationsHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.NotificationsHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.Help_Notifications2;
            this.NotificationsHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.NotificationsHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.NotificationsHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.NotificationsHelpPanel.Name = "NotificationsHelpPanel";
            this.NotificationsHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.NotificationsHelpPanel.TabIndex = 9;
            this.NotificationsHelpPanel.Visible = false;
            // 
            // SignaturesTabHelpPanel
            // 
            this.SignaturesTabHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.SignaturesTabHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("SignaturesTabHelpPanel.BackgroundImage")));
            this.SignaturesTabHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.SignaturesTabHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SignaturesTabHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.SignaturesTabHelpPanel.Name = "SignaturesTabHelpPanel";
            this.SignaturesTabHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.SignaturesTabHelpPanel.TabIndex = 8;
            this.SignaturesTabHelpPanel.Visible = false;
            // 
            // MessengerTabHelpPanel
            // 
            this.MessengerTabHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.MessengerTabHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("MessengerTabHelpPanel.BackgroundImage")));
            this.MessengerTabHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.MessengerTabHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessengerTabHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.MessengerTabHelpPanel.Name = "MessengerTabHelpPanel";
            this.MessengerTabHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.MessengerTabHelpPanel.TabIndex = 7;
            this.MessengerTabHelpPanel.Visible = false;
            // 
            // ConnectTabHelpPanel
            // 
            this.ConnectTabHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ConnectTabHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ConnectTabHelpPanel.BackgroundImage")));
            this.ConnectTabHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ConnectTabHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ConnectTabHelpPanel.Location = new System.Drawing.Point(0, 66);
            this.ConnectTabHelpPanel.Name = "ConnectTabHelpPanel";
            this.ConnectTabHelpPanel.Size = new System.Drawing.Size(1212, 503);
            this.ConnectTabHelpPanel.TabIndex = 6;
            this.ConnectTabHelpPanel.Visible = false;
            // 
            // ProfileHelpPanel
            // 
            this.ProfileHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ProfileHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.Help_ConnectProfile;
            this.ProfileHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ProfileHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProfileHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.ProfileHelpPanel.Name = "ProfileHelpPanel";
            this.ProfileHelpPanel.Size = new System.Drawing.Size(1212, 569);
            this.ProfileHelpPanel.TabIndex = 4;
            this.ProfileHelpPanel.Visible = false;
            // 
            // SignaturesHelpPanel
            // 
            this.SignaturesHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.SignaturesHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.Help_ConnectSignatures;
            this.SignaturesHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.SignaturesHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SignaturesHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.SignaturesHelpPanel.Name = "SignaturesHelpPanel";
            this.SignaturesHelpPanel.Size = new System.Drawing.Size(1212, 569);
            this.SignaturesHelpPanel.TabIndex = 5;
            this.SignaturesHelpPanel.Visible = false;
            // 
            // QuestionnaireHelpPanel
            // 
            this.QuestionnaireHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.QuestionnaireHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.Help_ConnectQuestionnaire;
            this.QuestionnaireHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.QuestionnaireHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.QuestionnaireHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.QuestionnaireHelpPanel.Name = "QuestionnaireHelpPanel";
            this.QuestionnaireHelpPanel.Size = new System.Drawing.Size(1212, 569);
            this.QuestionnaireHelpPanel.TabIndex = 5;
            this.QuestionnaireHelpPanel.Visible = false;
            // 
            // PaymentHelpPanel
            // 
            this.PaymentHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.PaymentHelpPanel.BackgroundImage = global::LanraFen.Properties.Resources.Help_ConnectPayment;
            this.PaymentHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.PaymentHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PaymentHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.PaymentHelpPanel.Name = "PaymentHelpPanel";
            this.PaymentHelpPanel.Size = new System.Drawing.Size(1212, 569);
            this.PaymentHelpPanel.TabIndex = 5;
            this.PaymentHelpPanel.Visible = false;
            // 
            // dataGridViewImageColumn1
            // 
            this.dataGridViewImageColumn1.HeaderText = "Clear";
            this.dataGridViewImageColumn1.Image = global::LanraFen.Properties.Resources.tabdelete;
            this.dataGridViewImageColumn1.Name = "dataGridViewImageColumn1";
            this.dataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridViewImageColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // notificationBindingSource
            // 
            this.notificationBindingSource.DataSource = typeof(ApiServices.Models.Notification);
            // 
            // frmLanraFenBindingSource
            // 
            this.frmLanraFenBindingSource.DataSource = typeof(LanraFen.FrmLanraFen);
            // 
            // FrmLanraFen
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1212, 569);
            this.Controls.Add(this.ChangeClientHelpPanel);
            this.Controls.Add(this.ClientNotFoundHelpPanel);
            this.Controls.Add(this.FeaturesHelpPanel);
            this.Controls.Add(this.FilesTabHelpPanel);
            this.Controls.Add(this.NotificationsHelpPanel);
            this.Controls.Add(this.SignaturesTabHelpPanel);
            this.Controls.Add(this.MessengerTabHelpPanel);
            this.Controls.Add(this.ConnectTabHelpPanel);
            this.Controls.Add(this.panelLogout);
            this.Controls.Add(this.splitContainerNotification);
            this.Controls.Add(this.NextHelpBTN);
            this.Controls.Add(this.CloseHelpBTN);
            this.Controls.Add(this.OverlayLinkPanel);
            this.Controls.Add(this.ProfileHelpPanel);
            this.Controls.Add(this.SignaturesHelpPanel);
            this.Controls.Add(this.QuestionnaireHelpPanel);
            this.Controls.Add(this.PaymentHelpPanel);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.KeyPreview = true;
            this.Name = "FrmLanraFen";
            this.Text = "FrmLanraFen";
            this.Load += new System.EventHandler(this.FrmLanraFen_Load);
            this.Shown += new System.EventHandler(this.FrmLanraFen_Shown);
            this.SizeChanged += new System.EventHandler(this.FrmLanraFen_SizeChanged);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FrmLanraFen_KeyDown);
            this.panelLogout.ResumeLayout(false);
            this.panelLogout.PerformLayout();
            this.splitContainerNotification.Panel1.ResumeLayout(false);
            this.splitContainerNotification.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerNotification)).EndInit();
            this.splitContainerNotification.ResumeLayout(false);
            this.PanelNotifications.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.notificationCombinedBindingSource)).EndInit();
            this.panelGridButtons.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.OverlayLinkPanel.ResumeLayout(false);
            this.OverlayLinkPanel.PerformLayout();
            this.ClientActionContextMenu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.notificationBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.frmLanraFenBindingSource)).EndInit();
            this.ResumeLayout(false);

		}

		internal System.Windows.Forms.Panel PanelNotifications;
		internal System.Windows.Forms.Label NotificationsLabel;
        public System.Threading.Timer notificationTimer;
        private const int SplitterDistance = 190;
        private Panel panelLogout;
        private Label lblCurrentClient;
        private SplitContainer splitContainerNotification;
        private DataGridView dataGridView1;
        private BindingSource notificationBindingSource;
        private BindingSource frmLanraFenBindingSource;
        private BindingSource notificationCombinedBindingSource;
        private Button FeaturesBTN;
        private Button btnLogin;
        private DataGridViewTextBoxColumn notifyListOfIDsDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn lastDateColDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn notificationTypeListDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn userIDDataGridViewTextBoxColumn;
        private Panel panel1;
        private DataGridViewImageColumn dataGridViewImageColumn1;
        private Panel ProfileHelpPanel;
        private Button CloseHelpBTN;
        private Button NextHelpBTN;
        private Panel QuestionnaireHelpPanel;
        private Panel SignaturesHelpPanel;
        private Panel PaymentHelpPanel;
        private Panel OverlayLinkPanel;
        private LinkLabel CloseHelpLink;
        private LinkLabel NextHelpLink;
        private ImageLabel NotificationsLabelImage;
        private Panel ConnectTabHelpPanel;
        private Panel MessengerTabHelpPanel;
        private Panel SignaturesTabHelpPanel;
        private Panel NotificationsHelpPanel;
        private Panel FilesTabHelpPanel;
        private Panel FeaturesHelpPanel;
        private Panel ClientNotFoundHelpPanel;
        private Button buttonChangeClient;
        private Panel ChangeClientHelpPanel;
        private Panel ClientActionButton;
        private ContextMenuStrip ClientActionContextMenu;
        private ToolStripMenuItem editClientToolStripMenuItem;
        private ToolStripMenuItem deleteClientToolStripMenuItem;
        private ToolStripMenuItem sendNewFilesEmailToolStripMenuItem;
        private Label ClientSelectedLBL;
        private Panel panelGridButtons;
        private Button btnGridClear;
        private Button btnGuestExchange;
        private Button button1;
        private ToolTip SiteIconConnectToolTip;
        private ToolTip SiteIconTraditionalToolTip;
        private ToolStripMenuItem sendOrganizerEmailToolStripMenuItem;
        private enum NotificationTable
        {
            deleteCol,
            notifyID,
            textCol,
            dateCol,
            directionCol,
            userIDCol,
            notificationTypeCol,
            firmIdCol,
            firmLoginIdCol,
            metaIdCol
        }

        private enum NotificationTableCombined
        {
            textCol,
            notificationTypeListCol,
            lastDateCol,
            deleteCol,
            userIDCol,
            notifyListOfIDs
        }
        private DataGridViewCheckBoxColumn dataGridViewDeleteButton;
        private DataGridViewTextBoxColumn textDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn NotificationTypeList;
        private DataGridViewTextBoxColumn UserID;
        private DataGridViewTextBoxColumn NotifyListOfIDs;
        private DataGridViewTextBoxColumn lastDateCol;
    }
}

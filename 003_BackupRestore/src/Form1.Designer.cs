namespace BackupRestore
{
    partial class Form1
    {
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Label autoBackupTimeText;
        private System.Windows.Forms.Label autoBackupTimeLabel;
        private System.Windows.Forms.Label autoBackupLocationLabel;
        private System.Windows.Forms.LinkLabel autoChangeSettingsLink;
        private System.Windows.Forms.Label autoLastBackupText;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel6;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel5;
        private System.Windows.Forms.RadioButton restoreLocalPathRadio;
        private System.Windows.Forms.RadioButton restoreFromSFPRadio;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel3;
        private System.Windows.Forms.ComboBox restoreBackupCombo;
        private System.Windows.Forms.Button restoreBrowseButton;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.ToolTip tooltips;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel7;
        private System.Windows.Forms.Button restoreButton;
        private System.Windows.Forms.Label autoBackupIncludeDDMLabel;
        private System.Windows.Forms.Label autoBackupIncludeDDMText;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.Label restoreLocationText;
        private WindowTextBorderGroupBox restoreGroupContainer;
        private System.Windows.Forms.Label autoBackupSendToSFPLabel;
        private System.Windows.Forms.Label autoBackupSendToSFPText;
        private System.Windows.Forms.Label autoBackupErrorLabel;
        private System.Windows.Forms.CheckBox autoEnableDisabledCheck;
        private System.Windows.Forms.TextBox autoBackupLocationText;
        private System.Windows.Forms.Label restoreLocationLabel;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel6;
        private System.Windows.Forms.Button helpButton;
        private System.Windows.Forms.Button button2;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel8;
        private System.Windows.Forms.Button closeButton;
        private WindowTextBorderGroupBox backupGroupContainer;
        private System.Windows.Forms.FlowLayoutPanel autoSFPSendErrorContainer;
        private System.Windows.Forms.Label autoSendingToSFPLabel;
        private System.Windows.Forms.Button retrySendingToSFPButton;
        private WindowTextBorderGroupBox autoBackupBox;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel5;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.CheckBox manualLocalNetworkCheck;
        private System.Windows.Forms.FlowLayoutPanel manualLocalPathPanel;
        private System.Windows.Forms.ComboBox manualLocalBackupPathCombo;
        private System.Windows.Forms.Button maualLocalPathBrose;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel7;
        private System.Windows.Forms.CheckBox manualSFPCheck;
        private System.Windows.Forms.LinkLabel manageManualLink;
        private System.Windows.Forms.LinkLabel manualSFPLearnMoreLink;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.RadioButton manualFullBackupRadio;
        private System.Windows.Forms.CheckBox manualIncludeDDMCheck;
        private System.Windows.Forms.RadioButton manualSelectiveBackupRadio;
        private System.Windows.Forms.Button manualBackupButton;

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
            this.restoreLocationLabel = new System.Windows.Forms.Label();
            this.restoreLocationText = new System.Windows.Forms.Label();
            this.restoreBrowseButton = new System.Windows.Forms.Button();
            this.autoBackupTimeLabel = new System.Windows.Forms.Label();
            this.autoBackupTimeText = new System.Windows.Forms.Label();
            this.autoBackupLocationLabel = new System.Windows.Forms.Label();
            this.autoBackupIncludeDDMLabel = new System.Windows.Forms.Label();
            this.autoBackupIncludeDDMText = new System.Windows.Forms.Label();
            this.autoBackupSendToSFPLabel = new System.Windows.Forms.Label();
            this.autoBackupSendToSFPText = new System.Windows.Forms.Label();
            this.autoEnableDisabledCheck = new System.Windows.Forms.CheckBox();
            this.autoBackupLocationText = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.restoreGroupContainer = new WindowTextBorderGroupBox();
            this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel5 = new System.Windows.Forms.FlowLayoutPanel();
            this.restoreLocalPathRadio = new System.Windows.Forms.RadioButton();
            this.restoreFromSFPRadio = new System.Windows.Forms.RadioButton();
            this.flowLayoutPanel7 = new System.Windows.Forms.FlowLayoutPanel();
            this.restoreButton = new System.Windows.Forms.Button();
            this.flowLayoutPanel3 = new System.Windows.Forms.FlowLayoutPanel();
            this.restoreBackupCombo = new System.Windows.Forms.ComboBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel6 = new System.Windows.Forms.FlowLayoutPanel();
            this.helpButton = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.flowLayoutPanel8 = new System.Windows.Forms.FlowLayoutPanel();
            this.closeButton = new System.Windows.Forms.Button();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.autoBackupBox = new WindowTextBorderGroupBox();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.autoChangeSettingsLink = new System.Windows.Forms.LinkLabel();
            this.autoLastBackupText = new System.Windows.Forms.Label();
            this.autoBackupErrorLabel = new System.Windows.Forms.Label();
            this.autoSFPSendErrorContainer = new System.Windows.Forms.FlowLayoutPanel();
            this.autoSendingToSFPLabel = new System.Windows.Forms.Label();
            this.retrySendingToSFPButton = new System.Windows.Forms.Button();
            this.backupGroupContainer = new WindowTextBorderGroupBox();
            this.tableLayoutPanel5 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.label3 = new System.Windows.Forms.Label();
            this.manualLocalNetworkCheck = new System.Windows.Forms.CheckBox();
            this.manualLocalPathPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.manualLocalBackupPathCombo = new System.Windows.Forms.ComboBox();
            this.maualLocalPathBrose = new System.Windows.Forms.Button();
            this.tableLayoutPanel7 = new System.Windows.Forms.TableLayoutPanel();
            this.manualSFPCheck = new System.Windows.Forms.CheckBox();
            this.manageManualLink = new System.Windows.Forms.LinkLabel();
            this.manualSFPLearnMoreLink = new System.Windows.Forms.LinkLabel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.manualFullBackupRadio = new System.Windows.Forms.RadioButton();
            this.manualIncludeDDMCheck = new System.Windows.Forms.CheckBox();
            this.manualSelectiveBackupRadio = new System.Windows.Forms.RadioButton();
            this.manualBackupButton = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.tooltips = new System.Windows.Forms.ToolTip(this.components);
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            System.Windows.Forms.FlowLayoutPanel flowLayoutPanel4 = new System.Windows.Forms.FlowLayoutPanel();
            System.Windows.Forms.Label label8 = new System.Windows.Forms.Label();
            System.Windows.Forms.Label label6 = new System.Windows.Forms.Label();
            System.Windows.Forms.Label label5 = new System.Windows.Forms.Label();
            System.Windows.Forms.FlowLayoutPanel restoreLocationContainer = new System.Windows.Forms.FlowLayoutPanel();
            System.Windows.Forms.Label label7 = new System.Windows.Forms.Label();
            System.Windows.Forms.Label label1 = new System.Windows.Forms.Label();
            System.Windows.Forms.TableLayoutPanel tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            System.Windows.Forms.Label label2 = new System.Windows.Forms.Label();
            flowLayoutPanel4.SuspendLayout();
            restoreLocationContainer.SuspendLayout();
            tableLayoutPanel4.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.restoreGroupContainer.SuspendLayout();
            this.tableLayoutPanel6.SuspendLayout();
            this.flowLayoutPanel5.SuspendLayout();
            this.flowLayoutPanel7.SuspendLayout();
            this.flowLayoutPanel3.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.flowLayoutPanel6.SuspendLayout();
            this.flowLayoutPanel8.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.autoBackupBox.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.autoSFPSendErrorContainer.SuspendLayout();
            this.backupGroupContainer.SuspendLayout();
            this.tableLayoutPanel5.SuspendLayout();
            this.flowLayoutPanel2.SuspendLayout();
            this.manualLocalPathPanel.SuspendLayout();
            this.tableLayoutPanel7.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // flowLayoutPanel4
            // 
            flowLayoutPanel4.Controls.Add(label8);
            flowLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            flowLayoutPanel4.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            flowLayoutPanel4.Location = new System.Drawing.Point(0, 0);
            flowLayoutPanel4.Margin = new System.Windows.Forms.Padding(6);
            flowLayoutPanel4.Name = "flowLayoutPanel4";
            flowLayoutPanel4.Size = new System.Drawing.Size(693, 30);
            flowLayoutPanel4.TabIndex = 0;
            // 
            // label8
            // 
            label8.AutoSize = true;
            label8.Dock = System.Windows.Forms.DockStyle.Top;
            label8.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            label8.Location = new System.Drawing.Point(9, 9);
            label8.Margin = new System.Windows.Forms.Padding(9);
            label8.Name = "label8";
            label8.Size = new System.Drawing.Size(625, 13);
            label8.TabIndex = 0;
            label8.Text = "Use this window to configure the automatic backup system, make custom one-time backups, and restore previously made backups.";
            // 
            // label6
            // 
            label6.Anchor = System.Windows.Forms.AnchorStyles.None;
            label6.AutoSize = true;
            label6.Location = new System.Drawing.Point(3, 5);
            label6.Name = "label6";
            label6.Size = new System.Drawing.Size(73, 13);
            label6.TabIndex = 0;
            label6.Text = "Restore From:";
            // 
            // label5
            // 
            label5.Anchor = System.Windows.Forms.AnchorStyles.Left;
            label5.AutoSize = true;
            label5.Location = new System.Drawing.Point(3, 7);
            label5.Name = "label5";
            label5.Size = new System.Drawing.Size(108, 13);
            label5.TabIndex = 4;
            label5.Text = "Select files to restore:";
            // 
            // restoreLocationContainer
            // 
            restoreLocationContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)));
            restoreLocationContainer.AutoSize = true;
            restoreLocationContainer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            restoreLocationContainer.Controls.Add(this.restoreLocationLabel);
            restoreLocationContainer.Controls.Add(this.restoreLocationText);
            restoreLocationContainer.Controls.Add(this.restoreBrowseButton);
            restoreLocationContainer.Location = new System.Drawing.Point(218, 25);
            restoreLocationContainer.Margin = new System.Windows.Forms.Padding(0);
            restoreLocationContainer.Name = "restoreLocationContainer";
            restoreLocationContainer.Size = new System.Drawing.Size(240, 27);
            restoreLocationContainer.TabIndex = 1;
            // 
            // restoreLocationLabel
            // 
            this.restoreLocationLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.restoreLocationLabel.AutoSize = true;
            this.restoreLocationLabel.Location = new System.Drawing.Point(3, 8);
            this.restoreLocationLabel.Margin = new System.Windows.Forms.Padding(3);
            this.restoreLocationLabel.Name = "restoreLocationLabel";
            this.restoreLocationLabel.Size = new System.Drawing.Size(91, 13);
            this.restoreLocationLabel.TabIndex = 0;
            this.restoreLocationLabel.Text = "Restore Location:";
            // 
            // restoreLocationText
            // 
            this.restoreLocationText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.restoreLocationText.AutoEllipsis = true;
            this.restoreLocationText.AutoSize = true;
            this.restoreLocationText.Location = new System.Drawing.Point(100, 8);
            this.restoreLocationText.Margin = new System.Windows.Forms.Padding(3);
            this.restoreLocationText.MaximumSize = new System.Drawing.Size(450, 13);
            this.restoreLocationText.Name = "restoreLocationText";
            this.restoreLocationText.Size = new System.Drawing.Size(56, 13);
            this.restoreLocationText.TabIndex = 1;
            this.restoreLocationText.Text = "<location>";
            // 
            // restoreBrowseButton
            // 
            this.restoreBrowseButton.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.restoreBrowseButton.Location = new System.Drawing.Point(162, 3);
            this.restoreBrowseButton.Name = "restoreBrowseButton";
            this.restoreBrowseButton.Size = new System.Drawing.Size(75, 23);
            this.restoreBrowseButton.TabIndex = 0;
            this.restoreBrowseButton.Text = "Br&owse";
            this.restoreBrowseButton.UseVisualStyleBackColor = true;
            this.restoreBrowseButton.Click += new System.EventHandler(this.restoreBrowseButton_Click);
            // 
            // label7
            // 
            label7.Anchor = System.Windows.Forms.AnchorStyles.None;
            label7.AutoSize = true;
            label7.Location = new System.Drawing.Point(3, 7);
            label7.Name = "label7";
            label7.Size = new System.Drawing.Size(126, 13);
            label7.TabIndex = 0;
            label7.Text = "Select backup to restore:";
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Location = new System.Drawing.Point(3, 0);
            label1.Name = "label1";
            label1.Size = new System.Drawing.Size(321, 26);
            label1.TabIndex = 0;
            label1.Text = "These backups are carried out on a regularly scheduled basis at a specific time and sent to a specific destination.";
            // 
            // tableLayoutPanel4
            // 
            tableLayoutPanel4.ColumnCount = 2;
            tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.44444F));
            tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.55556F));
            tableLayoutPanel4.Controls.Add(label2, 0, 0);
            tableLayoutPanel4.Controls.Add(this.autoBackupTimeLabel, 0, 2);
            tableLayoutPanel4.Controls.Add(this.autoBackupTimeText, 1, 2);
            tableLayoutPanel4.Controls.Add(this.autoBackupLocationLabel, 0, 4);
            tableLayoutPanel4.Controls.Add(this.autoBackupIncludeDDMLabel, 0, 3);
            tableLayoutPanel4.Controls.Add(this.autoBackupIncludeDDMText, 1, 3);
            tableLayoutPanel4.Controls.Add(this.autoBackupSendToSFPLabel, 0, 5);
            tableLayoutPanel4.Controls.Add(this.autoBackupSendToSFPText, 1, 5);
            tableLayoutPanel4.Controls.Add(this.autoEnableDisabledCheck, 1, 0);
            tableLayoutPanel4.Controls.Add(this.autoBackupLocationText, 1, 4);
            tableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Top;
            tableLayoutPanel4.Location = new System.Drawing.Point(10, 38);
            tableLayoutPanel4.Margin = new System.Windows.Forms.Padding(10, 12, 5, 3);
            tableLayoutPanel4.Name = "tableLayoutPanel4";
            tableLayoutPanel4.RowCount = 6;
            tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45F));
            tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            tableLayoutPanel4.Size = new System.Drawing.Size(312, 150);
            tableLayoutPanel4.TabIndex = 1;
            // 
            // label2
            // 
            label2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            label2.AutoSize = true;
            label2.Location = new System.Drawing.Point(3, 6);
            label2.Name = "label2";
            label2.Size = new System.Drawing.Size(119, 13);
            label2.TabIndex = 0;
            label2.Text = "Automatic backups are:";
            // 
            // autoBackupTimeLabel
            // 
            this.autoBackupTimeLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.autoBackupTimeLabel.AutoSize = true;
            this.autoBackupTimeLabel.Location = new System.Drawing.Point(3, 48);
            this.autoBackupTimeLabel.Name = "autoBackupTimeLabel";
            this.autoBackupTimeLabel.Size = new System.Drawing.Size(106, 13);
            this.autoBackupTimeLabel.TabIndex = 2;
            this.autoBackupTimeLabel.Text = "Backups run daily at:";
            // 
            // autoBackupTimeText
            // 
            this.autoBackupTimeText.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.autoBackupTimeText.AutoSize = true;
            this.autoBackupTimeText.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.autoBackupTimeText.Location = new System.Drawing.Point(214, 48);
            this.autoBackupTimeText.Name = "autoBackupTimeText";
            this.autoBackupTimeText.Size = new System.Drawing.Size(95, 13);
            this.autoBackupTimeText.TabIndex = 3;
            this.autoBackupTimeText.Text = "HH:MM AM/PM";
            // 
            // autoBackupLocationLabel
            // 
            this.autoBackupLocationLabel.AutoSize = true;
            this.autoBackupLocationLabel.Location = new System.Drawing.Point(3, 88);
            this.autoBackupLocationLabel.Margin = new System.Windows.Forms.Padding(3);
            this.autoBackupLocationLabel.Name = "autoBackupLocationLabel";
            this.autoBackupLocationLabel.Size = new System.Drawing.Size(91, 13);
            this.autoBackupLocationLabel.TabIndex = 4;
            this.autoBackupLocationLabel.Text = "Backup Location:";
            // 
            // autoBackupIncludeDDMLabel
            // 
            this.autoBackupIncludeDDMLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.autoBackupIncludeDDMLabel.AutoSize = true;
            this.autoBackupIncludeDDMLabel.Location = new System.Drawing.Point(3, 68);
            this.autoBackupIncludeDDMLabel.Name = "autoBackupIncludeDDMLabel";
            this.autoBackupIncludeDDMLabel.Size = new System.Drawing.Size(117, 13);
            this.autoBackupIncludeDDMLabel.TabIndex = 6;
            this.autoBackupIncludeDDMLabel.Text = "Backup includes DDM:";
            // 
            // autoBackupIncludeDDMText
            // 
            this.autoBackupIncludeDDMText.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.autoBackupIncludeDDMText.AutoSize = true;
            this.autoBackupIncludeDDMText.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.autoBackupIncludeDDMText.Location = new System.Drawing.Point(246, 68);
            this.autoBackupIncludeDDMText.Name = "autoBackupIncludeDDMText";
            this.autoBackupIncludeDDMText.Size = new System.Drawing.Size(63, 13);
            this.autoBackupIncludeDDMText.TabIndex = 7;
            this.autoBackupIncludeDDMText.Text = "Yes or No";
            // 
            // autoBackupSendToSFPLabel
            // 
            this.autoBackupSendToSFPLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.autoBackupSendToSFPLabel.AutoSize = true;
            this.autoBackupSendToSFPLabel.Location = new System.Drawing.Point(3, 133);
            this.autoBackupSendToSFPLabel.Name = "autoBackupSendToSFPLabel";
            this.autoBackupSendToSFPLabel.Size = new System.Drawing.Size(70, 13);
            this.autoBackupSendToSFPLabel.TabIndex = 8;
            this.autoBackupSendToSFPLabel.Text = "Send to SFP:";
            // 
            // autoBackupSendToSFPText
            // 
            this.autoBackupSendToSFPText.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.autoBackupSendToSFPText.AutoSize = true;
            this.autoBackupSendToSFPText.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.autoBackupSendToSFPText.Location = new System.Drawing.Point(246, 133);
            this.autoBackupSendToSFPText.Name = "autoBackupSendToSFPText";
            this.autoBackupSendToSFPText.Size = new System.Drawing.Size(63, 13);
            this.autoBackupSendToSFPText.TabIndex = 9;
            this.autoBackupSendToSFPText.Text = "Yes or No";
            // 
            // autoEnableDisabledCheck
            // 
            this.autoEnableDisabledCheck.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.autoEnableDisabledCheck.AutoSize = true;
            this.autoEnableDisabledCheck.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.autoEnableDisabledCheck.Location = new System.Drawing.Point(237, 4);
            this.autoEnableDisabledCheck.Name = "autoEnableDisabledCheck";
            this.autoEnableDisabledCheck.Size = new System.Drawing.Size(72, 17);
            this.autoEnableDisabledCheck.TabIndex = 0;
            this.autoEnableDisabledCheck.Text = "Enabled";
            this.autoEnableDisabledCheck.UseVisualStyleBackColor = true;
            this.autoEnableDisabledCheck.CheckedChanged += new System.EventHandler(this.autoEnableDisabledCheck_CheckedChanged);
            // 
            // autoBackupLocationText
            // 
            this.autoBackupLocationText.Dock = System.Windows.Forms.DockStyle.Fill;
            this.autoBackupLocationText.Location = new System.Drawing.Point(141, 88);
            this.autoBackupLocationText.Multiline = true;
            this.autoBackupLocationText.Name = "autoBackupLocationText";
            this.autoBackupLocationText.ReadOnly = true;
            this.autoBackupLocationText.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal;
            this.autoBackupLocationText.Size = new System.Drawing.Size(168, 39);
            this.autoBackupLocationText.TabIndex = 11;
            this.autoBackupLocationText.TabStop = false;
            this.autoBackupLocationText.WordWrap = false;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.restoreGroupContainer, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel3, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.panel2, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.panel3, 0, 1);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 5;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(693, 508);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // restoreGroupContainer
            // 
            this.restoreGroupContainer.AutoSize = true;
            this.restoreGroupContainer.Controls.Add(this.tableLayoutPanel6);
            this.restoreGroupContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.restoreGroupContainer.Location = new System.Drawing.Point(5, 338);
            this.restoreGroupContainer.Margin = new System.Windows.Forms.Padding(5);
            this.restoreGroupContainer.Name = "restoreGroupContainer";
            this.restoreGroupContainer.Size = new System.Drawing.Size(683, 130);
            this.restoreGroupContainer.TabIndex = 2;
            this.restoreGroupContainer.TabStop = false;
            this.restoreGroupContainer.Text = "Restore";
            // 
            // tableLayoutPanel6
            // 
            this.tableLayoutPanel6.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel6.Controls.Add(this.flowLayoutPanel5, 0, 0);
            this.tableLayoutPanel6.Controls.Add(this.flowLayoutPanel7, 0, 3);
            this.tableLayoutPanel6.Controls.Add(restoreLocationContainer, 0, 1);
            this.tableLayoutPanel6.Controls.Add(this.flowLayoutPanel3, 0, 2);
            this.tableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel6.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel6.Name = "tableLayoutPanel6";
            this.tableLayoutPanel6.RowCount = 4;
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel6.Size = new System.Drawing.Size(677, 111);
            this.tableLayoutPanel6.TabIndex = 0;
            // 
            // flowLayoutPanel5
            // 
            this.flowLayoutPanel5.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)));
            this.flowLayoutPanel5.Controls.Add(label6);
            this.flowLayoutPanel5.Controls.Add(this.restoreLocalPathRadio);
            this.flowLayoutPanel5.Controls.Add(this.restoreFromSFPRadio);
            this.flowLayoutPanel5.Location = new System.Drawing.Point(166, 1);
            this.flowLayoutPanel5.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.flowLayoutPanel5.Name = "flowLayoutPanel5";
            this.flowLayoutPanel5.Size = new System.Drawing.Size(344, 23);
            this.flowLayoutPanel5.TabIndex = 0;
            // 
            // restoreLocalPathRadio
            // 
            this.restoreLocalPathRadio.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.restoreLocalPathRadio.AutoSize = true;
            this.restoreLocalPathRadio.Checked = true;
            this.restoreLocalPathRadio.Location = new System.Drawing.Point(82, 3);
            this.restoreLocalPathRadio.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.restoreLocalPathRadio.Name = "restoreLocalPathRadio";
            this.restoreLocalPathRadio.Size = new System.Drawing.Size(144, 17);
            this.restoreLocalPathRadio.TabIndex = 0;
            this.restoreLocalPathRadio.TabStop = true;
            this.restoreLocalPathRadio.Text = "Local or network location";
            this.restoreLocalPathRadio.UseVisualStyleBackColor = true;
            this.restoreLocalPathRadio.CheckedChanged += new System.EventHandler(this.restoreLocalPathRadio_CheckedChanged);
            // 
            // restoreFromSFPRadio
            // 
            this.restoreFromSFPRadio.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.restoreFromSFPRadio.AutoSize = true;
            this.restoreFromSFPRadio.Location = new System.Drawing.Point(232, 3);
            this.restoreFromSFPRadio.Name = "restoreFromSFPRadio";
            this.restoreFromSFPRadio.Size = new System.Drawing.Size(97, 17);
            this.restoreFromSFPRadio.TabIndex = 1;
            this.restoreFromSFPRadio.Text = "Secure File Pro";
            this.restoreFromSFPRadio.UseVisualStyleBackColor = true;
            this.restoreFromSFPRadio.CheckedChanged += new System.EventHandler(this.restoreFromSFPRadio_CheckedChanged);
            // 
            // flowLayoutPanel7
            // 
            this.flowLayoutPanel7.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.flowLayoutPanel7.Controls.Add(label5);
            this.flowLayoutPanel7.Controls.Add(this.restoreButton);
            this.flowLayoutPanel7.Location = new System.Drawing.Point(238, 82);
            this.flowLayoutPanel7.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel7.Name = "flowLayoutPanel7";
            this.flowLayoutPanel7.Size = new System.Drawing.Size(200, 27);
            this.flowLayoutPanel7.TabIndex = 3;
            // 
            // restoreButton
            // 
            this.restoreButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.restoreButton.Enabled = false;
            this.restoreButton.Location = new System.Drawing.Point(117, 3);
            this.restoreButton.Name = "restoreButton";
            this.restoreButton.Size = new System.Drawing.Size(69, 21);
            this.restoreButton.TabIndex = 0;
            this.restoreButton.Text = "&Preview";
            this.restoreButton.UseVisualStyleBackColor = true;
            this.restoreButton.Click += new System.EventHandler(this.restoreButton_Click);
            // 
            // flowLayoutPanel3
            // 
            this.flowLayoutPanel3.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.flowLayoutPanel3.Controls.Add(label7);
            this.flowLayoutPanel3.Controls.Add(this.restoreBackupCombo);
            this.flowLayoutPanel3.Location = new System.Drawing.Point(136, 55);
            this.flowLayoutPanel3.Margin = new System.Windows.Forms.Padding(0, 3, 0, 0);
            this.flowLayoutPanel3.Name = "flowLayoutPanel3";
            this.flowLayoutPanel3.Size = new System.Drawing.Size(405, 25);
            this.flowLayoutPanel3.TabIndex = 2;
            // 
            // restoreBackupCombo
            // 
            this.restoreBackupCombo.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.restoreBackupCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.restoreBackupCombo.FormattingEnabled = true;
            this.restoreBackupCombo.Location = new System.Drawing.Point(135, 3);
            this.restoreBackupCombo.Name = "restoreBackupCombo";
            this.restoreBackupCombo.Size = new System.Drawing.Size(266, 21);
            this.restoreBackupCombo.TabIndex = 0;
            this.restoreBackupCombo.SelectedIndexChanged += new System.EventHandler(this.restoreBackupCombo_SelectedIndexChanged);
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.Controls.Add(this.flowLayoutPanel6, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.flowLayoutPanel8, 1, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(0, 473);
            this.tableLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(693, 35);
            this.tableLayoutPanel2.TabIndex = 0;
            // 
            // flowLayoutPanel6
            // 
            this.flowLayoutPanel6.AutoSize = true;
            this.flowLayoutPanel6.Controls.Add(this.helpButton);
            this.flowLayoutPanel6.Controls.Add(this.button2);
            this.flowLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel6.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel6.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel6.Name = "flowLayoutPanel6";
            this.flowLayoutPanel6.Size = new System.Drawing.Size(346, 35);
            this.flowLayoutPanel6.TabIndex = 6;
            // 
            // helpButton
            // 
            this.helpButton.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.helpButton.Location = new System.Drawing.Point(3, 4);
            this.helpButton.Margin = new System.Windows.Forms.Padding(3, 4, 3, 3);
            this.helpButton.Name = "helpButton";
            this.helpButton.Size = new System.Drawing.Size(75, 23);
            this.helpButton.TabIndex = 3;
            this.helpButton.Text = "&Help";
            this.helpButton.UseVisualStyleBackColor = true;
            this.helpButton.Click += new System.EventHandler(this.helpButton_Click);
            // 
            // button2
            // 
            this.button2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.button2.Image = global::BackupRestore.Properties.Resources.video_icon;
            this.button2.Location = new System.Drawing.Point(84, 4);
            this.button2.Margin = new System.Windows.Forms.Padding(3, 4, 3, 3);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(24, 23);
            this.button2.TabIndex = 4;
            this.tooltips.SetToolTip(this.button2, "Show the tutorial video for this window.");
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Visible = false;
            // 
            // flowLayoutPanel8
            // 
            this.flowLayoutPanel8.AutoSize = true;
            this.flowLayoutPanel8.Controls.Add(this.closeButton);
            this.flowLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel8.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.flowLayoutPanel8.Location = new System.Drawing.Point(346, 0);
            this.flowLayoutPanel8.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel8.Name = "flowLayoutPanel8";
            this.flowLayoutPanel8.Size = new System.Drawing.Size(347, 35);
            this.flowLayoutPanel8.TabIndex = 5;
            // 
            // closeButton
            // 
            this.closeButton.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.closeButton.Location = new System.Drawing.Point(267, 5);
            this.closeButton.Margin = new System.Windows.Forms.Padding(5);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new System.Drawing.Size(75, 23);
            this.closeButton.TabIndex = 6;
            this.closeButton.Text = "&Close";
            this.tooltips.SetToolTip(this.closeButton, "Close this window.");
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new System.EventHandler(this.closeButton_Click);
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 2;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel3.Controls.Add(this.autoBackupBox, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.backupGroupContainer, 1, 0);
            this.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel3.Location = new System.Drawing.Point(3, 34);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 1;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 296F));
            this.tableLayoutPanel3.Size = new System.Drawing.Size(687, 296);
            this.tableLayoutPanel3.TabIndex = 1;
            // 
            // autoBackupBox
            // 
            this.autoBackupBox.AutoSize = true;
            this.autoBackupBox.Controls.Add(this.flowLayoutPanel1);
            this.autoBackupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.autoBackupBox.Location = new System.Drawing.Point(3, 3);
            this.autoBackupBox.Name = "autoBackupBox";
            this.autoBackupBox.Size = new System.Drawing.Size(337, 290);
            this.autoBackupBox.TabIndex = 0;
            this.autoBackupBox.TabStop = false;
            this.autoBackupBox.Text = "Automatic Backup - Full";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(label1);
            this.flowLayoutPanel1.Controls.Add(tableLayoutPanel4);
            this.flowLayoutPanel1.Controls.Add(this.autoChangeSettingsLink);
            this.flowLayoutPanel1.Controls.Add(this.autoLastBackupText);
            this.flowLayoutPanel1.Controls.Add(this.autoBackupErrorLabel);
            this.flowLayoutPanel1.Controls.Add(this.autoSFPSendErrorContainer);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(3, 16);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(331, 271);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // autoChangeSettingsLink
            // 
            this.autoChangeSettingsLink.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.autoChangeSettingsLink.AutoSize = true;
            this.autoChangeSettingsLink.Location = new System.Drawing.Point(90, 194);
            this.autoChangeSettingsLink.Margin = new System.Windows.Forms.Padding(3);
            this.autoChangeSettingsLink.Name = "autoChangeSettingsLink";
            this.autoChangeSettingsLink.Size = new System.Drawing.Size(147, 13);
            this.autoChangeSettingsLink.TabIndex = 1;
            this.autoChangeSettingsLink.TabStop = true;
            this.autoChangeSettingsLink.Text = "Configure Automatic Backups";
            this.autoChangeSettingsLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.autoChangeSettingsLink_LinkClicked);
            this.autoChangeSettingsLink.PreviewKeyDown += new System.Windows.Forms.PreviewKeyDownEventHandler(this.autoChangeSettingsLink_PreviewKeyDown);
            // 
            // autoLastBackupText
            // 
            this.autoLastBackupText.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.autoLastBackupText.AutoSize = true;
            this.autoLastBackupText.Location = new System.Drawing.Point(68, 228);
            this.autoLastBackupText.Margin = new System.Windows.Forms.Padding(3, 18, 3, 3);
            this.autoLastBackupText.Name = "autoLastBackupText";
            this.autoLastBackupText.Size = new System.Drawing.Size(190, 13);
            this.autoLastBackupText.TabIndex = 3;
            this.autoLastBackupText.Text = "Last backup completed at <date/time>";
            // 
            // autoBackupErrorLabel
            // 
            this.autoBackupErrorLabel.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.autoBackupErrorLabel.AutoSize = true;
            this.autoBackupErrorLabel.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.autoBackupErrorLabel.Location = new System.Drawing.Point(69, 244);
            this.autoBackupErrorLabel.Name = "autoBackupErrorLabel";
            this.autoBackupErrorLabel.Size = new System.Drawing.Size(188, 13);
            this.autoBackupErrorLabel.TabIndex = 4;
            this.autoBackupErrorLabel.Text = "Automatic backup encountered errors!";
            // 
            // autoSFPSendErrorContainer
            // 
            this.autoSFPSendErrorContainer.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.autoSFPSendErrorContainer.Controls.Add(this.autoSendingToSFPLabel);
            this.autoSFPSendErrorContainer.Controls.Add(this.retrySendingToSFPButton);
            this.autoSFPSendErrorContainer.Enabled = false;
            this.autoSFPSendErrorContainer.Location = new System.Drawing.Point(330, 0);
            this.autoSFPSendErrorContainer.Margin = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.autoSFPSendErrorContainer.Name = "autoSFPSendErrorContainer";
            this.autoSFPSendErrorContainer.Size = new System.Drawing.Size(294, 25);
            this.autoSFPSendErrorContainer.TabIndex = 5;
            this.autoSFPSendErrorContainer.Visible = false;
            // 
            // autoSendingToSFPLabel
            // 
            this.autoSendingToSFPLabel.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.autoSendingToSFPLabel.AutoSize = true;
            this.autoSendingToSFPLabel.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.autoSendingToSFPLabel.Location = new System.Drawing.Point(3, 6);
            this.autoSendingToSFPLabel.Name = "autoSendingToSFPLabel";
            this.autoSendingToSFPLabel.Size = new System.Drawing.Size(202, 13);
            this.autoSendingToSFPLabel.TabIndex = 0;
            this.autoSendingToSFPLabel.Text = "Sending Automatic Backup to SFP failed!";
            // 
            // retrySendingToSFPButton
            // 
            this.retrySendingToSFPButton.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.retrySendingToSFPButton.Location = new System.Drawing.Point(211, 2);
            this.retrySendingToSFPButton.Margin = new System.Windows.Forms.Padding(3, 2, 3, 1);
            this.retrySendingToSFPButton.Name = "retrySendingToSFPButton";
            this.retrySendingToSFPButton.Size = new System.Drawing.Size(75, 22);
            this.retrySendingToSFPButton.TabIndex = 1;
            this.retrySendingToSFPButton.Text = "&Retry";
            this.retrySendingToSFPButton.UseVisualStyleBackColor = true;
            this.retrySendingToSFPButton.Click += new System.EventHandler(this.retrySendingToSFPButton_Click);
            // 
            // backupGroupContainer
            // 
            this.backupGroupContainer.AutoSize = true;
            this.backupGroupContainer.Controls.Add(this.tableLayoutPanel5);
            this.backupGroupContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.backupGroupContainer.Location = new System.Drawing.Point(346, 3);
            this.backupGroupContainer.Name = "backupGroupContainer";
            this.backupGroupContainer.Size = new System.Drawing.Size(338, 290);
            this.backupGroupContainer.TabIndex = 1;
            this.backupGroupContainer.TabStop = false;
            this.backupGroupContainer.Text = "Manual One-Time Backup";
            // 
            // tableLayoutPanel5
            // 
            this.tableLayoutPanel5.ColumnCount = 1;
            this.tableLayoutPanel5.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel5.Controls.Add(this.flowLayoutPanel2, 0, 0);
            this.tableLayoutPanel5.Controls.Add(this.manualBackupButton, 0, 1);
            this.tableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel5.Location = new System.Drawing.Point(3, 16);
            this.tableLayoutPanel5.Margin = new System.Windows.Forms.Padding(0);
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            this.tableLayoutPanel5.RowCount = 2;
            this.tableLayoutPanel5.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel5.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
            this.tableLayoutPanel5.Size = new System.Drawing.Size(332, 271);
            this.tableLayoutPanel5.TabIndex = 0;
            // 
            // flowLayoutPanel2
            // 
            this.flowLayoutPanel2.Controls.Add(this.label3);
            this.flowLayoutPanel2.Controls.Add(this.manualLocalNetworkCheck);
            this.flowLayoutPanel2.Controls.Add(this.manualLocalPathPanel);
            this.flowLayoutPanel2.Controls.Add(this.tableLayoutPanel7);
            this.flowLayoutPanel2.Controls.Add(this.manualSFPLearnMoreLink);
            this.flowLayoutPanel2.Controls.Add(this.panel1);
            this.flowLayoutPanel2.Controls.Add(this.manualFullBackupRadio);
            this.flowLayoutPanel2.Controls.Add(this.manualIncludeDDMCheck);
            this.flowLayoutPanel2.Controls.Add(this.manualSelectiveBackupRadio);
            this.flowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel2.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel2.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel2.Name = "flowLayoutPanel2";
            this.flowLayoutPanel2.Size = new System.Drawing.Size(332, 243);
            this.flowLayoutPanel2.TabIndex = 0;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(3, 0);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(315, 13);
            this.label3.TabIndex = 11;
            this.label3.Text = "One-time backups are not part of the automated backup process.";
            // 
            // manualLocalNetworkCheck
            // 
            this.manualLocalNetworkCheck.AutoSize = true;
            this.manualLocalNetworkCheck.Location = new System.Drawing.Point(6, 23);
            this.manualLocalNetworkCheck.Margin = new System.Windows.Forms.Padding(6, 10, 3, 3);
            this.manualLocalNetworkCheck.Name = "manualLocalNetworkCheck";
            this.manualLocalNetworkCheck.Size = new System.Drawing.Size(199, 17);
            this.manualLocalNetworkCheck.TabIndex = 12;
            this.manualLocalNetworkCheck.Text = "Back up to local or network location:";
            this.tooltips.SetToolTip(this.manualLocalNetworkCheck, "Indicate whether or not this custom one-time backup will be \r\nsent to a location on the local file system or network.");
            this.manualLocalNetworkCheck.UseVisualStyleBackColor = true;
            this.manualLocalNetworkCheck.CheckedChanged += new System.EventHandler(this.manualLocalNetworkCheck_CheckedChanged);
            // 
            // manualLocalPathPanel
            // 
            this.manualLocalPathPanel.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.manualLocalPathPanel.Controls.Add(this.manualLocalBackupPathCombo);
            this.manualLocalPathPanel.Controls.Add(this.maualLocalPathBrose);
            this.manualLocalPathPanel.Enabled = false;
            this.manualLocalPathPanel.Location = new System.Drawing.Point(26, 46);
            this.manualLocalPathPanel.Margin = new System.Windows.Forms.Padding(23, 3, 0, 3);
            this.manualLocalPathPanel.Name = "manualLocalPathPanel";
            this.manualLocalPathPanel.Size = new System.Drawing.Size(300, 27);
            this.manualLocalPathPanel.TabIndex = 13;
            // 
            // manualLocalBackupPathCombo
            // 
            this.manualLocalBackupPathCombo.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.manualLocalBackupPathCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.manualLocalBackupPathCombo.FormattingEnabled = true;
            this.manualLocalBackupPathCombo.Location = new System.Drawing.Point(3, 4);
            this.manualLocalBackupPathCombo.Name = "manualLocalBackupPathCombo";
            this.manualLocalBackupPathCombo.Size = new System.Drawing.Size(226, 21);
            this.manualLocalBackupPathCombo.TabIndex = 0;
            // 
            // maualLocalPathBrose
            // 
            this.maualLocalPathBrose.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.maualLocalPathBrose.Location = new System.Drawing.Point(235, 3);
            this.maualLocalPathBrose.Name = "maualLocalPathBrose";
            this.maualLocalPathBrose.Size = new System.Drawing.Size(62, 23);
            this.maualLocalPathBrose.TabIndex = 1;
            this.maualLocalPathBrose.Text = "B&rowse";
            this.maualLocalPathBrose.UseVisualStyleBackColor = true;
            this.maualLocalPathBrose.Click += new System.EventHandler(this.manualLocalPathBrowse_Click);
            // 
            // tableLayoutPanel7
            // 
            this.tableLayoutPanel7.ColumnCount = 2;
            this.tableLayoutPanel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 39.26381F));
            this.tableLayoutPanel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.73619F));
            this.tableLayoutPanel7.Controls.Add(this.manualSFPCheck, 0, 0);
            this.tableLayoutPanel7.Controls.Add(this.manageManualLink, 1, 0);
            this.tableLayoutPanel7.Location = new System.Drawing.Point(0, 81);
            this.tableLayoutPanel7.Margin = new System.Windows.Forms.Padding(0, 5, 0, 0);
            this.tableLayoutPanel7.Name = "tableLayoutPanel7";
            this.tableLayoutPanel7.RowCount = 1;
            this.tableLayoutPanel7.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel7.Size = new System.Drawing.Size(326, 23);
            this.tableLayoutPanel7.TabIndex = 20;
            // 
            // manualSFPCheck
            // 
            this.manualSFPCheck.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.manualSFPCheck.AutoSize = true;
            this.manualSFPCheck.Location = new System.Drawing.Point(6, 3);
            this.manualSFPCheck.Margin = new System.Windows.Forms.Padding(6, 3, 3, 3);
            this.manualSFPCheck.Name = "manualSFPCheck";
            this.manualSFPCheck.Size = new System.Drawing.Size(101, 17);
            this.manualSFPCheck.TabIndex = 2;
            this.manualSFPCheck.Text = "Back up to SFP";
            this.tooltips.SetToolTip(this.manualSFPCheck, "Indicate whether or not this one-time backup will be \r\nuploaded to Secure File Pro.");
            this.manualSFPCheck.UseVisualStyleBackColor = true;
            // 
            // manageManualLink
            // 
            this.manageManualLink.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.manageManualLink.AutoSize = true;
            this.manageManualLink.Location = new System.Drawing.Point(138, 4);
            this.manageManualLink.Margin = new System.Windows.Forms.Padding(3, 0, 3, 1);
            this.manageManualLink.Name = "manageManualLink";
            this.manageManualLink.Size = new System.Drawing.Size(185, 13);
            this.manageManualLink.TabIndex = 3;
            this.manageManualLink.TabStop = true;
            this.manageManualLink.Text = "Manage manual backups sent to SFP";
            this.manageManualLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.manageManualLink_LinkClicked);
            // 
            // manualSFPLearnMoreLink
            // 
            this.manualSFPLearnMoreLink.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.manualSFPLearnMoreLink.AutoSize = true;
            this.manualSFPLearnMoreLink.Location = new System.Drawing.Point(68, 109);
            this.manualSFPLearnMoreLink.Margin = new System.Windows.Forms.Padding(3, 5, 3, 3);
            this.manualSFPLearnMoreLink.Name = "manualSFPLearnMoreLink";
            this.manualSFPLearnMoreLink.Size = new System.Drawing.Size(194, 13);
            this.manualSFPLearnMoreLink.TabIndex = 14;
            this.manualSFPLearnMoreLink.TabStop = true;
            this.manualSFPLearnMoreLink.Text = "&Learn more about Secure File Pro (SFP)";
            this.manualSFPLearnMoreLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.manualSFPLearnMoreLink_LinkClicked);
            // 
            // panel1
            // 
            this.panel1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.panel1.BackColor = System.Drawing.SystemColors.WindowText;
            this.panel1.Location = new System.Drawing.Point(5, 128);
            this.panel1.Margin = new System.Windows.Forms.Padding(5, 3, 5, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(320, 1);
            this.panel1.TabIndex = 19;
            // 
            // manualFullBackupRadio
            // 
            this.manualFullBackupRadio.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.manualFullBackupRadio.AutoSize = true;
            this.manualFullBackupRadio.Checked = true;
            this.manualFullBackupRadio.Location = new System.Drawing.Point(6, 135);
            this.manualFullBackupRadio.Margin = new System.Windows.Forms.Padding(6, 3, 3, 3);
            this.manualFullBackupRadio.Name = "manualFullBackupRadio";
            this.manualFullBackupRadio.Size = new System.Drawing.Size(119, 17);
            this.manualFullBackupRadio.TabIndex = 15;
            this.manualFullBackupRadio.TabStop = true;
            this.manualFullBackupRadio.Text = "Perform full back up";
            this.manualFullBackupRadio.UseVisualStyleBackColor = true;
            this.manualFullBackupRadio.CheckedChanged += new System.EventHandler(this.manualFullBackupCheck_CheckedChanged);
            // 
            // manualIncludeDDMCheck
            // 
            this.manualIncludeDDMCheck.AutoSize = true;
            this.manualIncludeDDMCheck.Location = new System.Drawing.Point(25, 155);
            this.manualIncludeDDMCheck.Margin = new System.Windows.Forms.Padding(25, 0, 3, 3);
            this.manualIncludeDDMCheck.Name = "manualIncludeDDMCheck";
            this.manualIncludeDDMCheck.Size = new System.Drawing.Size(158, 17);
            this.manualIncludeDDMCheck.TabIndex = 16;
            this.manualIncludeDDMCheck.Text = "Include DD Archive Cabinet";
            this.manualIncludeDDMCheck.UseVisualStyleBackColor = true;
            this.manualIncludeDDMCheck.CheckedChanged += new System.EventHandler(this.manualIncludeDDMCheck_CheckedChanged);
            // 
            // manualSelectiveBackupRadio
            // 
            this.manualSelectiveBackupRadio.AutoSize = true;
            this.manualSelectiveBackupRadio.Location = new System.Drawing.Point(6, 178);
            this.manualSelectiveBackupRadio.Margin = new System.Windows.Forms.Padding(6, 3, 3, 3);
            this.manualSelectiveBackupRadio.Name = "manualSelectiveBackupRadio";
            this.manualSelectiveBackupRadio.Size = new System.Drawing.Size(109, 17);
            this.manualSelectiveBackupRadio.TabIndex = 17;
            this.manualSelectiveBackupRadio.TabStop = true;
            this.manualSelectiveBackupRadio.Text = "Selective Backup";
            this.manualSelectiveBackupRadio.UseVisualStyleBackColor = true;
            // 
            // manualBackupButton
            // 
            this.manualBackupButton.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.manualBackupButton.Location = new System.Drawing.Point(254, 246);
            this.manualBackupButton.Name = "manualBackupButton";
            this.manualBackupButton.Size = new System.Drawing.Size(75, 22);
            this.manualBackupButton.TabIndex = 18;
            this.manualBackupButton.Text = "&Backup";
            this.manualBackupButton.UseVisualStyleBackColor = true;
            this.manualBackupButton.Click += new System.EventHandler(this.manualBackupButton_Click);
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.SystemColors.Info;
            this.panel2.Controls.Add(flowLayoutPanel4);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Margin = new System.Windows.Forms.Padding(0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(693, 30);
            this.panel2.TabIndex = 4;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Location = new System.Drawing.Point(0, 30);
            this.panel3.Margin = new System.Windows.Forms.Padding(0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(693, 1);
            this.panel3.TabIndex = 5;
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.ClientSize = new System.Drawing.Size(693, 508);
            this.Controls.Add(this.tableLayoutPanel1);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "Form1";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Quillfield 2019 - Backup and Restore";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Form1_FormClosed);
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Shown += new System.EventHandler(this.Form1_Shown);
            flowLayoutPanel4.ResumeLayout(false);
            flowLayoutPanel4.PerformLayout();
            restoreLocationContainer.ResumeLayout(false);
            restoreLocationContainer.PerformLayout();
            tableLayoutPanel4.ResumeLayout(false);
            tableLayoutPanel4.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.restoreGroupContainer.ResumeLayout(false);
            this.tableLayoutPanel6.ResumeLayout(false);
            this.tableLayoutPanel6.PerformLayout();
            this.flowLayoutPanel5.ResumeLayout(false);
            this.flowLayoutPanel5.PerformLayout();
            this.flowLayoutPanel7.ResumeLayout(false);
            this.flowLayoutPanel7.PerformLayout();
            this.flowLayoutPanel3.ResumeLayout(false);
            this.flowLayoutPanel3.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.flowLayoutPanel6.ResumeLayout(false);
            this.flowLayoutPanel8.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.autoBackupBox.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.autoSFPSendErrorContainer.ResumeLayout(false);
            this.autoSFPSendErrorContainer.PerformLayout();
            this.backupGroupContainer.ResumeLayout(false);
            this.tableLayoutPanel5.ResumeLayout(false);
            this.flowLayoutPanel2.ResumeLayout(false);
            this.flowLayoutPanel2.PerformLayout();
            this.manualLocalPathPanel.ResumeLayout(false);
            this.tableLayoutPanel7.ResumeLayout(false);
            this.tableLayoutPanel7.PerformLayout();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
        }
    }
}

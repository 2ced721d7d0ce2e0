namespace GuestExchange
{
    partial class FrmGESettings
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
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.SFPAccountSetupLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelEmailNotifications = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.cbOutgoingDeletedIn = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbIncomingDeletedIN = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.cbOutgoingExpireIn = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.btnCancelEmailNotifications = new System.Windows.Forms.Button();
            this.btnSaveEmailNitifications = new System.Windows.Forms.Button();
            this.cbShowGEOnLogin = new System.Windows.Forms.CheckBox();
            this.label36 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label4 = new System.Windows.Forms.Label();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.SFPAccountSetupLayoutPanel.SuspendLayout();
            this.panelEmailNotifications.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel1.SuspendLayout();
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
            this.MessagesPadding.Size = new System.Drawing.Size(869, 504);
            this.MessagesPadding.TabIndex = 14;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPanel.Controls.Add(this.SFPAccountSetupLayoutPanel);
            this.MessagesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPanel.Location = new System.Drawing.Point(6, 6);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(857, 492);
            this.MessagesPanel.TabIndex = 0;
            // 
            // SFPAccountSetupLayoutPanel
            // 
            this.SFPAccountSetupLayoutPanel.AutoSize = true;
            this.SFPAccountSetupLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.SFPAccountSetupLayoutPanel.ColumnCount = 3;
            this.SFPAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332F));
            this.SFPAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.SFPAccountSetupLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.SFPAccountSetupLayoutPanel.Controls.Add(this.panelEmailNotifications, 0, 0);
            this.SFPAccountSetupLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SFPAccountSetupLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.SFPAccountSetupLayoutPanel.Name = "SFPAccountSetupLayoutPanel";
            this.SFPAccountSetupLayoutPanel.RowCount = 1;
            this.SFPAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 333F));
            this.SFPAccountSetupLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.SFPAccountSetupLayoutPanel.Size = new System.Drawing.Size(857, 492);
            this.SFPAccountSetupLayoutPanel.TabIndex = 0;
            // 
            // panelEmailNotifications
            // 
            this.panelEmailNotifications.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPAccountSetupLayoutPanel.SetColumnSpan(this.panelEmailNotifications, 3);
            this.panelEmailNotifications.Controls.Add(this.panel4);
            this.panelEmailNotifications.Controls.Add(this.panel1);
            this.panelEmailNotifications.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelEmailNotifications.Location = new System.Drawing.Point(3, 3);
            this.panelEmailNotifications.Name = "panelEmailNotifications";
            this.panelEmailNotifications.Size = new System.Drawing.Size(851, 486);
            this.panelEmailNotifications.TabIndex = 8;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.cbOutgoingDeletedIn);
            this.panel4.Controls.Add(this.label3);
            this.panel4.Controls.Add(this.cbIncomingDeletedIN);
            this.panel4.Controls.Add(this.label2);
            this.panel4.Controls.Add(this.label1);
            this.panel4.Controls.Add(this.cbOutgoingExpireIn);
            this.panel4.Controls.Add(this.label6);
            this.panel4.Controls.Add(this.btnCancelEmailNotifications);
            this.panel4.Controls.Add(this.btnSaveEmailNitifications);
            this.panel4.Controls.Add(this.label36);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel4.Location = new System.Drawing.Point(0, 69);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(849, 415);
            this.panel4.TabIndex = 42;
            // 
            // cbOutgoingDeletedIn
            // 
            this.cbOutgoingDeletedIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbOutgoingDeletedIn.FormattingEnabled = true;
            this.cbOutgoingDeletedIn.Location = new System.Drawing.Point(284, 111);
            this.cbOutgoingDeletedIn.Name = "cbOutgoingDeletedIn";
            this.cbOutgoingDeletedIn.Size = new System.Drawing.Size(181, 21);
            this.cbOutgoingDeletedIn.TabIndex = 54;
            this.cbOutgoingDeletedIn.SelectedIndexChanged += new System.EventHandler(this.cbOutgoingDeletedIn_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(33, 114);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(147, 13);
            this.label3.TabIndex = 53;
            this.label3.Text = "Expired files will be deleted in:\r\n";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cbIncomingDeletedIN
            // 
            this.cbIncomingDeletedIN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbIncomingDeletedIN.FormattingEnabled = true;
            this.cbIncomingDeletedIN.Location = new System.Drawing.Point(284, 228);
            this.cbIncomingDeletedIN.Name = "cbIncomingDeletedIN";
            this.cbIncomingDeletedIN.Size = new System.Drawing.Size(181, 21);
            this.cbIncomingDeletedIN.TabIndex = 52;
            this.cbIncomingDeletedIN.SelectedIndexChanged += new System.EventHandler(this.cbIncomingDeletedIN_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(33, 231);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(172, 13);
            this.label2.TabIndex = 51;
            this.label2.Text = "Downloaded files will be deleted in:\r\n";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(3, 183);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(227, 17);
            this.label1.TabIndex = 50;
            this.label1.Text = "Incoming File Settings\r\n";
            // 
            // cbOutgoingExpireIn
            // 
            this.cbOutgoingExpireIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbOutgoingExpireIn.FormattingEnabled = true;
            this.cbOutgoingExpireIn.Location = new System.Drawing.Point(284, 51);
            this.cbOutgoingExpireIn.Name = "cbOutgoingExpireIn";
            this.cbOutgoingExpireIn.Size = new System.Drawing.Size(181, 21);
            this.cbOutgoingExpireIn.TabIndex = 48;
            this.cbOutgoingExpireIn.SelectedIndexChanged += new System.EventHandler(this.cbOutgoingExpireIn_SelectedIndexChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(33, 54);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(133, 13);
            this.label6.TabIndex = 47;
            this.label6.Text = "Outgoing files will expire in:\r\n";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnCancelEmailNotifications
            // 
            this.btnCancelEmailNotifications.ForeColor = System.Drawing.SystemColors.Highlight;
            this.btnCancelEmailNotifications.Location = new System.Drawing.Point(383, 433);
            this.btnCancelEmailNotifications.Name = "btnCancelEmailNotifications";
            this.btnCancelEmailNotifications.Size = new System.Drawing.Size(75, 23);
            this.btnCancelEmailNotifications.TabIndex = 46;
            this.btnCancelEmailNotifications.Text = "&Cancel";
            this.btnCancelEmailNotifications.UseVisualStyleBackColor = true;
            this.btnCancelEmailNotifications.Visible = false;
            this.btnCancelEmailNotifications.Click += new System.EventHandler(this.btnCancelEmailNotifications_Click);
            // 
            // btnSaveEmailNitifications
            // 
            this.btnSaveEmailNitifications.ForeColor = System.Drawing.SystemColors.Highlight;
            this.btnSaveEmailNitifications.Location = new System.Drawing.Point(284, 433);
            this.btnSaveEmailNitifications.Name = "btnSaveEmailNitifications";
            this.btnSaveEmailNitifications.Size = new System.Drawing.Size(75, 23);
            this.btnSaveEmailNitifications.TabIndex = 45;
            this.btnSaveEmailNitifications.Text = "&Save";
            this.btnSaveEmailNitifications.UseVisualStyleBackColor = true;
            this.btnSaveEmailNitifications.Visible = false;
            this.btnSaveEmailNitifications.Click += new System.EventHandler(this.btnSaveEmailNitifications_Click);
            // 
            // cbShowGEOnLogin
            // 
            this.cbShowGEOnLogin.AutoSize = true;
            this.cbShowGEOnLogin.Location = new System.Drawing.Point(284, 31);
            this.cbShowGEOnLogin.Name = "cbShowGEOnLogin";
            this.cbShowGEOnLogin.Size = new System.Drawing.Size(202, 17);
            this.cbShowGEOnLogin.TabIndex = 41;
            this.cbShowGEOnLogin.Text = "Show Guest Exchange on login page";
            this.cbShowGEOnLogin.UseVisualStyleBackColor = false;
            this.cbShowGEOnLogin.CheckedChanged += new System.EventHandler(this.cbShowGROnLogin_CheckedChanged);
            // 
            // label36
            // 
            this.label36.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label36.Location = new System.Drawing.Point(2, 6);
            this.label36.Name = "label36";
            this.label36.Size = new System.Drawing.Size(227, 17);
            this.label36.TabIndex = 31;
            this.label36.Text = "Outgoing File Settings\r\n";
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.cbShowGEOnLogin);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(849, 69);
            this.panel1.TabIndex = 55;
            // 
            // label4
            // 
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(3, 10);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(227, 17);
            this.label4.TabIndex = 42;
            this.label4.Text = "Guest Exchange";
            // 
            // FrmGESettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(869, 504);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmGESettings";
            this.Text = "FrmEmailSetup";
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.SFPAccountSetupLayoutPanel.ResumeLayout(false);
            this.panelEmailNotifications.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel SFPAccountSetupLayoutPanel;
        private System.Windows.Forms.Panel panelEmailNotifications;
        private System.Windows.Forms.Label label36;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.CheckBox cbShowGEOnLogin;
        private System.Windows.Forms.ComboBox cbIncomingDeletedIN;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbOutgoingExpireIn;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button btnCancelEmailNotifications;
        private System.Windows.Forms.Button btnSaveEmailNitifications;
        private System.Windows.Forms.ComboBox cbOutgoingDeletedIn;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label label4;
    }
}

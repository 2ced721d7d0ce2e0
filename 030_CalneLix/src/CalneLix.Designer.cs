namespace CalneLix
{
    partial class CalneLix
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
                base.Dispose(disposing);
            }
            catch (System.ObjectDisposedException ex)
            {
                System.Windows.Forms.MessageBox.Show("ConnectFeature error:" + ex.Message);
            }
            catch (System.Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("ConnectFeature error:" + ex.Message);
            }
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CalneLix));
            this.BottomPanel = new System.Windows.Forms.Panel();
            this.CloseHelpButton = new System.Windows.Forms.Button();
            this.NextHelpButton = new System.Windows.Forms.Button();
            this.CloseBTN = new System.Windows.Forms.Button();
            this.BillingHelpPanel = new System.Windows.Forms.Panel();
            this.ClientHelpPanel = new System.Windows.Forms.Panel();
            this.Account4HelpPanel = new System.Windows.Forms.Panel();
            this.Account3HelpPanel = new System.Windows.Forms.Panel();
            this.Account2HelpPanel = new System.Windows.Forms.Panel();
            this.AccountHelpPanel = new System.Windows.Forms.Panel();
            this.Employee2HelpPanel = new System.Windows.Forms.Panel();
            this.Client2HelpPanel = new System.Windows.Forms.Panel();
            this.Email6HelpPanel = new System.Windows.Forms.Panel();
            this.Email5HelpPanel = new System.Windows.Forms.Panel();
            this.Email4HelpPanel = new System.Windows.Forms.Panel();
            this.Email3HelpPanel = new System.Windows.Forms.Panel();
            this.Email2HelpPanel = new System.Windows.Forms.Panel();
            this.FeaturesHelpPanel = new System.Windows.Forms.Panel();
            this.ReportsHelpPanel = new System.Windows.Forms.Panel();
            this.EmployeeHelpPanel = new System.Windows.Forms.Panel();
            this.EmailHelpPanel = new System.Windows.Forms.Panel();
            this.HelpTestButton = new System.Windows.Forms.Button();
            this.BottomPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // BottomPanel
            // 
            this.BottomPanel.Controls.Add(this.CloseHelpButton);
            this.BottomPanel.Controls.Add(this.NextHelpButton);
            this.BottomPanel.Controls.Add(this.HelpTestButton);
            this.BottomPanel.Controls.Add(this.CloseBTN);
            this.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.BottomPanel.Location = new System.Drawing.Point(0, 590);
            this.BottomPanel.Name = "BottomPanel";
            this.BottomPanel.Size = new System.Drawing.Size(896, 41);
            this.BottomPanel.TabIndex = 0;
            // 
            // CloseHelpButton
            // 
            this.CloseHelpButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.CloseHelpButton.Location = new System.Drawing.Point(447, 9);
            this.CloseHelpButton.Name = "CloseHelpButton";
            this.CloseHelpButton.Size = new System.Drawing.Size(75, 23);
            this.CloseHelpButton.TabIndex = 3;
            this.CloseHelpButton.Text = "&Close";
            this.CloseHelpButton.UseVisualStyleBackColor = true;
            this.CloseHelpButton.Visible = false;
            this.CloseHelpButton.Click += new System.EventHandler(this.CloseHelpButton_Click);
            // 
            // NextHelpButton
            // 
            this.NextHelpButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.NextHelpButton.Location = new System.Drawing.Point(375, 9);
            this.NextHelpButton.Name = "NextHelpButton";
            this.NextHelpButton.Size = new System.Drawing.Size(75, 23);
            this.NextHelpButton.TabIndex = 2;
            this.NextHelpButton.Text = "&Next";
            this.NextHelpButton.UseVisualStyleBackColor = true;
            this.NextHelpButton.Visible = false;
            this.NextHelpButton.Click += new System.EventHandler(this.NextHelpButton_Click);
            // 
            // CloseBTN
            // 
            this.CloseBTN.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CloseBTN.Location = new System.Drawing.Point(799, 9);
            this.CloseBTN.Name = "CloseBTN";
            this.CloseBTN.Size = new System.Drawing.Size(75, 23);
            this.CloseBTN.TabIndex = 0;
            this.CloseBTN.Text = "&Close";
            this.CloseBTN.UseVisualStyleBackColor = true;
            this.CloseBTN.Click += new System.EventHandler(this.button1_Click);
            // 
            // BillingHelpPanel
            // 
            this.BillingHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.BillingHelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Billing;
            this.BillingHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.BillingHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.BillingHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.BillingHelpPanel.Name = "BillingHelpPanel";
            this.BillingHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.BillingHelpPanel.TabIndex = 23;
            this.BillingHelpPanel.Visible = false;
            // 
            // ClientHelpPanel
            // 
            this.ClientHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ClientHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ClientHelpPanel.BackgroundImage")));
            this.ClientHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.ClientHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ClientHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.ClientHelpPanel.Name = "ClientHelpPanel";
            this.ClientHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.ClientHelpPanel.TabIndex = 16;
            this.ClientHelpPanel.Visible = false;
            // 
            // Account4HelpPanel
            // 
            this.Account4HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Account4HelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Account4HelpPanel.BackgroundImage")));
            this.Account4HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Account4HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Account4HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Account4HelpPanel.Name = "Account4HelpPanel";
            this.Account4HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Account4HelpPanel.TabIndex = 22;
            this.Account4HelpPanel.Visible = false;
            // 
            // Account3HelpPanel
            // 
            this.Account3HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Account3HelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Account3HelpPanel.BackgroundImage")));
            this.Account3HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Account3HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Account3HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Account3HelpPanel.Name = "Account3HelpPanel";
            this.Account3HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Account3HelpPanel.TabIndex = 21;
            this.Account3HelpPanel.Visible = false;
            // 
            // Account2HelpPanel
            // 
            this.Account2HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Account2HelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Account2HelpPanel.BackgroundImage")));
            this.Account2HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Account2HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Account2HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Account2HelpPanel.Name = "Account2HelpPanel";
            this.Account2HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Account2HelpPanel.TabIndex = 20;
            this.Account2HelpPanel.Visible = false;
            // 
            // AccountHelpPanel
            // 
            this.AccountHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.AccountHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("AccountHelpPanel.BackgroundImage")));
            this.AccountHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.AccountHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.AccountHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.AccountHelpPanel.Name = "AccountHelpPanel";
            this.AccountHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.AccountHelpPanel.TabIndex = 14;
            this.AccountHelpPanel.Visible = false;
            // 
            // Employee2HelpPanel
            // 
            this.Employee2HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Employee2HelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Employee_List_2;
            this.Employee2HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Employee2HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Employee2HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Employee2HelpPanel.Name = "Employee2HelpPanel";
            this.Employee2HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Employee2HelpPanel.TabIndex = 18;
            this.Employee2HelpPanel.Visible = false;
            // 
            // Client2HelpPanel
            // 
            this.Client2HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Client2HelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("Client2HelpPanel.BackgroundImage")));
            this.Client2HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Client2HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Client2HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Client2HelpPanel.Name = "Client2HelpPanel";
            this.Client2HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Client2HelpPanel.TabIndex = 17;
            this.Client2HelpPanel.Visible = false;
            // 
            // Email6HelpPanel
            // 
            this.Email6HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Email6HelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Email61;
            this.Email6HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Email6HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Email6HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Email6HelpPanel.Name = "Email6HelpPanel";
            this.Email6HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Email6HelpPanel.TabIndex = 20;
            this.Email6HelpPanel.Visible = false;
            // 
            // Email5HelpPanel
            // 
            this.Email5HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Email5HelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Email51;
            this.Email5HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Email5HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Email5HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Email5HelpPanel.Name = "Email5HelpPanel";
            this.Email5HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Email5HelpPanel.TabIndex = 19;
            this.Email5HelpPanel.Visible = false;
            // 
            // Email4HelpPanel
            // 
            this.Email4HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Email4HelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Email_Setup_4;
            this.Email4HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Email4HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Email4HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Email4HelpPanel.Name = "Email4HelpPanel";
            this.Email4HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Email4HelpPanel.TabIndex = 18;
            this.Email4HelpPanel.Visible = false;
            // 
            // Email3HelpPanel
            // 
            this.Email3HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Email3HelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Email31;
            this.Email3HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Email3HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Email3HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Email3HelpPanel.Name = "Email3HelpPanel";
            this.Email3HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Email3HelpPanel.TabIndex = 17;
            this.Email3HelpPanel.Visible = false;
            // 
            // Email2HelpPanel
            // 
            this.Email2HelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.Email2HelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Email21;
            this.Email2HelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.Email2HelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Email2HelpPanel.Location = new System.Drawing.Point(0, 0);
            this.Email2HelpPanel.Name = "Email2HelpPanel";
            this.Email2HelpPanel.Size = new System.Drawing.Size(896, 590);
            this.Email2HelpPanel.TabIndex = 16;
            this.Email2HelpPanel.Visible = false;
            // 
            // FeaturesHelpPanel
            // 
            this.FeaturesHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.FeaturesHelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.ConnectFeatures1;
            this.FeaturesHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.FeaturesHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FeaturesHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.FeaturesHelpPanel.Name = "FeaturesHelpPanel";
            this.FeaturesHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.FeaturesHelpPanel.TabIndex = 19;
            this.FeaturesHelpPanel.Visible = false;
            // 
            // ReportsHelpPanel
            // 
            this.ReportsHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ReportsHelpPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ReportsHelpPanel.BackgroundImage")));
            this.ReportsHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.ReportsHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ReportsHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.ReportsHelpPanel.Name = "ReportsHelpPanel";
            this.ReportsHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.ReportsHelpPanel.TabIndex = 18;
            this.ReportsHelpPanel.Visible = false;
            // 
            // EmployeeHelpPanel
            // 
            this.EmployeeHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.EmployeeHelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Employee_List_1;
            this.EmployeeHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.EmployeeHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.EmployeeHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.EmployeeHelpPanel.Name = "EmployeeHelpPanel";
            this.EmployeeHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.EmployeeHelpPanel.TabIndex = 17;
            this.EmployeeHelpPanel.Visible = false;
            // 
            // EmailHelpPanel
            // 
            this.EmailHelpPanel.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.EmailHelpPanel.BackgroundImage = global::CalneLix.Properties.Resources.Email1;
            this.EmailHelpPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.EmailHelpPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.EmailHelpPanel.Location = new System.Drawing.Point(0, 0);
            this.EmailHelpPanel.Name = "EmailHelpPanel";
            this.EmailHelpPanel.Size = new System.Drawing.Size(896, 590);
            this.EmailHelpPanel.TabIndex = 15;
            this.EmailHelpPanel.Visible = false;
            // 
            // HelpTestButton
            // 
            this.HelpTestButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("HelpTestButton.BackgroundImage")));
            this.HelpTestButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.HelpTestButton.FlatAppearance.BorderSize = 0;
            this.HelpTestButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.HelpTestButton.Location = new System.Drawing.Point(770, 9);
            this.HelpTestButton.Name = "HelpTestButton";
            this.HelpTestButton.Size = new System.Drawing.Size(23, 23);
            this.HelpTestButton.TabIndex = 1;
            this.HelpTestButton.UseVisualStyleBackColor = false;
            this.HelpTestButton.Click += new System.EventHandler(this.HelpTestButton_Click);
            // 
            // CalneLix
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ClientSize = new System.Drawing.Size(896, 631);
            this.Controls.Add(this.BillingHelpPanel);
            this.Controls.Add(this.ClientHelpPanel);
            this.Controls.Add(this.Account4HelpPanel);
            this.Controls.Add(this.Account3HelpPanel);
            this.Controls.Add(this.Account2HelpPanel);
            this.Controls.Add(this.AccountHelpPanel);
            this.Controls.Add(this.Employee2HelpPanel);
            this.Controls.Add(this.Client2HelpPanel);
            this.Controls.Add(this.Email6HelpPanel);
            this.Controls.Add(this.Email5HelpPanel);
            this.Controls.Add(this.Email4HelpPanel);
            this.Controls.Add(this.Email3HelpPanel);
            this.Controls.Add(this.Email2HelpPanel);
            this.Controls.Add(this.FeaturesHelpPanel);
            this.Controls.Add(this.ReportsHelpPanel);
            this.Controls.Add(this.EmployeeHelpPanel);
            this.Controls.Add(this.EmailHelpPanel);
            this.Controls.Add(this.BottomPanel);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(500, 50);
            this.Name = "CalneLix";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "SFP Settings";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CalneLix_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.CalneLix_KeyDown);
            this.Resize += new System.EventHandler(this.CalneLix_Resize);
            this.BottomPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel BottomPanel;
        private System.Windows.Forms.Button CloseBTN;
        private System.Windows.Forms.Panel AccountHelpPanel;
        private System.Windows.Forms.Panel EmailHelpPanel;
        private System.Windows.Forms.Button HelpTestButton;
        private System.Windows.Forms.Panel ClientHelpPanel;
        private System.Windows.Forms.Panel EmployeeHelpPanel;
        private System.Windows.Forms.Panel ReportsHelpPanel;
        private System.Windows.Forms.Panel FeaturesHelpPanel;
        private System.Windows.Forms.Panel Account2HelpPanel;
        private System.Windows.Forms.Panel Account3HelpPanel;
        private System.Windows.Forms.Panel Account4HelpPanel;
        private System.Windows.Forms.Panel Email2HelpPanel;
        private System.Windows.Forms.Panel Email3HelpPanel;
        private System.Windows.Forms.Panel Email4HelpPanel;
        private System.Windows.Forms.Panel Email5HelpPanel;
        private System.Windows.Forms.Panel Email6HelpPanel;
        private System.Windows.Forms.Panel Client2HelpPanel;
        private System.Windows.Forms.Panel Employee2HelpPanel;
        private System.Windows.Forms.Button CloseHelpButton;
        private System.Windows.Forms.Button NextHelpButton;
        private System.Windows.Forms.Panel BillingHelpPanel;
    }
}

namespace CalneLix
{
    partial class FrmAccountSetup
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        private System.Windows.Forms.Label AddLabel(string text, int y)
        {
            var label = new System.Windows.Forms.Label { Text = text, Location = new System.Drawing.Point(20, y + 3), Size = new System.Drawing.Size(220, 20) };
            this.Controls.Add(label);
            return label;
        }

        private void InitializeComponent()
        {
            this.txtFirmName = new System.Windows.Forms.TextBox();
            this.lblPortalName = new System.Windows.Forms.Label();
            this.lblAccountNumber = new System.Windows.Forms.Label();
            this.cbDisplayNameAndLogo = new System.Windows.Forms.ComboBox();
            this.cbLogoPosition = new System.Windows.Forms.ComboBox();
            this.cbClientView = new System.Windows.Forms.ComboBox();
            this.cbLinkExpiration = new System.Windows.Forms.ComboBox();
            this.cbFileExpiration = new System.Windows.Forms.ComboBox();
            this.chkShowOrganizer = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            AddLabel("Account number", 20);
            this.lblAccountNumber.Location = new System.Drawing.Point(250, 23);
            this.lblAccountNumber.Size = new System.Drawing.Size(250, 20);
            this.lblAccountNumber.Name = "lblAccountNumber";
            AddLabel("Portal name", 50);
            this.lblPortalName.Location = new System.Drawing.Point(250, 53);
            this.lblPortalName.Size = new System.Drawing.Size(250, 20);
            this.lblPortalName.Name = "lblPortalName";
            AddLabel("Firm name", 80);
            this.txtFirmName.Location = new System.Drawing.Point(250, 80);
            this.txtFirmName.Size = new System.Drawing.Size(300, 20);
            this.txtFirmName.Name = "txtFirmName";
            this.txtFirmName.Leave += new System.EventHandler(this.txtFirmName_Leave);
            System.Windows.Forms.ComboBox[] combos = { this.cbDisplayNameAndLogo, this.cbLogoPosition, this.cbClientView, this.cbLinkExpiration, this.cbFileExpiration };
            string[] names = { "cbDisplayNameAndLogo", "cbLogoPosition", "cbClientView", "cbLinkExpiration", "cbFileExpiration" };
            string[] captions = { "Show on the portal", "Logo position", "Client list shows", "Reset password links expire after", "Client files expire after" };
            for (int i = 0; i < combos.Length; i++)
            {
                AddLabel(captions[i], 110 + i * 30);
                combos[i].DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                combos[i].Location = new System.Drawing.Point(250, 110 + i * 30);
                combos[i].Size = new System.Drawing.Size(200, 21);
                combos[i].Name = names[i];
                combos[i].SelectionChangeCommitted += new System.EventHandler(this.Setting_Changed);
                this.Controls.Add(combos[i]);
            }
            this.chkShowOrganizer.Location = new System.Drawing.Point(20, 265);
            this.chkShowOrganizer.Size = new System.Drawing.Size(400, 24);
            this.chkShowOrganizer.Name = "chkShowOrganizer";
            this.chkShowOrganizer.Text = "Offer the Send Organizer e-mail";
            this.chkShowOrganizer.CheckedChanged += new System.EventHandler(this.Setting_Changed);
            this.Controls.Add(this.txtFirmName);
            this.Controls.Add(this.lblPortalName);
            this.Controls.Add(this.lblAccountNumber);
            this.Controls.Add(this.chkShowOrganizer);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(900, 600);
            this.Name = "FrmAccountSetup";
            this.Text = "Account";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.TextBox txtFirmName;
        internal System.Windows.Forms.Label lblPortalName;
        internal System.Windows.Forms.Label lblAccountNumber;
        internal System.Windows.Forms.ComboBox cbDisplayNameAndLogo;
        internal System.Windows.Forms.ComboBox cbLogoPosition;
        internal System.Windows.Forms.ComboBox cbClientView;
        internal System.Windows.Forms.ComboBox cbLinkExpiration;
        internal System.Windows.Forms.ComboBox cbFileExpiration;
        internal System.Windows.Forms.CheckBox chkShowOrganizer;
    }
}

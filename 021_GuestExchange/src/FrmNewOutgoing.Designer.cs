namespace GuestExchange
{
    partial class FrmNewOutgoing
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.lblFiles = new System.Windows.Forms.Label();
            this.lstFiles = new System.Windows.Forms.ListBox();
            this.btnAddFiles = new System.Windows.Forms.Button();
            this.btnRemoveFile = new System.Windows.Forms.Button();
            this.lblRecipientName = new System.Windows.Forms.Label();
            this.txtRecipientName = new System.Windows.Forms.TextBox();
            this.lblRecipientEmails = new System.Windows.Forms.Label();
            this.txtRecipientEmails = new System.Windows.Forms.TextBox();
            this.lblLastFour = new System.Windows.Forms.Label();
            this.txtLastFour = new System.Windows.Forms.TextBox();
            this.lblExpireIn = new System.Windows.Forms.Label();
            this.cbExpireIn = new System.Windows.Forms.ComboBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.txtMessage = new System.Windows.Forms.TextBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblFiles.Location = new System.Drawing.Point(20, 15);
            this.lblFiles.Size = new System.Drawing.Size(300, 20);
            this.lblFiles.Text = "Files to send";
            this.lstFiles.Location = new System.Drawing.Point(20, 38);
            this.lstFiles.Name = "lstFiles";
            this.lstFiles.Size = new System.Drawing.Size(420, 120);
            this.btnAddFiles.Location = new System.Drawing.Point(450, 38);
            this.btnAddFiles.Name = "btnAddFiles";
            this.btnAddFiles.Size = new System.Drawing.Size(110, 27);
            this.btnAddFiles.Text = "Add Files...";
            this.btnAddFiles.Click += new System.EventHandler(this.btnAddFiles_Click);
            this.btnRemoveFile.Location = new System.Drawing.Point(450, 71);
            this.btnRemoveFile.Name = "btnRemoveFile";
            this.btnRemoveFile.Size = new System.Drawing.Size(110, 27);
            this.btnRemoveFile.Text = "Remove";
            this.btnRemoveFile.Click += new System.EventHandler(this.btnRemoveFile_Click);
            this.lblRecipientName.Location = new System.Drawing.Point(20, 172);
            this.lblRecipientName.Size = new System.Drawing.Size(140, 20);
            this.lblRecipientName.Text = "Recipient name";
            this.txtRecipientName.Location = new System.Drawing.Point(170, 170);
            this.txtRecipientName.Name = "txtRecipientName";
            this.txtRecipientName.Size = new System.Drawing.Size(270, 20);
            this.lblRecipientEmails.Location = new System.Drawing.Point(20, 200);
            this.lblRecipientEmails.Size = new System.Drawing.Size(140, 20);
            this.lblRecipientEmails.Text = "E-mail address(es)";
            this.txtRecipientEmails.Location = new System.Drawing.Point(170, 198);
            this.txtRecipientEmails.Name = "txtRecipientEmails";
            this.txtRecipientEmails.Size = new System.Drawing.Size(270, 20);
            this.lblLastFour.Location = new System.Drawing.Point(20, 228);
            this.lblLastFour.Size = new System.Drawing.Size(140, 20);
            this.lblLastFour.Text = "Last four of ID";
            this.txtLastFour.Location = new System.Drawing.Point(170, 226);
            this.txtLastFour.MaxLength = 4;
            this.txtLastFour.Name = "txtLastFour";
            this.txtLastFour.Size = new System.Drawing.Size(60, 20);
            this.lblExpireIn.Location = new System.Drawing.Point(20, 256);
            this.lblExpireIn.Size = new System.Drawing.Size(140, 20);
            this.lblExpireIn.Text = "Files expire in";
            this.cbExpireIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbExpireIn.Location = new System.Drawing.Point(170, 254);
            this.cbExpireIn.Name = "cbExpireIn";
            this.cbExpireIn.Size = new System.Drawing.Size(120, 21);
            this.lblMessage.Location = new System.Drawing.Point(20, 286);
            this.lblMessage.Size = new System.Drawing.Size(140, 20);
            this.lblMessage.Text = "Message";
            this.txtMessage.Location = new System.Drawing.Point(170, 284);
            this.txtMessage.Multiline = true;
            this.txtMessage.Name = "txtMessage";
            this.txtMessage.Size = new System.Drawing.Size(390, 90);
            this.btnSend.Location = new System.Drawing.Point(450, 385);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(110, 30);
            this.btnSend.Text = "Send";
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(900, 600);
            this.Controls.AddRange(new System.Windows.Forms.Control[] { this.lblFiles, this.lstFiles, this.btnAddFiles, this.btnRemoveFile,
                this.lblRecipientName, this.txtRecipientName, this.lblRecipientEmails, this.txtRecipientEmails, this.lblLastFour, this.txtLastFour,
                this.lblExpireIn, this.cbExpireIn, this.lblMessage, this.txtMessage, this.btnSend });
            this.Name = "FrmNewOutgoing";
            this.Text = "New Outgoing";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label lblFiles;
        private System.Windows.Forms.ListBox lstFiles;
        private System.Windows.Forms.Button btnAddFiles;
        private System.Windows.Forms.Button btnRemoveFile;
        private System.Windows.Forms.Label lblRecipientName;
        internal System.Windows.Forms.TextBox txtRecipientName;
        private System.Windows.Forms.Label lblRecipientEmails;
        internal System.Windows.Forms.TextBox txtRecipientEmails;
        private System.Windows.Forms.Label lblLastFour;
        internal System.Windows.Forms.TextBox txtLastFour;
        private System.Windows.Forms.Label lblExpireIn;
        internal System.Windows.Forms.ComboBox cbExpireIn;
        private System.Windows.Forms.Label lblMessage;
        internal System.Windows.Forms.TextBox txtMessage;
        private System.Windows.Forms.Button btnSend;
    }
}

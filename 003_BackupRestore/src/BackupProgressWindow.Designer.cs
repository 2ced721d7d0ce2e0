namespace BackupRestore
{
    partial class BackupProgressWindow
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
            this.outputToLabel = new System.Windows.Forms.Label();
            this.mainStatusLabel = new System.Windows.Forms.Label();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.currentProgressText = new System.Windows.Forms.Label();
            this.uploadErrorDetailsLabel = new System.Windows.Forms.Label();
            this.fsOutputText = new System.Windows.Forms.TextBox();
            this.secureFileProLabel = new System.Windows.Forms.Label();
            this.cancelCloseButton = new System.Windows.Forms.Button();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // outputToLabel
            // 
            this.outputToLabel.AutoSize = true;
            this.outputToLabel.Location = new System.Drawing.Point(20, 103);
            this.outputToLabel.Margin = new System.Windows.Forms.Padding(20, 10, 20, 3);
            this.outputToLabel.Name = "outputToLabel";
            this.outputToLabel.Size = new System.Drawing.Size(93, 13);
            this.outputToLabel.TabIndex = 4;
            this.outputToLabel.Text = "Output backup to:";
            // 
            // mainStatusLabel
            // 
            this.mainStatusLabel.AutoSize = true;
            this.mainStatusLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.mainStatusLabel.Location = new System.Drawing.Point(3, 10);
            this.mainStatusLabel.Margin = new System.Windows.Forms.Padding(3, 10, 3, 3);
            this.mainStatusLabel.Name = "mainStatusLabel";
            this.mainStatusLabel.Size = new System.Drawing.Size(361, 13);
            this.mainStatusLabel.TabIndex = 0;
            this.mainStatusLabel.Text = "Backup in Progress...";
            this.mainStatusLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.AutoSize = true;
            this.flowLayoutPanel1.Controls.Add(this.mainStatusLabel);
            this.flowLayoutPanel1.Controls.Add(this.progressBar);
            this.flowLayoutPanel1.Controls.Add(this.currentProgressText);
            this.flowLayoutPanel1.Controls.Add(this.uploadErrorDetailsLabel);
            this.flowLayoutPanel1.Controls.Add(this.outputToLabel);
            this.flowLayoutPanel1.Controls.Add(this.fsOutputText);
            this.flowLayoutPanel1.Controls.Add(this.secureFileProLabel);
            this.flowLayoutPanel1.Controls.Add(this.cancelCloseButton);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(367, 204);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // progressBar
            // 
            this.progressBar.Location = new System.Drawing.Point(20, 29);
            this.progressBar.Margin = new System.Windows.Forms.Padding(20, 3, 20, 3);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(327, 23);
            this.progressBar.TabIndex = 1;
            // 
            // currentProgressText
            // 
            this.currentProgressText.AutoEllipsis = true;
            this.currentProgressText.Dock = System.Windows.Forms.DockStyle.Fill;
            this.currentProgressText.Location = new System.Drawing.Point(20, 58);
            this.currentProgressText.Margin = new System.Windows.Forms.Padding(20, 3, 20, 3);
            this.currentProgressText.Name = "currentProgressText";
            this.currentProgressText.Size = new System.Drawing.Size(327, 13);
            this.currentProgressText.TabIndex = 2;
            this.currentProgressText.Text = "Initializing...";
            // 
            // uploadErrorDetailsLabel
            // 
            this.uploadErrorDetailsLabel.AutoSize = true;
            this.uploadErrorDetailsLabel.Location = new System.Drawing.Point(20, 77);
            this.uploadErrorDetailsLabel.Margin = new System.Windows.Forms.Padding(20, 3, 20, 3);
            this.uploadErrorDetailsLabel.Name = "uploadErrorDetailsLabel";
            this.uploadErrorDetailsLabel.Size = new System.Drawing.Size(35, 13);
            this.uploadErrorDetailsLabel.TabIndex = 7;
            this.uploadErrorDetailsLabel.Text = "label1";
            this.uploadErrorDetailsLabel.Visible = false;
            // 
            // fsOutputText
            // 
            this.fsOutputText.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.fsOutputText.Location = new System.Drawing.Point(40, 122);
            this.fsOutputText.Margin = new System.Windows.Forms.Padding(40, 3, 20, 3);
            this.fsOutputText.Multiline = true;
            this.fsOutputText.Name = "fsOutputText";
            this.fsOutputText.ReadOnly = true;
            this.fsOutputText.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal;
            this.fsOutputText.Size = new System.Drawing.Size(290, 42);
            this.fsOutputText.TabIndex = 5;
            this.fsOutputText.WordWrap = false;
            // 
            // secureFileProLabel
            // 
            this.secureFileProLabel.AutoSize = true;
            this.secureFileProLabel.Location = new System.Drawing.Point(40, 170);
            this.secureFileProLabel.Margin = new System.Windows.Forms.Padding(40, 3, 20, 3);
            this.secureFileProLabel.Name = "secureFileProLabel";
            this.secureFileProLabel.Size = new System.Drawing.Size(79, 13);
            this.secureFileProLabel.TabIndex = 6;
            this.secureFileProLabel.Text = "Secure File Pro";
            // 
            // cancelCloseButton
            // 
            this.cancelCloseButton.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.cancelCloseButton.Location = new System.Drawing.Point(370, 3);
            this.cancelCloseButton.Name = "cancelCloseButton";
            this.cancelCloseButton.Size = new System.Drawing.Size(75, 23);
            this.cancelCloseButton.TabIndex = 3;
            this.cancelCloseButton.Text = "&Cancel";
            this.cancelCloseButton.UseVisualStyleBackColor = true;
            this.cancelCloseButton.Click += new System.EventHandler(this.cancelCloseButton_Click);
            // 
            // BackupProgressWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(367, 204);
            this.Controls.Add(this.flowLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BackupProgressWindow";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Backup Progress";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.BackupProgressWindow_FormClosing);
            this.Load += new System.EventHandler(this.BackupProgressWindow_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.BackupProgressWindow_KeyUp);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Label currentProgressText;
        private System.Windows.Forms.Button cancelCloseButton;
        private System.Windows.Forms.TextBox fsOutputText;
        private System.Windows.Forms.Label secureFileProLabel;
        private System.Windows.Forms.Label mainStatusLabel;
        private System.Windows.Forms.Label outputToLabel;
        private System.Windows.Forms.Label uploadErrorDetailsLabel;
    }
}

/*
 * Shows a dockable panel (a DockPanel Suite DockContent) with a centred banner image above one
 * link label that opens a web page through the shell. The constructor must call
 * InitializeComponent first, because it then attaches a Link to the label that the designer code
 * creates.
 */
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    public class SFPSignUp : DockContent
    {
        private System.ComponentModel.IContainer components = null;

        public SFPSignUp()
        {
            InitializeComponent();

            LinkLabel.Link link = new LinkLabel.Link();
            link.LinkData = "https://www.vendorsite.example/products/securefilepro/";
            LinkLabelSFPSignup.Links.Add(link);

        }

        private void LinkLabelSFPSignup_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The handler does not read the clicked link's LinkData, so this address and the one
            // set in the constructor must be changed together.
            System.Diagnostics.Process.Start("https://www.vendorsite.example/products/securefilepro/");
        }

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
            this.PanelSFPSignUp = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.MessagesLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.LinkLabelSFPSignup = new System.Windows.Forms.LinkLabel();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel.SuspendLayout();
            this.MessagesLayoutPanel.SuspendLayout();
            this.MessagesPadding.SuspendLayout();
            this.SuspendLayout();
            // 
            // PanelSFPSignUp
            // 
            this.PanelSFPSignUp.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.PanelSFPSignUp.BackgroundImage = global::LanraFen.Properties.Resources.sfpSignupnew;
            this.PanelSFPSignUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.MessagesLayoutPanel.SetColumnSpan(this.PanelSFPSignUp, 2);
            this.PanelSFPSignUp.Location = new System.Drawing.Point(171, 3);
            this.PanelSFPSignUp.Name = "PanelSFPSignUp";
            this.PanelSFPSignUp.Size = new System.Drawing.Size(800, 180);
            this.PanelSFPSignUp.TabIndex = 0;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.MessagesPanel.Controls.Add(this.MessagesLayoutPanel);
            this.MessagesPanel.Location = new System.Drawing.Point(12, 14);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(1142, 538);
            this.MessagesPanel.TabIndex = 0;
            // 
            // MessagesLayoutPanel
            // 
            this.MessagesLayoutPanel.AutoScroll = true;
            this.MessagesLayoutPanel.AutoSize = true;
            this.MessagesLayoutPanel.BackColor = System.Drawing.SystemColors.Window;
            this.MessagesLayoutPanel.ColumnCount = 2;
            this.MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.MessagesLayoutPanel.Controls.Add(this.LinkLabelSFPSignup, 0, 1);
            this.MessagesLayoutPanel.Controls.Add(this.PanelSFPSignUp, 0, 0);
            this.MessagesLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.MessagesLayoutPanel.Name = "MessagesLayoutPanel";
            this.MessagesLayoutPanel.RowCount = 1;
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.MessagesLayoutPanel.Size = new System.Drawing.Size(1142, 538);
            this.MessagesLayoutPanel.TabIndex = 1;
            // 
            // LinkLabelSFPSignup
            // 
            this.LinkLabelSFPSignup.ActiveLinkColor = System.Drawing.Color.DodgerBlue;
            this.MessagesLayoutPanel.SetColumnSpan(this.LinkLabelSFPSignup, 2);
            this.LinkLabelSFPSignup.Dock = System.Windows.Forms.DockStyle.Top;
            this.LinkLabelSFPSignup.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LinkLabelSFPSignup.Location = new System.Drawing.Point(3, 186);
            this.LinkLabelSFPSignup.Name = "LinkLabelSFPSignup";
            this.LinkLabelSFPSignup.Size = new System.Drawing.Size(1136, 33);
            this.LinkLabelSFPSignup.TabIndex = 1;
            this.LinkLabelSFPSignup.TabStop = true;
            this.LinkLabelSFPSignup.Text = "Click here to learn more and start your FREE trial of Secure File Pro!";
            this.LinkLabelSFPSignup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.LinkLabelSFPSignup.VisitedLinkColor = System.Drawing.Color.Red;
            this.LinkLabelSFPSignup.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkLabelSFPSignup_LinkClicked);
            // 
            // MessagesPadding
            // 
            this.MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPadding.Controls.Add(this.MessagesPanel);
            this.MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MessagesPadding.Location = new System.Drawing.Point(0, 0);
            this.MessagesPadding.Margin = new System.Windows.Forms.Padding(50);
            this.MessagesPadding.Name = "MessagesPadding";
            this.MessagesPadding.Padding = new System.Windows.Forms.Padding(20);
            this.MessagesPadding.Size = new System.Drawing.Size(1162, 565);
            this.MessagesPadding.TabIndex = 10;
            // 
            // SFPSignUp
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1162, 565);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "SFPSignUp";
            this.Text = "SFPSignUp";
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.MessagesLayoutPanel.ResumeLayout(false);
            this.MessagesPadding.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// These are internal, so other classes in the assembly can reach the banner panel and link
        /// label.
        /// </summary>
        internal Panel PanelSFPSignUp;
        private TableLayoutPanel MessagesLayoutPanel;
        internal LinkLabel LinkLabelSFPSignup;
        private Panel MessagesPanel;
        private Panel MessagesPadding;

        #endregion
    }
}

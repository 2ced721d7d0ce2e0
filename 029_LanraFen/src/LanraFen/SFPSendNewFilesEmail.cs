/*
 * Lets the user add an optional message and send the "you have files" email for one client folder
 * through ApiOperations. It then clears the displayed client name and reconnects to that folder.
 * The folder comes from the constructor or from the ShowDialog overload, and one of them has to
 * set it before Send is clicked. Cancel does the same reset and reconnect without sending
 * anything.
 */
using ApiServices;
using Microsoft.VisualBasic;
using ObroLin;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using static LanraFen.ApplicationState;

namespace LanraFen
{
    public class SFPSendNewFilesEmail : DockContent
    {

        #region  Constructors

        public SFPSendNewFilesEmail()
        {
            InitializeComponent();
        }

        public SFPSendNewFilesEmail(string clientFolder, bool bfromclient = false)
        {
            InitializeComponent();
            bFromClient = bfromclient;
            ClientPortalName = clientFolder;
        }

        #endregion Constructors

        #region  Public Methods

        /// <summary>
        /// Stores the folder and flag before showing the form modally, so btnOk and Cancel use
        /// them; the call returns once the form closes.
        /// </summary>
        public DialogResult ShowDialog(string clientFolder, bool bfromclient = false)
        {
            bFromClient = bfromclient;
            ClientPortalName = clientFolder;
            return base.ShowDialog();
        }

        #endregion Public Methods

        #region  Private Methods
        bool bFromClient = false;
        string ClientPortalName;

        private void btnOk_Click(System.Object sender, System.EventArgs e)
        {
            // Prepares the base API call from the main form's connection and user token before
            // SendNewFilesEmail runs.
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            string portalName = ClientPortalName;
            // Only surrounding whitespace is removed, and an empty box still sends an empty string
            // as the message.
            string message = txtMessage.Text.Trim();
            // The email goes to this form's folder, the same one the reconnect below uses.
            string result = ApiOperations.SendNewFilesEmail(portalName, message);
            // The form closes before the client name is cleared and ConnectSet runs, so the
            // reconnect happens with this dialog already gone.
            this.Close();
            frmLanraFen.oConnect.MainForm.SetClientName("");
            frmLanraFen.oConnect.ConnectSet(ClientPortalName, frmLanraFen, frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
            // Posts a "showclient" notice tagged with this form's name after the reconnect.
            DLLTalk.Trigger("SFPSendNewFilesEmail", "showclient", "");
        }

        /// <summary>
        /// Does the same clear and reconnect as after sending, so the main form returns to the
        /// folder whether or not an email went out.
        /// </summary>
        private void ButtonCancel_Click(System.Object sender, System.EventArgs e)
        {
            frmLanraFen.oConnect.MainForm.SetClientName("");
            frmLanraFen.oConnect.ConnectSet(ClientPortalName, frmLanraFen, frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
            this.Close();
        }

        #endregion Private Methods
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel MessagesLayoutPanel;
        internal System.Windows.Forms.Panel Panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button ButtonCancel;
        private System.Windows.Forms.Button btnOk;
        internal System.Windows.Forms.Label Label9;
        private System.Windows.Forms.Button Button1;
        private System.Windows.Forms.Label MessageLabel;
        /// <summary>
        /// Multiline box limited to 1000 characters; its trimmed text becomes the email message.
        /// </summary>
        private System.Windows.Forms.TextBox txtMessage;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            MessagesPadding = new System.Windows.Forms.Panel();
            MessagesPanel = new System.Windows.Forms.Panel();
            MessagesLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            Panel1 = new System.Windows.Forms.Panel();
            panel2 = new System.Windows.Forms.Panel();
            txtMessage = new System.Windows.Forms.TextBox();
            ButtonCancel = new System.Windows.Forms.Button();
            btnOk = new System.Windows.Forms.Button();
            Label9 = new System.Windows.Forms.Label();
            Button1 = new System.Windows.Forms.Button();
            MessageLabel = new System.Windows.Forms.Label();
            MessagesPadding.SuspendLayout();
            MessagesPanel.SuspendLayout();
            MessagesLayoutPanel.SuspendLayout();
            Panel1.SuspendLayout();
            panel2.SuspendLayout();
            SuspendLayout();
            // 
            // MessagesPadding
            // 
            MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            MessagesPadding.Controls.Add(MessagesPanel);
            MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            MessagesPadding.Location = new System.Drawing.Point(0, 0);
            MessagesPadding.Margin = new System.Windows.Forms.Padding(50);
            MessagesPadding.Name = "MessagesPadding";
            MessagesPadding.Padding = new System.Windows.Forms.Padding(20);
            MessagesPadding.Size = new System.Drawing.Size(485, 414);
            MessagesPadding.TabIndex = 13;
            // 
            // MessagesPanel
            // 
            MessagesPanel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            MessagesPanel.AutoScroll = true;
            MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            MessagesPanel.Controls.Add(MessagesLayoutPanel);
            MessagesPanel.Location = new System.Drawing.Point(12, 14);
            MessagesPanel.Name = "MessagesPanel";
            MessagesPanel.Size = new System.Drawing.Size(465, 387);
            MessagesPanel.TabIndex = 0;
            // 
            // MessagesLayoutPanel
            // 
            MessagesLayoutPanel.AutoSize = true;
            MessagesLayoutPanel.ColumnCount = 2;
            MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            MessagesLayoutPanel.Controls.Add(Panel1, 0, 0);
            MessagesLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top;
            MessagesLayoutPanel.Location = new System.Drawing.Point(0, 0);
            MessagesLayoutPanel.Name = "MessagesLayoutPanel";
            MessagesLayoutPanel.RowCount = 1;
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 328.0F));
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 328.0F));
            MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 328.0F));
            MessagesLayoutPanel.Size = new System.Drawing.Size(465, 328);
            MessagesLayoutPanel.TabIndex = 0;
            // 
            // Panel1
            // 
            Panel1.Anchor = System.Windows.Forms.AnchorStyles.None;
            Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            MessagesLayoutPanel.SetColumnSpan(Panel1, 2);
            Panel1.Controls.Add(panel2);
            Panel1.Controls.Add(Button1);
            Panel1.Controls.Add(MessageLabel);
            Panel1.Location = new System.Drawing.Point(3, 3);
            Panel1.Name = "Panel1";
            Panel1.Size = new System.Drawing.Size(459, 322);
            Panel1.TabIndex = 0;
            // 
            // panel2
            // 
            panel2.AutoScroll = true;
            panel2.Controls.Add(txtMessage);
            panel2.Controls.Add(ButtonCancel);
            panel2.Controls.Add(btnOk);
            panel2.Controls.Add(Label9);
            panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            panel2.Location = new System.Drawing.Point(0, 38);
            panel2.Name = "panel2";
            panel2.Size = new System.Drawing.Size(457, 282);
            panel2.TabIndex = 27;
            // 
            // txtMessage
            // 
            txtMessage.Location = new System.Drawing.Point(17, 40);
            txtMessage.MaxLength = 1000;
            txtMessage.Multiline = true;
            txtMessage.Name = "txtMessage";
            txtMessage.Size = new System.Drawing.Size(418, 199);
            txtMessage.TabIndex = 11;
            // 
            // ButtonCancel
            // 
            ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            ButtonCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            ButtonCancel.Location = new System.Drawing.Point(333, 249);
            ButtonCancel.Name = "ButtonCancel";
            ButtonCancel.Size = new System.Drawing.Size(101, 28);
            ButtonCancel.TabIndex = 7;
            ButtonCancel.Text = "Ca&ncel";
            ButtonCancel.UseVisualStyleBackColor = false;
            ButtonCancel.Click += ButtonCancel_Click;
            // 
            // btnOk
            // 
            btnOk.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            btnOk.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            btnOk.Location = new System.Drawing.Point(224, 249);
            btnOk.Name = "btnOk";
            btnOk.Size = new System.Drawing.Size(101, 28);
            btnOk.TabIndex = 6;
            btnOk.Text = "&Send Email";
            btnOk.UseVisualStyleBackColor = false;
            btnOk.Click += btnOk_Click;
            // 
            // Label9
            // 
            Label9.AutoSize = true;
            Label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            Label9.Location = new System.Drawing.Point(33, 11);
            Label9.Name = "Label9";
            Label9.Size = new System.Drawing.Size(188, 17);
            Label9.TabIndex = 10;
            Label9.Text = "Additional message to client:";
            // 
            // Button1
            // 
            Button1.BackColor = System.Drawing.SystemColors.Highlight;
            Button1.Enabled = false;
            Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            Button1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            Button1.ForeColor = Color.White;
            Button1.Location = new System.Drawing.Point(14, 328);
            Button1.Name = "Button1";
            Button1.Size = new System.Drawing.Size(198, 26);
            Button1.TabIndex = 8;
            Button1.Text = "Select Client from SFP list";
            Button1.UseVisualStyleBackColor = false;
            Button1.Visible = false;
            // 
            // MessageLabel
            // 
            MessageLabel.Dock = System.Windows.Forms.DockStyle.Top;
            MessageLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            MessageLabel.Location = new System.Drawing.Point(0, 0);
            MessageLabel.Name = "MessageLabel";
            MessageLabel.Size = new System.Drawing.Size(457, 38);
            MessageLabel.TabIndex = 20;
            MessageLabel.Text = "Use this option to send/resend your client the \"You have files\" notification email.";
            MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // SFPSendNewFilesEmail
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(485, 414);
            Controls.Add(MessagesPadding);
            Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            Name = "SFPSendNewFilesEmail";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Send 'You have files' Email";
            MessagesPadding.ResumeLayout(false);
            MessagesPanel.ResumeLayout(false);
            MessagesPanel.PerformLayout();
            MessagesLayoutPanel.ResumeLayout(false);
            Panel1.ResumeLayout(false);
            panel2.ResumeLayout(false);
            panel2.PerformLayout();
            ResumeLayout(false);
        }
    }
}

/*
 * Shows a modal error with its message and exit code; Execute creates, shows and disposes it in
 * one call. The code line shows the enum's number followed by its name in parentheses. Enter and
 * Escape both press OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SFP
{
    /// <summary>
    /// The error dialog of the batch: the message and the exit code the program ends with.
    /// </summary>
    public class PortalError : Form
    {
        private Label lblMessage;
        private Label lblCode;
        private Button btnOK;

        public PortalError(string message, ExitCode code)
        {
            InitializeComponent();
            lblMessage.Text = message;
            lblCode.Text = "Error code " + ((int)code).ToString() + " (" + code.ToString() + ")";
        }

        public static void Execute(string message, ExitCode code)
        {
            using (PortalError portalError = new PortalError(message, code))
            {
                portalError.ShowDialog();
            }
        }

        private void InitializeComponent()
        {
            this.lblMessage = new Label();
            this.lblCode = new Label();
            this.btnOK = new Button();
            this.SuspendLayout();
            this.lblMessage.Location = new Point(12, 12);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new Size(330, 60);
            this.lblCode.Location = new Point(12, 76);
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new Size(330, 18);
            this.btnOK.DialogResult = DialogResult.OK;
            this.btnOK.Location = new Point(139, 100);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.Text = "OK";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnOK;
            this.ClientSize = new Size(354, 135);
            this.Controls.AddRange(new Control[] { lblMessage, lblCode, btnOK });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PortalError";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "SecureFilePro Error";
            this.ResumeLayout(false);
        }
    }
}

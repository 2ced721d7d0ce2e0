/*
 * Collects an SFP user name and password and signs in with them for the tax program user given at
 * construction. OK closes the dialog only after a successful sign-in; otherwise the dialog stays
 * open with a message. Cancel closes it with AuthenticatedUser still null, and
 * Program.AuthenticateSFPUser passes that null on to its caller.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using BackupRestore.SFP;

namespace BackupRestore
{
    /// <summary>
    /// Asks for the SFP user name and password of the tax program user and signs in with them.
    /// AuthenticatedUser is the signed-in user, or null when the window was closed without one.
    /// </summary>
    public class SFPCredentialsWindow : Form
    {
        /// <summary>
        /// Passed to the sign-in unchanged; it is PassedInTaxUserName, which can be null.
        /// </summary>
        private readonly string TaxUserName;
        private readonly TextBox userText = new TextBox { Width = 220 };
        private readonly TextBox passwordText = new TextBox { Width = 220, UseSystemPasswordChar = true };
        private readonly Label messageLabel = new Label { AutoSize = true, ForeColor = Color.DarkRed };

        public UserAuthentication AuthenticatedUser { get; private set; }

        public SFPCredentialsWindow(string taxUserName)
        {
            TaxUserName = taxUserName;
            Text = "SFP Credentials";
            Icon = Properties.Resources.Belritec_Backup;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            // OK has no DialogResult, so a click does not close the dialog; okButton_Click sets
            // the result only when the sign-in succeeds.
            var okButton = new Button { Text = "OK" };
            var cancelButton = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            okButton.Click += okButton_Click;
            var layout = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(10) };
            layout.Controls.Add(new Label { Text = "SFP user name:", AutoSize = true }, 0, 0);
            layout.Controls.Add(userText, 1, 0);
            layout.Controls.Add(new Label { Text = "Password:", AutoSize = true }, 0, 1);
            layout.Controls.Add(passwordText, 1, 1);
            layout.Controls.Add(messageLabel, 0, 2);
            layout.SetColumnSpan(messageLabel, 2);
            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Fill };
            buttons.Controls.Add(cancelButton);
            buttons.Controls.Add(okButton);
            layout.Controls.Add(buttons, 0, 3);
            layout.SetColumnSpan(buttons, 2);
            Controls.Add(layout);
            AcceptButton = okButton;
            CancelButton = cancelButton;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            try
            {
                // An exception is written to the error log and treated like rejected credentials.
                // AuthenticatedUser stays null because any earlier attempt also failed.
                AuthenticatedUser = UserAuthentication.AuthenticateUser(TaxUserName, SFPAccountNumberWrapper.AccountNumber, userText.Text, passwordText.Text);
            }
            catch (Exception ex)
            {
                CommonOperations.RecordBackupError(false, ex);
            }
            if (AuthenticatedUser == null)
            {
                // The entered name and password are kept so the user can correct them and press OK
                // again.
                messageLabel.Text = "The SFP user name or password is not valid.";
                return;
            }
            DialogResult = DialogResult.OK;
        }
    }
}

/*
 * Builds a fixed-size modal dialog from a title, a message and a URL used as the link text; only
 * the static Show creates one, and disposes it after ShowDialog returns. Clicking the link passes
 * that text to Process.Start.
 */
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace LanraFen.SupportingForms
{
    /// <summary>
    /// A message box whose text ends with a link the user can open (for example the e-Pay sign-up
    /// page).
    /// </summary>
    public class ActionMessageBox : Form
    {
        private Label labelMessage;
        private LinkLabel linkLabelAction;
        private Button buttonOk;

        private ActionMessageBox(string title, string message, string url)
        {
            InitializeComponent();
            Text = title;
            labelMessage.Text = message;
            linkLabelAction.Text = url;
        }

        /// <summary>Shows the message and link modally; returns OK when closed.</summary>
        public static DialogResult Show(string title, string message, string url, IWin32Window owner)
        {
            using (ActionMessageBox box = new ActionMessageBox(title, message, url))
            {
                // A null owner uses the parameterless ShowDialog; the dialog closes with OK
                // through the button's DialogResult.
                return owner == null ? box.ShowDialog() : box.ShowDialog(owner);
            }
        }

        private void linkLabelAction_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The displayed text is also the target, so the caption and the opened address are the
            // same string.
            Process.Start(linkLabelAction.Text);
        }

        private void InitializeComponent()
        {
            labelMessage = new Label { Name = "labelMessage", Location = new Point(12, 12), Size = new Size(420, 90) };
            linkLabelAction = new LinkLabel { Name = "linkLabelAction", AutoSize = true, Location = new Point(12, 106) };
            linkLabelAction.LinkClicked += linkLabelAction_LinkClicked;
            buttonOk = new Button { Name = "buttonOk", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(357, 134), Width = 75 };
            Controls.AddRange(new Control[] { labelMessage, linkLabelAction, buttonOk });
            AcceptButton = buttonOk;
            ClientSize = new Size(444, 170);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}

/*
 * Collects the portal name, first and last name, last four ID digits and e-mail, checks them in
 * order and passes them to oConnect.CreatePortal. The portal name starts as the client folder name
 * given to the constructor and can be edited. Each failed check shows a message box and returns
 * null before any API call, so only the first problem found is reported.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// Creates a portal for the selected client folder: the portal takes the folder's name, and
    /// the client gets the new-account e-mail.
    /// </summary>
    public class SFPCreateClient : DockContent
    {
        private readonly string cFolder;
        private Label labelPortal, labelFirst, labelLast, labelLast4, labelEmail;
        private TextBox textBoxPortal, textBoxFirst, textBoxLast, textBoxLast4, textBoxEmail;
        private Button buttonCreate, buttonCancel;

        public SFPCreateClient(string clientFolder)
        {
            InitializeComponent();
            // cFolder keeps the folder name even when the portal name box is changed.
            cFolder = clientFolder;
            textBoxPortal.Text = clientFolder;
        }

        /// <summary>Creates the portal; the created record, or null when a field is missing.</summary>
        public CreateClientPortalModel CreatePortal()
        {
            // A blank name, or one for which FilePathHasInvalidChars returns more than zero, is
            // refused.
            if (string.IsNullOrWhiteSpace(textBoxPortal.Text) || ApplicationState.FilePathHasInvalidChars(textBoxPortal.Text) > 0)
            {
                MessageBox.Show("Enter a portal name without any of the following characters: \\ / : * ? \" < > |", "Create Client", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return null;
            }
            // Needs exactly four characters that IsNumeric accepts; the box's MaxLength of 4
            // already stops a fifth from being typed.
            if (string.IsNullOrWhiteSpace(textBoxLast4.Text) || textBoxLast4.Text.Length != 4 || !textBoxLast4.Text.IsNumeric())
            {
                MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return null;
            }
            // Only the e-mail's presence is checked here; first and last name may be left empty.
            if (string.IsNullOrWhiteSpace(textBoxEmail.Text))
            {
                MessageBox.Show("Contact email is required", "Invalid Email", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return null;
            }
            Connect oConnect = ApplicationState.frmLanraFen.oConnect;
            // Names and e-mail are trimmed and the ID digits passed as typed, while FormUserName
            // gets the untrimmed first and last name.
            return oConnect.CreatePortal(textBoxPortal.Text.Trim(), textBoxFirst.Text.Trim(), textBoxLast.Text.Trim(), textBoxLast4.Text, textBoxEmail.Text.Trim(),
                Connect.FormUserName(textBoxFirst.Text, textBoxLast.Text), "", ApiOperations.EmailLinkType.NewAccount);
        }

        private void buttonCreate_Click(object sender, EventArgs e)
        {
            CreatePortal();
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.oConnect.ShowSFPClientNotFound();
        }

        private void InitializeComponent()
        {
            Label MakeLabel(string text, int y) => new Label { Text = text, AutoSize = true, Location = new Point(40, y + 3) };
            TextBox MakeBox(string name, int y) => new TextBox { Name = name, Location = new Point(170, y), Width = 260 };
            labelPortal = MakeLabel("Portal name", 30); textBoxPortal = MakeBox("textBoxPortal", 30);
            labelFirst = MakeLabel("First name", 62); textBoxFirst = MakeBox("textBoxFirst", 62);
            labelLast = MakeLabel("Last name", 94); textBoxLast = MakeBox("textBoxLast", 94);
            labelLast4 = MakeLabel("Last 4 of ID", 126); textBoxLast4 = MakeBox("textBoxLast4", 126);
            textBoxLast4.MaxLength = 4;
            labelEmail = MakeLabel("Email", 158); textBoxEmail = MakeBox("textBoxEmail", 158);
            buttonCreate = new Button { Name = "buttonCreate", Text = "Create", Location = new Point(274, 196), Width = 75 };
            buttonCreate.Click += buttonCreate_Click;
            buttonCancel = new Button { Name = "buttonCancel", Text = "Cancel", Location = new Point(355, 196), Width = 75 };
            buttonCancel.Click += buttonCancel_Click;
            Controls.AddRange(new Control[] { labelPortal, textBoxPortal, labelFirst, textBoxFirst, labelLast, textBoxLast, labelLast4, textBoxLast4, labelEmail, textBoxEmail, buttonCreate, buttonCancel });
            BackColor = SystemColors.ControlLightLight;
            ClientSize = new Size(900, 500);
            Name = "SFPCreateClient";
            Text = "Secure File Pro";
        }
    }
}

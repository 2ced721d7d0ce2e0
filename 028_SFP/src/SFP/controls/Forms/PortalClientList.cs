/*
 * Lets the user pick a portal client for a set of files, ask for a new one, or cancel. After the
 * dialog closes, the caller reads _pClient and _exit. A client with Success means use that client,
 * null with Success means create one, and UserCancelled means stop.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace SFP.controls.Forms
{
    /// <summary>
    /// Picks a portal client from the firm's client list. _pClient is the client picked, or null
    /// when the user asks for a new client portal; Cancel sets _exit to UserCancelled.
    /// </summary>
    public class PortalClientList : Form
    {
        public ExitCode _exit = ExitCode.Success;
        public PortalClient _pClient = null;

        private Label lblPrompt;
        private ListBox lstClients;
        private Button btnSelect;
        private Button btnNew;
        private Button btnCancel;

        /// <param name="clientFound">True when a portal client was already found for this client,
        /// so the user is choosing a different one.</param>
        public PortalClientList(bool clientFound)
        {
            InitializeComponent();
            lblPrompt.Text = clientFound ? "Select a different SFP client for these files:" : "No SFP client was found. Select one, or create a new one:";
            lstClients.DisplayMember = "portalName";
            // A null client list shows an empty box. Clients are sorted by portalName, which is
            // also the text each row shows.
            lstClients.Items.AddRange((CurrentPortalData.Instance.clientList ?? new System.Collections.Generic.List<PortalClient>())
                .OrderBy(c => c.portalName).ToArray());
            // The first row is preselected so Select works without a click; with an empty list
            // nothing is selected.
            if (lstClients.Items.Count > 0)
                lstClients.SelectedIndex = 0;
        }

        private void btnSelect_Click(object sender, EventArgs e)
        {
            // With no row selected, Select does nothing and the dialog stays open.
            _pClient = lstClients.SelectedItem as PortalClient;
            if (_pClient == null)
                return;
            _exit = ExitCode.Success;
            Close();
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            // Clearing the client together with Success asks the caller to create a new client
            // portal.
            _pClient = null;
            _exit = ExitCode.Success;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            _pClient = null;
            _exit = ExitCode.UserCancelled;
            Close();
        }

        private void InitializeComponent()
        {
            this.lblPrompt = new Label();
            this.lstClients = new ListBox();
            this.btnSelect = new Button();
            this.btnNew = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblPrompt.Location = new Point(12, 9);
            this.lblPrompt.Size = new Size(360, 20);
            this.lstClients.Location = new Point(12, 32);
            this.lstClients.Name = "lstClients";
            this.lstClients.Size = new Size(360, 160);
            this.lstClients.TabIndex = 0;
            this.btnSelect.Location = new Point(135, 200);
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.Size = new Size(75, 23);
            this.btnSelect.Text = "&Select";
            this.btnSelect.Click += new EventHandler(btnSelect_Click);
            this.btnNew.Location = new Point(216, 200);
            this.btnNew.Name = "btnNew";
            this.btnNew.Size = new Size(75, 23);
            this.btnNew.Text = "&New Client";
            this.btnNew.Click += new EventHandler(btnNew_Click);
            this.btnCancel.Location = new Point(297, 200);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new EventHandler(btnCancel_Click);
            this.AcceptButton = this.btnSelect;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 235);
            this.Controls.AddRange(new Control[] { lblPrompt, lstClients, btnSelect, btnNew, btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PortalClientList";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Select SFP Client";
            this.ResumeLayout(false);
        }
    }
}

/*
 * Shows a dialog listing one client's portal folders and records which one the user picks. The
 * constructor puts the preparer folder first, then adds each folder from the S3 listing that is
 * not already there, comparing without regard to case. If the listing throws, the error is logged
 * and only the preparer folder is shown. Each button sets the public fields and then closes the
 * dialog, so the caller reads _selectedPath, _bSendEmail and _exit once it has closed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using SFP.classes;

namespace SFP.controls.Forms
{
    /// <summary>
    /// Picks the folder of the portal client that the files go to. _selectedPath is
    /// "&lt;portal&gt;\&lt;folder&gt;\", or empty when the user asks for another client; Cancel sets
    /// _exit to UserCancelled.
    /// </summary>
    public class PortalFolderList : Form
    {
        /// <summary>
        /// Only Cancel, or Escape through CancelButton, sets UserCancelled. Other Client and
        /// closing from the title bar both leave Success with an empty path, just as Other Client
        /// sets it.
        /// </summary>
        public ExitCode _exit = ExitCode.Success;
        public bool _bSendEmail = true;
        public string _selectedPath = string.Empty;

        private Label lblClient;
        private ListBox lstFolders;
        private CheckBox chkSendEmail;
        private Button btnUpload;
        private Button btnOtherClient;
        private Button btnCancel;

        public PortalFolderList(PortalClient pClient)
        {
            InitializeComponent();
            lblClient.Text = "Upload to SFP client: " + pClient.portalName;

            // The firm's "from preparer" folder comes first, then the folders already in the portal.
            List<string> folders = new List<string> { pClient.portalName + CurrentPortalData.Instance.FromPreparerFolder + "\\" };
            try
            {
                foreach (string folder in Utility.GetClientFoldersS3(pClient.portalName))
                    if (!folders.Exists(f => f.Equals(folder, StringComparison.OrdinalIgnoreCase)))
                        folders.Add(folder);
            }
            catch (Exception ex)
            {
                Logger.Instance.Log("Folder list: " + ex.Message);
            }
            lstFolders.Items.AddRange(folders.ToArray());
            // Index 0 always exists, because the preparer folder is added before the listing is
            // tried. So there is a selection even when the listing failed.
            lstFolders.SelectedIndex = 0;
        }

        private void btnUpload_Click(object sender, EventArgs e)
        {
            _selectedPath = (string)lstFolders.SelectedItem ?? string.Empty;
            _bSendEmail = chkSendEmail.Checked;
            _exit = ExitCode.Success;
            Close();
        }

        private void btnOtherClient_Click(object sender, EventArgs e)
        {
            _selectedPath = string.Empty;
            _exit = ExitCode.Success;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            _selectedPath = string.Empty;
            _exit = ExitCode.UserCancelled;
            Close();
        }

        private void InitializeComponent()
        {
            this.lblClient = new Label();
            this.lstFolders = new ListBox();
            this.chkSendEmail = new CheckBox();
            this.btnUpload = new Button();
            this.btnOtherClient = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblClient.Location = new Point(12, 9);
            this.lblClient.Size = new Size(360, 20);
            this.lstFolders.Location = new Point(12, 32);
            this.lstFolders.Name = "lstFolders";
            this.lstFolders.Size = new Size(360, 120);
            this.lstFolders.TabIndex = 0;
            this.chkSendEmail.Checked = true;
            this.chkSendEmail.Location = new Point(12, 158);
            this.chkSendEmail.Name = "chkSendEmail";
            this.chkSendEmail.Size = new Size(300, 20);
            this.chkSendEmail.Text = "Send the client an e-mail about the new files";
            this.btnUpload.Location = new Point(135, 186);
            this.btnUpload.Name = "btnUpload";
            this.btnUpload.Size = new Size(75, 23);
            this.btnUpload.Text = "&Upload";
            this.btnUpload.Click += new EventHandler(btnUpload_Click);
            this.btnOtherClient.Location = new Point(216, 186);
            this.btnOtherClient.Name = "btnOtherClient";
            this.btnOtherClient.Size = new Size(75, 23);
            this.btnOtherClient.Text = "&Other Client";
            this.btnOtherClient.Click += new EventHandler(btnOtherClient_Click);
            this.btnCancel.Location = new Point(297, 186);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new EventHandler(btnCancel_Click);
            this.AcceptButton = this.btnUpload;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 220);
            this.Controls.AddRange(new Control[] { lblClient, lstFolders, chkSendEmail, btnUpload, btnOtherClient, btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PortalFolderList";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Select SFP Folder";
            this.ResumeLayout(false);
        }
    }
}

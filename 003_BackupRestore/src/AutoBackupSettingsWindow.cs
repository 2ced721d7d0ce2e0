/*
 * Fills its controls from the BackupSettings and AutomaticBackupLog objects passed in, lets each
 * check box reject itself when its precondition fails, and on Save checks the folder and the SFP
 * user before changing those same two objects in place and writing them to disk. Callers therefore
 * see the new values through the objects they handed over. Cancel closes through its DialogResult,
 * and nothing is written.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace BackupRestore
{
    /// <summary>
    /// The automatic backup settings: the daily time, the folder the backups go to, whether the
    /// DDM archive cabinet is included and whether they are sent to SFP (as the tax program user
    /// that signs in here). Save writes them to BackupSettings.xml. A change of folder, DDM or SFP
    /// starts a new chain: the log forgets its full backup, so the next automatic backup is full.
    /// </summary>
    public class AutoBackupSettingsWindow : Form
    {
        private readonly DateTimePicker timePicker = new DateTimePicker { Format = DateTimePickerFormat.Custom, CustomFormat = "hh:mm tt", ShowUpDown = true, Width = 100 };
        private readonly TextBox locationText = new TextBox { Width = 300 };
        private readonly Button browseButton = new Button { Text = "Br&owse", Size = new Size(75, 23) };
        private readonly CheckBox includeDDMCheck = new CheckBox { Text = "Include the DDM Archive Cabinet", AutoSize = true };
        private readonly CheckBox sendToSFPCheck = new CheckBox { Text = "Send automatic backups to SFP", AutoSize = true };
        private readonly Button saveButton = new Button { Text = "&Save", Size = new Size(75, 23) };
        private readonly Button cancelButton = new Button { Text = "&Cancel", Size = new Size(75, 23), DialogResult = DialogResult.Cancel };

        public BackupSettings Settings { get; private set; }
        public AutomaticBackupLog Log { get; private set; }

        public AutoBackupSettingsWindow(BackupSettings settings, AutomaticBackupLog log)
        {
            Settings = settings;
            Log = log;
            Text = "Automatic Backup Settings";
            Icon = Properties.Resources.Belritec_Backup;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            var layout = new TableLayoutPanel { ColumnCount = 3, AutoSize = true, Padding = new Padding(10) };
            layout.Controls.Add(new Label { Text = "Back up daily at:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            layout.Controls.Add(timePicker, 1, 0);
            layout.Controls.Add(new Label { Text = "Backup location:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            layout.Controls.Add(locationText, 1, 1);
            layout.Controls.Add(browseButton, 2, 1);
            layout.Controls.Add(includeDDMCheck, 1, 2);
            layout.Controls.Add(sendToSFPCheck, 1, 3);
            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Fill };
            buttons.Controls.Add(cancelButton);
            buttons.Controls.Add(saveButton);
            layout.Controls.Add(buttons, 0, 4);
            layout.SetColumnSpan(buttons, 3);
            Controls.Add(layout);
            AcceptButton = saveButton;
            CancelButton = cancelButton;

            // The picker keeps only a time of day, so today's date is added to it. For example, a
            // saved value of any date at 07:30 shows as today at 07:30.
            timePicker.Value = DateTime.Today + settings.AutomaticBackupAt.TimeOfDay;
            locationText.Text = settings.AutomaticBackupFSLocation;
            includeDDMCheck.Checked = settings.AutomaticBackupIncludesDDM;
            // Sending to SFP has no flag of its own: a non-empty saved user name means it is on.
            sendToSFPCheck.Checked = !String.IsNullOrEmpty(settings.AutomaticBackupSFPBelritecUserName);

            // The handlers are attached only after the starting values are set. Setting Checked
            // above therefore neither checks the DDM folder nor prompts for an SFP sign-in.
            browseButton.Click += browseButton_Click;
            includeDDMCheck.CheckedChanged += includeDDMCheck_CheckedChanged;
            sendToSFPCheck.CheckedChanged += sendToSFPCheck_CheckedChanged;
            saveButton.Click += saveButton_Click;
        }

        private void browseButton_Click(object sender, EventArgs e)
        {
            OpenFolderDialog folderDialog = new OpenFolderDialog();
            folderDialog.Title = "Select Folder to Save Automatic Backups In";
            folderDialog.InitialDirectory = locationText.Text;
            if (folderDialog.ShowDialog(this.Handle) == DialogResult.OK)
                locationText.Text = folderDialog.FileName;
        }

        private void includeDDMCheck_CheckedChanged(object sender, EventArgs e)
        {
            // Only turning the box on is checked. The reset to false raises CheckedChanged again,
            // but then the condition is false, so it does not loop.
            if (includeDDMCheck.Checked && !Directory.Exists(CommonOperations.GetDDMArchivePath()))
            {
                MessageBox.Show("The DDM Archive Cabinet has not been set up and/or used with this installation of Quillfield Tax so it cannot be included in backups.", "DDM Archive Cabinet not Found", MessageBoxButtons.OK, MessageBoxIcon.Error);
                includeDDMCheck.Checked = false;
            }
        }

        /// <summary>
        /// Sending to SFP needs a valid SFP sign-in of the tax program user.
        /// </summary>
        private void sendToSFPCheck_CheckedChanged(object sender, EventArgs e)
        {
            // AuthenticateSFPUser tries a saved token first and then the credentials window,
            // returning null when no valid sign-in is given. Turning the box off never prompts.
            if (sendToSFPCheck.Checked && Program.AuthenticateSFPUser() == null)
            {
                MessageBox.Show("Automatic backups can only be sent to SFP when valid SFP credentials are provided.", "SFP Credentials Not Provided", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                sendToSFPCheck.Checked = false;
            }
        }

        private void saveButton_Click(object sender, EventArgs e)
        {
            // Trimming makes a blank entry count as empty. The trimmed text is also what gets
            // compared and saved.
            string location = locationText.Text.Trim();
            try
            {
                if (String.IsNullOrEmpty(location))
                    throw new ArgumentException("No folder was given.");
                // CreateDirectory does nothing when the folder exists and throws when it cannot be
                // made or reached. Every failure, including the ArgumentException above, ends in
                // the same message and returns with nothing saved.
                Directory.CreateDirectory(location);
            }
            catch (Exception)
            {
                MessageBox.Show("The automatic backup location cannot be created or accessed; please choose another folder.", "Invalid Backup Location", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // The backups are sent as the tax program user whose SFP sign-in was checked.
            string sfpUser = sendToSFPCheck.Checked ? (Program.PassedInTaxUserName ?? Settings.AutomaticBackupSFPBelritecUserName) : null;
            // The user comes from the command line first and then from the saved settings. With
            // neither, the dialog stays open.
            if (sendToSFPCheck.Checked && String.IsNullOrEmpty(sfpUser))
            {
                MessageBox.Show("Automatic backups can only be sent to SFP when this program is started for a tax program user.", "No Tax Program User", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // The folder is compared without case, so "D:\Backups" against "d:\backups" keeps the
            // chain. For SFP only on against off counts, so a change from one user name to another
            // does not start a new chain.
            bool newChain = !String.Equals(location, Settings.AutomaticBackupFSLocation, StringComparison.CurrentCultureIgnoreCase)
                || includeDDMCheck.Checked != Settings.AutomaticBackupIncludesDDM
                || String.IsNullOrEmpty(sfpUser) != String.IsNullOrEmpty(Settings.AutomaticBackupSFPBelritecUserName);

            // Only the time of day is used later: AutomaticBackupIsDue adds it to the current
            // date.
            Settings.AutomaticBackupAt = DateTime.Today + timePicker.Value.TimeOfDay;
            Settings.AutomaticBackupFSLocation = location;
            Settings.AutomaticBackupIncludesDDM = includeDDMCheck.Checked;
            Settings.AutomaticBackupSFPBelritecUserName = sfpUser;
            BackupSettings.Serialize(Settings);

            // Clearing LastFullBackupDateTime makes RunAutomaticBackup choose a full backup next
            // time. With no log, or no full backup recorded, there is nothing to clear.
            if (newChain && Log != null && Log.LastFullBackupDateTime.HasValue)
            {
                Log.LastFullBackupDateTime = null;
                AutomaticBackupLog.Serialize(Log);
            }
            // Setting DialogResult closes the modal dialog. The early returns above leave it open
            // for another try.
            DialogResult = DialogResult.OK;
        }
    }
}

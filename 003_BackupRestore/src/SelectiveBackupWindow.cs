using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace BackupRestore
{
    /// <summary>
    /// The selective backup window: the base window's pages in backup mode. The pages list what the
    /// tax program holds now (returns, setup files, system files) and the custom files and folders
    /// kept in the settings; "Backup Everything" takes all of it, "Customize Backup" what is checked.
    /// The backup runs through the BackupDriver with the progress window.
    /// </summary>
    public class SelectiveBackupWindow : SelectiveBackupRestoreBaseWindow
    {
        private readonly Button backupButton = new Button { Text = "&Backup", Size = new Size(75, 23), UseVisualStyleBackColor = true };
        private readonly TextBox descriptionText = new TextBox { Dock = DockStyle.Fill, MaxLength = 100 };
        private readonly CancellationTokenSource LoadCancellation = new CancellationTokenSource();

        public BackupSpecification Specification { get; private set; }
        public BackupSettings Settings { get; private set; }

        public SelectiveBackupWindow(BackupSpecification specification, BackupSettings settings)
        {
            Specification = specification;
            Settings = settings;
            Text = "Create Selective Backup";

            // The command panel flows right to left, so the Backup button sits left of Exit.
            backupButton.Click += backupButton_Click;
            commandPanel.Controls.Add(backupButton);
            AcceptButton = backupButton;

            includePanel.Controls.Add(descriptionText, 0, 4);
            descriptionText.Text = String.IsNullOrEmpty(specification.BackupDescription) ? "Selective Backup" : specification.BackupDescription;

            // The browse button only changes a local or network destination; an SFP-only backup
            // has none.
            browseBackupButton.Visible = !String.IsNullOrEmpty(specification.BackupFSDestination);
            browseBackupButton.Click += browseBackupButton_Click;
            ShowBackupLocation();

            everythingRadio.Checked = true;
        }

        private void ShowBackupLocation()
        {
            string location = String.IsNullOrEmpty(Specification.BackupFSDestination) ? "SFP" : Specification.BackupFSDestination + (Specification.SendBackupToSFP ? " and SFP" : String.Empty);
            backupLocationText.Text = location;
            toolTip.SetToolTip(backupLocationText, location);
        }

        /// <summary>
        /// The pages are filled once the window has a handle: the setup and system file lists are
        /// read on a worker, the returns on the UI thread (their dates come later from the return
        /// walker), then the all-files page joins the three.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            Enabled = false;
            Cursor = Cursors.WaitCursor;
            CancellationToken token = LoadCancellation.Token;
            Task.Factory.StartNew(() =>
            {
                SetupFilesDisplay.LoadData(token);
                SystemFilesDisplay.LoadData(token);
            }, token).ContinueWith(t =>
            {
                if (IsDisposed || token.IsCancellationRequested)
                    return;
                BeginInvoke(new Action(() =>
                {
                    if (t.IsFaulted)
                    {
                        CommonOperations.RecordBackupError(false, t.Exception.GetBaseException());
                        MessageBox.Show("The files of the tax program could not be listed.\n\nThe details of the error were recorded to the backup error log file.", "Unable to List Files", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        Close();
                        return;
                    }
                    ReturnDisplay.LoadData(token);
                    SetupFilesDisplay.FilterFiles();
                    SystemFilesDisplay.FilterFiles();
                    AllFilesDisplay.LoadData();
                    CustomItemsDisplay.LoadInitialItems(Settings);
                    pageNavigator.SelectedIndex = 0;
                    Enabled = true;
                    Cursor = Cursors.Arrow;
                }));
            });
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            LoadCancellation.Cancel();
            base.OnFormClosed(e);
        }

        private void browseBackupButton_Click(object sender, EventArgs e)
        {
            OpenFolderDialog folderDialog = new OpenFolderDialog();
            folderDialog.Title = "Select Folder to Save Backup In";
            folderDialog.InitialDirectory = Specification.BackupFSDestination;
            if (folderDialog.ShowDialog(this.Handle) == DialogResult.OK)
            {
                Specification.BackupFSDestination = folderDialog.FileName;
                ShowBackupLocation();
            }
        }

        /// <summary>
        /// "Backup Everything" checks every item on the pages; items already checked keep their
        /// one node.
        /// </summary>
        private void CheckEverything()
        {
            ReturnDisplay.CheckAllReturns();
            SetupFilesDisplay.CheckAllFiles();
            SystemFilesDisplay.CheckAllFiles();
        }

        private static List<T> Checked<T>(TreeNode root) where T : class
        {
            return root.Nodes.Cast<TreeNode>().Select(n => n.Tag as T).Where(t => t != null).ToList();
        }

        private void backupButton_Click(object sender, EventArgs e)
        {
            bool everything = everythingRadio.Checked;
            if (everything)
                CheckEverything();

            // Everything means all that is listed, also what a page's filter hides.
            Specification.BackupReturns = everything ? ReturnDisplay.AllReturns.ToList() : Checked<BackupReturn>(ReturnsNode);
            Specification.BackupSetupFiles = everything ? SetupFilesDisplay.AllFiles.ToList() : Checked<SetupFile>(SetupFilesNode);
            Specification.BackupSystemFiles = everything ? SystemFilesDisplay.AllFiles.ToList() : Checked<SystemFile>(SystemFilesNode);
            Specification.BackupCustomFiles = everything ? CustomItemsDisplay.GetCustomFiles().ToList() : Checked<CustomBackupEntry>(CustomFilesNode);
            Specification.BackupCustomFolders = everything ? CustomItemsDisplay.GetCustomFolders().ToList() : Checked<CustomBackupEntry>(CustomFoldersNode);

            if (!Specification.BackupReturns.Any() && !Specification.BackupSetupFiles.Any() && !Specification.BackupSystemFiles.Any()
                && !Specification.BackupCustomFiles.Any() && !Specification.BackupCustomFolders.Any())
            {
                MessageBox.Show("No files have been selected to back up.", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            Specification.BackupDescription = String.IsNullOrWhiteSpace(descriptionText.Text) ? "Selective Backup" : descriptionText.Text.Trim();

            // The custom files and folders listed (checked or not) are offered again next time.
            Settings.BackupCustomFiles = CustomItemsDisplay.GetCustomFiles().ToList();
            Settings.BackupCustomFolders = CustomItemsDisplay.GetCustomFolders().ToList();
            BackupSettings.Serialize(Settings);

            BackupDriver driver;
            try
            {
                driver = new BackupDriver(Specification, Specification.TaxSoftwareUserName);
            }
            catch (Exception ex)
            {
                CommonOperations.RecordBackupError(false, ex);
                MessageBox.Show("One or more folders important to the function of the tax software was not found.\n\nYour current Quillfield Tax installation needs to be repaired before any data can be backed up.", "Required Folders Missing", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            using (BackupProgressWindow backupProgress = new BackupProgressWindow(driver))
            {
                backupProgress.ShowDialog(this);
                SFPException = backupProgress.SFPException;
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        protected override void OnHelpClicked()
        {
            Help.ShowHelp(this, Path.Combine(Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, "..\\")), "Help", "BelritecHlp.chm"), HelpNavigator.TopicId, "10901");
        }
    }
}

/*
 * Lets the user choose what to restore from one backup, or from a merged delta chain, and then
 * runs the restore behind a small progress window. ShowDialog must run first. It turns each source
 * archive into a local file, downloading into a temporary folder from SFP when an archive has no
 * local path, and it throws if any archive is still missing. OnLoad then fills the base window's
 * pages from Specification. The Restore button turns the choices into a RestoreSpecification,
 * picks a driver by whether the specification is merged, and runs it on a worker task while the
 * progress window follows the driver's events. The download folder is deleted when the window
 * closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using Amazon.S3;
using BackupRestore.SFP;

namespace BackupRestore
{
    /// <summary>
    /// The selective restore window: the base window's pages in restore mode for the given backup
    /// (a MergedSpecification for a delta chain). "Restore Everything" restores all the backup
    /// holds, "Customize Restore" what is checked; custom files and folders go back to their own
    /// place or to the location set on the custom items page. With an SFP user the backup's
    /// archives are downloaded from SFP when the window is opened.
    /// </summary>
    public class SelectiveRestoreWindow : SelectiveBackupRestoreBaseWindow
    {
        private readonly Button restoreButton = new Button { Text = "&Restore", Size = new Size(75, 23), UseVisualStyleBackColor = true };
        private readonly Label descriptionText = new Label { Dock = DockStyle.Fill, AutoEllipsis = true };
        private readonly CheckBox restoreDDMCheck = new CheckBox { Text = "Restore DDM Archive Cabinet", AutoSize = true };
        /// <summary>
        /// Stays null unless archives were downloaded; OnFormClosed reads null as nothing to
        /// delete.
        /// </summary>
        private string DownloadDirectory = null;

        public BackupSpecification Specification { get; private set; }
        public UserAuthentication AuthenticatedUser { get; private set; }

        /// <summary>The archives the restore reads, oldest first: the later ones' copies win.</summary>
        private List<BackupSpecification> SourceSpecifications
        {
            get
            {
                var merged = Specification as MergedSpecification;
                // A plain specification becomes a one-item list, and the merged list is reversed.
                // Each call builds a new list over the same specification objects, so a
                // ZipFilePath that DownloadFromSFP sets on them is seen by every later call.
                return merged == null ? new List<BackupSpecification> { Specification } : merged.SourceSpecifications.AsEnumerable().Reverse().ToList();
            }
        }

        public SelectiveRestoreWindow(BackupSpecification specification, UserAuthentication authenticatedUser)
        {
            Specification = specification;
            AuthenticatedUser = authenticatedUser;
            Text = "Restore Selected Files";

            everythingRadio.Text = "Restore Everything";
            customRadio.Text = "Customize Restore";
            checkedTreeLabel.Text = "Summary of Selected Files to Restore:";

            restoreButton.Click += restoreButton_Click;
            commandPanel.Controls.Add(restoreButton);
            AcceptButton = restoreButton;

            // A delta chain's merged specification carries no date: none is shown.
            descriptionText.Text = specification.BackupDescription + (specification.BackupDateTime == default(DateTime) ? "" : " - " + specification.BackupDateTime);
            includePanel.Controls.Add(descriptionText, 0, 4);
            // DDM can only come back from a backup that holds it.
            restoreDDMCheck.Enabled = restoreDDMCheck.Checked = specification.IncludeDDM != BackupSpecification.DDMIncludeMode.DontInclude;
            includePanel.Controls.Add(restoreDDMCheck, 0, 5);

            browseBackupButton.Visible = false;
            // With a user the archives come from SFP, so the location shows "SFP" and not a local
            // path.
            string location = authenticatedUser != null ? "SFP" : specification.ZipFilePath;
            backupLocationText.Text = location;
            toolTip.SetToolTip(backupLocationText, location);

            everythingRadio.Checked = true;
        }

        /// <summary>
        /// Gets the archives ready before the window opens: those not on this machine are
        /// downloaded from SFP (AmazonS3Exception when that fails), and a missing one throws
        /// FileNotFoundException; the caller tells the user.
        /// </summary>
        public new DialogResult ShowDialog()
        {
            // Only archives without a local path are candidates for download. Those with a path
            // are checked for existence below.
            var missing = SourceSpecifications.Where(s => String.IsNullOrEmpty(s.ZipFilePath)).ToList();
            if (missing.Any())
            {
                // The method fails before downloading anything if there is no user, or if even one
                // missing archive has no SFP name.
                if (AuthenticatedUser == null || missing.Any(s => String.IsNullOrEmpty(s.SFPZipFileName)))
                    throw new FileNotFoundException("The backup has no archive on this machine or on SFP.");
                DownloadFromSFP(missing);
            }
            // Runs after any download, so downloaded archives and local ones must both exist on
            // disk.
            var notFound = SourceSpecifications.FirstOrDefault(s => !File.Exists(s.ZipFilePath));
            if (notFound != null)
                throw new FileNotFoundException("The backup file was not found.", notFound.ZipFilePath);
            return base.ShowDialog();
        }

        private void DownloadFromSFP(List<BackupSpecification> specifications)
        {
            Cursor.Current = Cursors.WaitCursor;
            // A fresh GUID gives each window its own folder, so two restores never share
            // downloaded files.
            DownloadDirectory = Path.Combine(Path.GetTempPath(), "BelritecSFPRestore_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(DownloadDirectory);
            // The key joins the user's domain and the archive name, e.g. domain X and archive
            // a.zip give "firms/X/Recovery/a.zip".
            var files = specifications.Select(s => new ObroLin.UploadDownloadFileInfo
            {
                S3Key = "firms/" + AuthenticatedUser.DomainName + "/Recovery/" + s.SFPZipFileName,
                FilePath = Path.Combine(DownloadDirectory, s.SFPZipFileName)
            }).ToList();
            new ObroLin.S3Utilities(AuthenticatedUser.S3TempCredentials, AuthenticatedUser.BucketName).DownloadFiles(files);
            Cursor.Current = Cursors.Default;

            // Only the first failure is reported. Its exception is rethrown as-is when it is
            // already an AmazonS3Exception, otherwise wrapped in one.
            var failed = files.FirstOrDefault(f => f.Result != ObroLin.TransmissionResultState.SUCCESSFUL);
            if (failed != null)
                throw failed.Exception as AmazonS3Exception ?? new AmazonS3Exception("Download of " + failed.S3Key + " failed.", failed.Exception);
            // files was built from specifications in the same order, so index i pairs each archive
            // with its download. Paths are set only when every download succeeded.
            for (int i = 0; i < specifications.Count; i++)
                specifications[i].ZipFilePath = files[i].FilePath;
        }

        /// <summary>
        /// The pages show what the backup holds; its returns are listed with the ids they were
        /// backed up under.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Each display is loaded before its filter runs, so the filters see the backup's data.
            ReturnDisplay.LoadData(Specification);
            SetupFilesDisplay.LoadData(Specification);
            SystemFilesDisplay.LoadData(Specification);
            AllFilesDisplay.LoadData();
            ReturnDisplay.FilterReturns();
            SetupFilesDisplay.FilterFiles();
            SystemFilesDisplay.FilterFiles();
            CustomItemsDisplay.LoadInitialItems(Specification);
            CustomItemsDisplay.EnableRestoreModeConfiguration();
            // The window always opens on the first page.
            pageNavigator.SelectedIndex = 0;
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
            // The recursive delete removes the downloaded archives along with the folder.
            if (DownloadDirectory != null && Directory.Exists(DownloadDirectory))
                Directory.Delete(DownloadDirectory, true);
        }

        private static List<T> Checked<T>(TreeNode root) where T : class
        {
            // Only direct children of root are read. Children whose Tag is null or not a T are
            // skipped.
            return root.Nodes.Cast<TreeNode>().Select(n => n.Tag as T).Where(t => t != null).ToList();
        }

        /// <summary>
        /// What to restore: everything the backup holds, or what is checked. The totals tell the
        /// drivers when a whole section is restored, so they take whole folders.
        /// </summary>
        private RestoreSpecification BuildRestoreSpecification()
        {
            // In either mode the totals come from the full lists. With 3 of 3 returns checked, for
            // example, the count equals TotalReturnCount and the driver can treat the section as
            // whole.
            bool everything = everythingRadio.Checked;
            return new RestoreSpecification
            {
                BackupDateTime = Specification.BackupDateTime,
                BackupDescription = Specification.BackupDescription,
                ZipFilePath = Specification.ZipFilePath,
                IncludeDDM = restoreDDMCheck.Checked ? BackupSpecification.DDMIncludeMode.IncludeAll : BackupSpecification.DDMIncludeMode.DontInclude,
                BackupReturns = everything ? ReturnDisplay.AllReturns.ToList() : Checked<BackupReturn>(ReturnsNode),
                BackupSetupFiles = everything ? SetupFilesDisplay.AllFiles.ToList() : Checked<SetupFile>(SetupFilesNode),
                BackupSystemFiles = everything ? SystemFilesDisplay.AllFiles.ToList() : Checked<SystemFile>(SystemFilesNode),
                BackupCustomFiles = everything ? CustomItemsDisplay.GetCustomFiles().ToList() : Checked<CustomBackupEntry>(CustomFilesNode),
                BackupCustomFolders = everything ? CustomItemsDisplay.GetCustomFolders().ToList() : Checked<CustomBackupEntry>(CustomFoldersNode),
                TotalReturnCount = ReturnDisplay.AllReturns.Count,
                TotalSetupFileCount = SetupFilesDisplay.AllFiles.Count,
                TotalSystemFileCount = SystemFilesDisplay.AllFiles.Count,
                SourceSpecifications = SourceSpecifications
            };
        }

        private void restoreButton_Click(object sender, EventArgs e)
        {
            var restore = BuildRestoreSpecification();
            // DDM counts as a selection, so a restore of the DDM cabinet alone still goes ahead.
            if (!restore.BackupReturns.Any() && !restore.BackupSetupFiles.Any() && !restore.BackupSystemFiles.Any()
                && !restore.BackupCustomFiles.Any() && !restore.BackupCustomFolders.Any() && restore.IncludeDDM == BackupSpecification.DDMIncludeMode.DontInclude)
            {
                MessageBox.Show("No files have been selected to restore.", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // A merged specification needs the driver that reads every archive in the chain.
            RestoreDriverBase driver = Specification is MergedSpecification ? (RestoreDriverBase)new MergedRestoreDriver(restore) : new RestoreDriver(restore);
            RunWithProgress(driver);
            // RunWithProgress returns only after the progress window closes, so the restore has
            // ended when the window reports OK.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Runs the restore off the UI thread in a small progress window, which shows the outcome
        /// when the restore ends.
        /// </summary>
        private void RunWithProgress(RestoreDriverBase driver)
        {
            using (var progressWindow = new Form
            {
                Text = "Restoring...", Icon = Icon, FormBorderStyle = FormBorderStyle.FixedDialog, MaximizeBox = false, MinimizeBox = false,
                ShowInTaskbar = false, StartPosition = FormStartPosition.CenterParent, ClientSize = new Size(380, 100)
            })
            {
                var statusText = new Label { Location = new Point(12, 12), Size = new Size(356, 30), Text = "Preparing the restore." };
                // Each progress report adds one step up to RestoreStepCount. When the task ends
                // the bar is filled whatever count was reached.
                var progressBar = new ProgressBar { Location = new Point(12, 45), Size = new Size(356, 18), Maximum = driver.RestoreStepCount };
                var closeButton = new Button { Text = "Close", Location = new Point(293, 70), Size = new Size(75, 23), Enabled = false, DialogResult = DialogResult.OK };
                progressWindow.Controls.AddRange(new Control[] { statusText, progressBar, closeButton });
                bool running = true;
                // The window refuses to close, even from its title bar, until the task's
                // continuation clears running.
                progressWindow.FormClosing += (s, args) => args.Cancel = running;

                // The driver raises its events on the worker thread; BeginInvoke moves each update
                // onto the window's UI thread.
                driver.ReportRestoreProgress += (d, text) => progressWindow.BeginInvoke(new Action(() =>
                {
                    statusText.Text = text;
                    if (progressBar.Value < progressBar.Maximum)
                        progressBar.Value++;
                }));
                driver.ReportRestoreFinished += d => progressWindow.BeginInvoke(new Action(() =>
                {
                    statusText.Text = "Restore complete!";
                    progressWindow.Text = "Restore Finished";
                }));
                driver.ReportRestoreError += (d, ex) => progressWindow.BeginInvoke(new Action(() =>
                {
                    statusText.Text = "An error occurred during the restore; it was recorded to the restore error log file.";
                    progressWindow.Text = "Restore Failed!";
                }));
                // Starting in Shown means the window already has a handle for BeginInvoke. The
                // continuation runs whether PerformRestore finishes or throws, so the Close button
                // is always enabled in the end.
                progressWindow.Shown += (s, args) => Task.Factory.StartNew(driver.PerformRestore).ContinueWith(t => progressWindow.BeginInvoke(new Action(() =>
                {
                    running = false;
                    progressBar.Value = progressBar.Maximum;
                    closeButton.Enabled = true;
                })));
                // Passing this as owner lets CenterParent place the window over the restore
                // window.
                progressWindow.ShowDialog(this);
            }
        }

        protected override void OnHelpClicked()
        {
            // Takes the parent of the initial working directory and looks in its Help folder, e.g.
            // C:\App\Bin gives C:\App\Help\BelritecHlp.chm.
            Help.ShowHelp(this, Path.Combine(Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, "..\\")), "Help", "BelritecHlp.chm"), HelpNavigator.TopicId, "10901");
        }
    }
}

/*
 * Runs a backup and restore window that reads saved settings and the automatic backup log, shows
 * their state, starts one-time backups and lists backups that can be restored. Load reads the log,
 * starts a file watcher on it, and loads settings. Settings must load before the saved backup
 * paths and the restore folder are read from them. Restorable backups come either from archives in
 * a local folder or from manifest archives listed and downloaded from S3 after SFP authentication.
 * Each source has its own list and a last-checked time; both are read on background tasks and the
 * combo box is filled on the UI thread through BeginInvoke. Settings, Log, the cached SFP login
 * and the two backup lists are shared by every handler, so a handler that changes one often
 * invalidates the cache or reloads the settings from disk afterwards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Security.AccessControl;
using System.Threading.Tasks;
using BackupRestore.SFP;
using Amazon.S3;
using ObroLin;

namespace BackupRestore
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Cached result of Program.AuthenticateSFPUser, reused by every SFP action so the user is
        /// not asked again each time. Null means nobody is logged in yet, or that a manual backup
        /// returned an SFPException and the login was dropped. The next SFP action then
        /// authenticates again, except the retry button, which always re-authenticates.
        /// </summary>
        private BackupRestore.SFP.UserAuthentication AuthenticatedUserInfo { get; set; }

        /// <summary>
        /// In-memory copy of the saved backup settings. RefereshAutomaticBackupInfo replaces it
        /// from disk, and handlers write it back with BackupSettings.Serialize. Any edit that is
        /// not serialized before the next refresh, such as a path added by the browse button, is
        /// lost.
        /// </summary>
        private BackupSettings Settings { get; set; }

        /// <summary>
        /// Last state written by the automatic backup run. It is read on Load and read again each
        /// time the watcher reports that the log file was created or changed.
        /// </summary>
        private AutomaticBackupLog Log { get; set; }

        /// <summary>
        /// Watches the log file so the status area updates while the window is open. It is created
        /// in Form1_Load and disposed in Form1_FormClosed.
        /// </summary>
        private FileSystemWatcher LogWatcher { get; set; }

        /// <summary>
        /// Number of saved backup locations at load or at the last save.
        /// manualLocalPathBrowse_Click compares the current count with it to tell whether a browsed
        /// path has already been inserted since then.
        /// </summary>
        private int InitialFSPathCount { get; set; }

        /// <summary>
        /// Set after the first new path is added to a full list of five and the list drops its last
        /// entry. Later new paths replace the front entry instead, so only one of them stays at the
        /// top. It is reset whenever the settings are saved by a manual backup.
        /// </summary>
        private bool Over5FSPathCountsFirstDropped { get; set; }

        /// <summary>
        /// Folder scanned for local archives to restore. It starts from LastRestoreFSPath and
        /// changes through the restore browse button or after a manual backup to a local location.
        /// </summary>
        private string LocalNetworkRestoreDirectory { get; set; }

        /// <summary>
        /// Manifests parsed from the local folder, newest first. When the local radio is checked,
        /// their order matches the combo box items one for one, which lets restoreButton_Click
        /// index this list with the combo's SelectedIndex.
        /// </summary>
        private List<BackupSpecification> LocalNetworkBackupsAvailableToRestore { get; set; } = new List<BackupSpecification>();

        /// <summary>
        /// Manifests of backups found in SFP, newest first, with the same index match to the combo
        /// box when the SFP radio is checked. BuildMergedRestoreSpecification also searches it to
        /// follow delta chains into SFP.
        /// </summary>
        private List<BackupSpecification> SFPBackupsAvailableToRestore { get; set; } = new List<BackupSpecification>();

        /// <summary>
        /// Time of the last local scan, used to skip rescanning. A scan within one minute of this
        /// time reuses the list; for example, a check 45 seconds later gives 0.75 minutes, which is
        /// under 1, so no rescan happens. Setting it to null forces the next call to rescan.
        /// </summary>
        private DateTime? LastTimeLocalBackupsChecked = null;

        /// <summary>
        /// Same one-minute cache rule for the SFP listing. It is set back to null when a listing
        /// fails or after a manual backup sent to SFP, so the next request downloads the manifests
        /// again.
        /// </summary>
        private DateTime? LastTimeSFPBackupsChecked = null;

        /// <summary>
        /// Builds the designer controls first, because the icon is set on the form only after they
        /// exist.
        /// </summary>
        public Form1()
        {
            InitializeComponent();
            this.Icon = Properties.Resources.Belritec_Backup;            
        }

        /// <summary>
        ///     Refreshes the UI displaying the current state of the
        ///     automatic backups, including retrieving the new current
        ///     state of the current settings.
        /// </summary>
        private void RefereshAutomaticBackupInfo()
        {
            // Rereads the settings from disk. Any unsaved in-memory changes to the previous
            // object, including browsed paths not yet serialized, are thrown away here.
            this.Settings = null;
            this.Settings = BackupSettings.Deserialize();
            // Binds the combo to the new list object so it shows the reloaded paths and not the
            // discarded instance.
            manualLocalBackupPathCombo.DataSource = this.Settings.BackupFSLocations;

            // Detaches the handler so that setting Checked below does not run the enable logic
            // again, which would mean authentication, the machine prompt and a serialize. It is
            // attached again at the end of the method, and both branches must fall through to that
            // line.
            this.autoEnableDisabledCheck.CheckedChanged -= this.autoEnableDisabledCheck_CheckedChanged;
            if (this.Settings.AutomaticBackupEnabled)
            {
                this.autoEnableDisabledCheck.Checked = true;

                this.autoBackupTimeLabel.Visible = true;
                this.autoBackupTimeText.Visible = true;
                // Shows the time in 12-hour form with a two-digit hour and an AM/PM marker, for
                // example 02:30 PM.
                this.autoBackupTimeText.Text = this.Settings.AutomaticBackupAt.ToString("hh:mm tt");

                this.autoBackupIncludeDDMLabel.Visible = true;
                this.autoBackupIncludeDDMText.Visible = true;
                this.autoBackupIncludeDDMText.Text = (this.Settings.AutomaticBackupIncludesDDM) ? "Yes" : "No";

                this.autoBackupLocationLabel.Visible = true;
                this.autoBackupLocationText.Visible = true;
                this.autoBackupLocationText.Text = this.Settings.AutomaticBackupFSLocation;

                this.autoBackupSendToSFPLabel.Visible = true;
                this.autoBackupSendToSFPText.Visible = true;
                // "Yes" only when a user name for SFP uploads is saved; whether that account still
                // authenticates is not checked here.
                this.autoBackupSendToSFPText.Text =
                    (!String.IsNullOrEmpty(this.Settings.AutomaticBackupSFPBelritecUserName)) ? "Yes" : "No";
            }
            else
            {
                // When disabled, every detail row is hidden and the labels keep their last text.
                // Only the check box stays visible so the user can turn backups back on.
                this.autoEnableDisabledCheck.Checked = false;

                this.autoBackupTimeLabel.Visible = false;
                this.autoBackupTimeText.Visible = false;
                
                this.autoBackupIncludeDDMLabel.Visible = false;
                this.autoBackupIncludeDDMText.Visible = false;

                this.autoBackupLocationLabel.Visible = false;
                this.autoBackupLocationText.Visible = false;

                this.autoBackupSendToSFPLabel.Visible = false;
                this.autoBackupSendToSFPText.Visible = false;
            }
            this.autoEnableDisabledCheck.CheckedChanged += this.autoEnableDisabledCheck_CheckedChanged;
        }

        /// <summary>
        ///     Refreshes the UI pertaining to the displaying of the latest information
        ///     to be recorded by the last automated  backup run in its local log file,
        ///     automaticbackup.log.
        /// </summary>
        private void RefreshAutomaticBackupStatus()
        {
            // With no recorded run time nothing is shown. The retry container is also disabled so
            // its button cannot take focus while hidden.
            if (!this.Log.LastBackupDateTime.HasValue)
            {
                this.autoLastBackupText.Visible = false;
                this.autoBackupErrorLabel.Visible = false;
                this.autoSFPSendErrorContainer.Visible = false;
                this.autoSFPSendErrorContainer.Enabled = false;
            }
            else
            {
                this.autoLastBackupText.Visible = true;
                // The run time is shown as a two-digit month, day and year followed by a 12-hour
                // time with no leading zero on the hour.
                this.autoLastBackupText.Text = "Automatic backup last ran at " + this.Log.LastBackupDateTime.Value.ToString("MM/dd/yy h:mm tt");

                if (!String.IsNullOrEmpty(this.Log.Error))
                {
                    // Lowercasing makes the match ignore case. A message containing "not enough
                    // space" anywhere gets the specific text, and any other non-empty error gets
                    // the generic one. Text is reset on each call because the label is reused.
                    if (this.Log.Error.ToLower().Contains("not enough space"))
                        this.autoBackupErrorLabel.Text = "There was not enough space at the automatic backup location!";
                    else
                        this.autoBackupErrorLabel.Text = "Automatic backup encountered errors!";

                    this.autoBackupErrorLabel.Visible = true;
                }
                else
                    this.autoBackupErrorLabel.Visible = false;

                // A recorded SFP upload error shows the retry row, whatever the outcome of the
                // local backup.
                if (!String.IsNullOrEmpty(this.Log.SFPError))
                {
                    this.autoSFPSendErrorContainer.Visible = true;
                    this.autoSFPSendErrorContainer.Enabled = true;
                }
                else
                {
                    this.autoSFPSendErrorContainer.Visible = false;
                    this.autoSFPSendErrorContainer.Enabled = false;
                }
            }
        }

        /// <summary>
        ///     Asynchronously looks at the current location where backups from which data
        ///     can be restored are to look at and then lists them in the backup dropdown list
        ///     for selection by the user.
        /// </summary>
        private void LoadRestorableBackups()
        {
            // The whole restore group is disabled, with a wait cursor, until the UI callback below
            // turns it back on. The combo is cleared at once so stale entries from the other
            // source cannot be picked in the meantime.
            this.restoreGroupContainer.Enabled = false;
            this.restoreGroupContainer.Cursor = Cursors.WaitCursor;
            this.restoreBackupCombo.Items.Clear();

            // File scanning and archive extraction run on a worker task so the window stays
            // responsive. Every control update inside is posted back with BeginInvoke.
            Task.Factory.StartNew(() =>
            {
                DateTime requestTime = DateTime.Now;

                #region If there's been a change since last detecting them or if there hasn't been a first run...
                // Rescans only on the first call or when at least one minute has passed. Otherwise
                // the existing list is shown again without touching the disk.
                if ((!this.LastTimeLocalBackupsChecked.HasValue) || (((requestTime - this.LastTimeLocalBackupsChecked).Value.TotalMinutes >= 1)))
                {
                    this.LocalNetworkBackupsAvailableToRestore.Clear();
                    // The timestamp is set before the directory check. A missing folder therefore
                    // leaves an empty list that is reused for a minute unless something sets the
                    // field to null.
                    this.LastTimeLocalBackupsChecked = requestTime;

                    if (Directory.Exists(this.LocalNetworkRestoreDirectory))
                    {
                        this.LocalNetworkBackupsAvailableToRestore.Clear();

                        // Create scoped temporary folder to be used for the extraction of the backup specification files to retrieve the backup information
                        string tempRestoreExtractionLocation = Path.Combine(System.IO.Path.GetTempPath(), "BelritecRestore_tmp");
                        // Removes anything left from an earlier scan so that each archive's
                        // extraction folder starts empty.
                        if (Directory.Exists(tempRestoreExtractionLocation))
                            Directory.Delete(tempRestoreExtractionLocation, true);

                        Directory.CreateDirectory(tempRestoreExtractionLocation);

                        // Get each backup file in the location
                        string[] filesInLocation = Directory.GetFiles(this.LocalNetworkRestoreDirectory, "D" + CommonProperties.LastTwoOfTaxYear + "*.7z");
                        // Only archives named "D" plus the two-digit tax year plus anything,
                        // ending in ".7z", are read. For example, with "23" the file D23_full.7z
                        // is read and D22_full.7z is not.
                        for (int i = 0; i < filesInLocation.Length; i++)
                        {
                            string file = filesInLocation[i];
                            try
                            {
                                // Extract the backup specification from the zip
                                string extractLocation = Path.Combine(tempRestoreExtractionLocation, Path.GetFileName(file) ?? "");
                                // Pulls only Manifest.xml out of each archive, into a subfolder
                                // named after that archive, so manifests from different archives
                                // do not overwrite each other.
                                SevenZipOperations.ExtractItems(false, false, file, "Manifest.xml", extractLocation, SevenZipOperations.OverwriteMode.OverwriteWithoutPrompt, true);
                                var restoreSpec = BackupSpecification.Deserialize(Path.Combine(extractLocation, "Manifest.xml"));
                                // A null manifest is skipped without a message. Storing the
                                // archive path lets restore and the delta-chain lookup find this
                                // backup's archive later by comparing paths.
                                if (restoreSpec != null)
                                {
                                    restoreSpec.ZipFilePath = file;
                                    this.LocalNetworkBackupsAvailableToRestore.Add(restoreSpec);
                                }
                            }
                            // There was a corruption error with the file
                            catch (Exception ex)
                            {
                                // Any failure in extracting or parsing marks that one archive as
                                // corrupt. It is recorded to the error log, a warning is posted to
                                // the UI thread, and the loop goes on with the next file.
                                CommonOperations.RecordBackupError(false, ex);
                                this.BeginInvoke(new Action(() =>
                                {
                                    MessageBox.Show($"The backup file '{file}' is corrupt and cannot be restored.\n\nIt will not be listed in the list of backups available to be restored.", "Corrupt Backup File", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }));
                            }
                        }

                        // Remove scoped temporary folder
                        Directory.Delete(tempRestoreExtractionLocation, true);

                        // Sort by most recent first
                        this.LocalNetworkBackupsAvailableToRestore = this.LocalNetworkBackupsAvailableToRestore.OrderByDescending(s => s.BackupDateTime).ToList();
                    }
                }
                #endregion

                // Fills the combo on the UI thread from whatever the list now holds, whether it
                // was just rescanned or reused from the cache.
                this.BeginInvoke(new Action(() =>
                {
                    // Only the empty case disables the button here. When items exist, setting
                    // SelectedIndex to 0 below raises SelectedIndexChanged, which enables it.
                    if (!this.LocalNetworkBackupsAvailableToRestore.Any())
                        this.restoreButton.Enabled = false;

                    restoreBackupCombo.Items.Clear();
                    foreach (BackupSpecification backup in this.LocalNetworkBackupsAvailableToRestore)
                    {
                        // Each item reads as the description, a dash, then the backup date and
                        // time, or just the date and time when there is no description; for
                        // example "Manual Full Backup - " followed by the timestamp.
                        restoreBackupCombo.Items.Add($"{((!String.IsNullOrEmpty(backup.BackupDescription)) ? backup.BackupDescription + " - " : String.Empty)}{backup.BackupDateTime}");
                    }

                    // With no items the combo is disabled, because an empty drop-down list has
                    // nothing to select.
                    if (restoreBackupCombo.Items.Count == 0)
                        restoreBackupCombo.Enabled = false;
                    else
                    {
                        restoreBackupCombo.Enabled = true;
                        restoreBackupCombo.SelectedIndex = 0;
                    }
                    // Re-enables the group that was disabled at the start, whatever the outcome of
                    // the scan.
                    this.restoreGroupContainer.Enabled = true;
                    this.restoreGroupContainer.Cursor = Cursors.Arrow;
                }));
            });
        }

        /// <summary>
        ///     Asynchronously looks at the current set of backups available at SFP
        ///     matching the tax computer's current user's login to SFP then lists them in the
        ///     backup dropdown list for selection by the user.
        /// </summary>
        private void LoadRestorableBackupsFromSFP()
        {           
            // Same lock-out as the local loader. The group stays disabled until one of the posted
            // callbacks below, or the fallback to the local radio, enables it again.
            restoreGroupContainer.Enabled = false;
            this.restoreGroupContainer.Cursor = Cursors.WaitCursor;
            restoreBackupCombo.Items.Clear();

            // Define a location where downloading backup manifest files can temporarily occur
            string downloadDirectory = Path.Combine(Path.GetTempPath(), "BelritecSFPRestore_tmp");

            // Authentication, S3 listing, downloads and extraction all run on a worker task. The
            // single catch below covers every step and cleans up the temporary folder.
            Task.Factory.StartNew(() =>
            {
                try
                {
                    // Reuses a cached login. Otherwise it asks Program.AuthenticateSFPUser, which
                    // may return null.
                    if (this.AuthenticatedUserInfo == null)
                        this.AuthenticatedUserInfo = Program.AuthenticateSFPUser();

                    // Without a login the view falls back to the local source. Checking that radio
                    // raises restoreLocalPathRadio_CheckedChanged, which calls
                    // LoadRestorableBackups, and that call is what re-enables the restore group.
                    if (this.AuthenticatedUserInfo == null)
                    {
                        this.BeginInvoke(new Action(() =>
                        {
                            this.restoreGroupContainer.Cursor = Cursors.Arrow;
                            this.restoreLocalPathRadio.Checked = true;
                        }));
                        return;
                    }

                    DateTime requestTime = DateTime.Now;

                    #region If there's been a change since last detecting them or if there hasn't been a first run...
                    // Same one-minute cache as the local scan, but based on
                    // LastTimeSFPBackupsChecked, which the catch block resets to null.
                    if ((!this.LastTimeSFPBackupsChecked.HasValue) || (((requestTime - this.LastTimeSFPBackupsChecked).Value.TotalMinutes) >= 1))
                    {
                        this.SFPBackupsAvailableToRestore.Clear();
                        this.LastTimeSFPBackupsChecked = requestTime;

                        // The S3 helper uses the temporary credentials and the bucket from the
                        // login, so every key read below is limited to what that login can access.
                        ObroLin.S3Utilities util = new ObroLin.S3Utilities(this.AuthenticatedUserInfo.S3TempCredentials, this.AuthenticatedUserInfo.BucketName);

                        // Lists every key under the firm's Recovery folder whose name starts with
                        // "D", the two-digit tax year and "_DB_". Backup archives and their
                        // manifests are both listed here.
                        var specifications = util.GetS3KeyList("firms/" + this.AuthenticatedUserInfo.DomainName + "/Recovery/D" + CommonProperties.LastTwoOfTaxYear + "_DB_");
                        // Keys containing "MANIFEST" are small manifest archives and all the
                        // others are backup archives; each manifest is downloaded in place of its
                        // full archive.
                        var backupZips = specifications.Where(k => !k.Contains("MANIFEST")).ToList();
                        var backupManifests = specifications.Where(k => k.Contains("MANIFEST")).ToList();

                        /*
                         Skip backup manifests that don't have their corresponding zip file.
                        */
                        List<string> orphanedManifestZipNames = new List<string>();
                        // A manifest counts as paired only when removing "MANIFEST_" from its key
                        // gives exactly the key of a listed archive. Unpaired manifests are
                        // collected so they are neither downloaded nor offered for restore.
                        foreach (var backupManifest in backupManifests)
                        {
                            var modified = backupManifest.Replace("MANIFEST_", String.Empty);
                            if (!backupZips.Any(k => k == modified))
                                orphanedManifestZipNames.Add(backupManifest);
                        }
                        // Removes the collected orphans from the manifest list one at a time,
                        // starting from the last one. Remove deletes the first equal key each
                        // time, so the loop ends once every collected entry is gone.
                        while (orphanedManifestZipNames.Any())
                        {
                            backupManifests.Remove(orphanedManifestZipNames.Last());
                            orphanedManifestZipNames.Remove(orphanedManifestZipNames.Last());
                        }

                        Directory.CreateDirectory(downloadDirectory);
                        // Each manifest key is saved under the temporary folder using only the
                        // part after its last '/'. For example, a key ending in
                        // "/Recovery/MANIFEST_x.7z" is saved as MANIFEST_x.7z.
                        var keys = backupManifests.Select(k => new ObroLin.UploadDownloadFileInfo
                        {
                            S3Key = k,
                            FilePath = Path.Combine(downloadDirectory, k.Substring(k.LastIndexOf('/') + 1))
                        }).ToList();
                        // DownloadFiles fills in Result and Exception on each entry instead of
                        // throwing, so the failure check that follows is what stops processing.
                        util.DownloadFiles(keys);

                        // If any of the downloads failed and had exceptions resulting from them, throw the inner exception since the downloads are called internally in the class
                        if (keys.Any(t => t.Result == TransmissionResultState.FAILED))
                            throw keys.First(t => t.Result == TransmissionResultState.FAILED).Exception;

                        // Extracts Manifest.xml from each downloaded archive into a folder named
                        // after the file without ".7z". Each of those folders becomes one backup
                        // entry below.
                        var files = Directory.GetFiles(downloadDirectory, "*.7z");
                        foreach (var zipFile in files)
                        {
                            SevenZipOperations.ExtractItems(false, false, zipFile, "Manifest.xml", Path.Combine(downloadDirectory, Path.GetFileName(zipFile).Replace(".7z", "")), SevenZipOperations.OverwriteMode.OverwriteWithoutPrompt, false);
                        }

                        // Rebuilds the SFP list from the extraction folders, so it holds one entry
                        // for each successfully downloaded manifest.
                        this.SFPBackupsAvailableToRestore.Clear();
                        var directories = Directory.GetDirectories(downloadDirectory);
                        foreach (var directory in directories)
                        {
                            var backupSpec = BackupSpecification.Deserialize(Path.Combine(directory, "Manifest.xml"));
                            // Removing "MANIFEST_" from the folder name and adding ".7z" gives the
                            // name of the matching backup archive. For example, folder
                            // MANIFEST_D23_DB_x gives D23_DB_x.7z, which is the name used to fetch
                            // and match the real backup.
                            backupSpec.SFPZipFileName = Path.GetFileName(directory).Replace("MANIFEST_", String.Empty) + ".7z";
                            this.SFPBackupsAvailableToRestore.Add(backupSpec);
                        }

                        // Newest first, to match the order the combo is filled in.
                        this.SFPBackupsAvailableToRestore = this.SFPBackupsAvailableToRestore.OrderByDescending(s => s.BackupDateTime).ToList();
                        this.LocalNetworkBackupsAvailableToRestore = this.LocalNetworkBackupsAvailableToRestore.OrderByDescending(s => s.BackupDateTime).ToList();
                        // Deletes the temporary manifests once they are parsed; only the in-memory
                        // entries are kept.
                        Directory.Delete(downloadDirectory, true);
                    }
                    #endregion

                    // The combo is not cleared here because the UI thread already cleared it
                    // before the task started.
                    this.BeginInvoke(new Action(() =>
                    {
                        if (!this.SFPBackupsAvailableToRestore.Any())
                            this.restoreButton.Enabled = false;

                        foreach (BackupSpecification backup in this.SFPBackupsAvailableToRestore)
                        {
                            restoreBackupCombo.Items.Add($"{((!String.IsNullOrEmpty(backup.BackupDescription)) ? backup.BackupDescription + " - " : String.Empty)}{backup.BackupDateTime}");
                        }

                        if (restoreBackupCombo.Items.Count == 0)
                            restoreBackupCombo.Enabled = false;
                        else
                        {
                            restoreBackupCombo.Enabled = true;
                            restoreBackupCombo.SelectedIndex = 0;
                        }
                        this.restoreGroupContainer.Enabled = true;
                        this.restoreGroupContainer.Cursor = Cursors.Arrow;
                    }));
                }
                catch (Exception ex)
                {
                    // Insufficient space
                    if (ex.Message.Contains("not enough space"))
                    {
                        // Chosen only when the exception message contains "not enough space". That
                        // case shows a specific message and, unlike the generic case, is not
                        // written to the backup error log.
                        this.BeginInvoke(new Action(() =>
                        {
                            MessageBox.Show("There is not enough space on the drive that your temporary files are located on to download the backup information from SFP.", "Insufficient Space", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }));
                    }
                    // Generic error
                    else
                    {
                        // Any other failure gets a generic message and is recorded in the backup
                        // error log.
                        this.BeginInvoke(new Action(() =>
                        {
                            MessageBox.Show("An error was encountered while attempting to download backup information from SFP.\n\nThe details of the error were recorded to the backup error log file.", "Error Downloading Backup Information", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        }));
                        CommonOperations.RecordBackupError(false, ex);
                    }

                    // Ensure that the next time you try to grab the backups from SFP, it'll check
                    this.LastTimeSFPBackupsChecked = null;

                    // Leaves the combo disabled but usable-looking, and re-enables the group so
                    // the user can switch sources or try again.
                    this.BeginInvoke(new Action(() =>
                    {
                        if (!this.SFPBackupsAvailableToRestore.Any())
                            this.restoreButton.Enabled = false;

                        restoreBackupCombo.Enabled = false;
                        this.restoreGroupContainer.Enabled = true;
                        this.restoreGroupContainer.Cursor = Cursors.Arrow;
                    }));

                    // Removes any partial downloads, because a later attempt recreates the folder
                    // and extracts everything found in it.
                    if (Directory.Exists(downloadDirectory))
                        Directory.Delete(downloadDirectory, true);
                }

            });
        }

        /// <summary>
        ///     Builds a backup restore specification combining all backup files up the chain from
        ///     the specified backup file.
        /// </summary>
        /// <param name="specification">
        ///     The selected backup at the end of the chain to consolidate backups.
        /// </param>
        /// <returns>
        ///     A Merged specification of backups, listing the child specification first and
        ///     the most recent full backup last.
        /// </returns>
        private MergedSpecification BuildMergedRestoreSpecification(BackupSpecification specification)
        {
            // Walks from the selected delta backup back through each previous backup until a full
            // backup, or until a previous backup cannot be found. The result is one specification
            // that lists every file the chain can restore.
            MergedSpecification mergedSpecification = new MergedSpecification();

            // Begin by gathering all of the backup files
            var currentSpecification = specification;
            // Each pass processes one backup and then resolves the previous one; the loop stops
            // when that resolution yields null.
            while (currentSpecification != null)
            {
                // Source specifications end up newest first, because the walk starts at the backup
                // the user selected.
                mergedSpecification.SourceSpecifications.Add(currentSpecification);

                // Add all of the backup files from this backup to the specification, excluding duplicate backups
                foreach (var taxReturn in currentSpecification.BackupReturns)
                {
                    // Returns are matched by HashedId. The first one seen, which is the newest, is
                    // kept, and every older backup holding the same return is added to its
                    // parents. For example, for a chain C, B, A where all three hold return R, R's
                    // parents become [C], then [B, C], then [A, B, C], which is oldest first.
                    var existingReturn = mergedSpecification.BackupReturns.FirstOrDefault(r => r.HashedId == taxReturn.HashedId);

                    if (existingReturn == null)
                    {
                        existingReturn = taxReturn;
                        mergedSpecification.BackupReturns.Add(taxReturn);
                    }
                    existingReturn.ParentSpecifications.Insert(0, currentSpecification);
                }

                foreach (var setupFile in currentSpecification.BackupSetupFiles)
                {
                    // Setup files are matched on their first source file name, ignoring case. If
                    // either side has no source names, the comparison yields false and the file is
                    // added as a separate entry.
                    var existingFile = mergedSpecification.BackupSetupFiles.FirstOrDefault(f => f.SourceFileNames.FirstOrDefault()?.Equals(setupFile.SourceFileNames.FirstOrDefault(), StringComparison.CurrentCultureIgnoreCase) ?? false);

                    if (existingFile == null)
                    {
                        existingFile = setupFile;
                        mergedSpecification.BackupSetupFiles.Add(setupFile);
                    }
                    existingFile.ParentSpecifications.Insert(0, currentSpecification);
                }

                foreach (var systemFile in currentSpecification.BackupSystemFiles)
                {
                    // System files use the same first-name, case-insensitive match and the same
                    // newest-kept, oldest-first parent order as setup files.
                    var existingFile = mergedSpecification.BackupSystemFiles.FirstOrDefault(f => f.SourceFileNames.FirstOrDefault()?.Equals(systemFile.SourceFileNames.FirstOrDefault(), StringComparison.CurrentCultureIgnoreCase) ?? false);

                    if (existingFile == null)
                    {
                        existingFile = systemFile;
                        mergedSpecification.BackupSystemFiles.Add(systemFile);
                    }
                    existingFile.ParentSpecifications.Insert(0, currentSpecification);
                }

                foreach (var customFile in currentSpecification.BackupCustomFiles)
                {
                    // Custom files are matched on their Source path, ignoring case.
                    var existingFile = mergedSpecification.BackupCustomFiles.FirstOrDefault(f => f.Source.Equals(customFile.Source, StringComparison.CurrentCultureIgnoreCase));

                    if (existingFile == null)
                    {
                        existingFile = customFile;
                        mergedSpecification.BackupCustomFiles.Add(customFile);
                    }
                    existingFile.ParentSpecifications.Add(currentSpecification);
                }

                foreach (var folder in currentSpecification.BackupCustomFolders)
                {
                    // Custom folders are matched by Source path, ignoring case, and their parents
                    // are kept oldest first like returns.
                    var existingFolder = mergedSpecification.BackupCustomFolders.FirstOrDefault(f => f.Source.Equals(folder.Source, StringComparison.CurrentCultureIgnoreCase));

                    if (existingFolder == null)
                    {
                        existingFolder = folder;
                        mergedSpecification.BackupCustomFolders.Add(folder);
                    }
                    existingFolder.ParentSpecifications.Insert(0, currentSpecification);
                }

                // If the backup was a full backup or there's no zip file to munition process through, don't try to process anymore
                if (String.IsNullOrEmpty(currentSpecification.PreviousBackupFilePath) && !currentSpecification.PreviousBackupSentToSFP)
                    currentSpecification = null;

                // If the backup was done to local or network location
                // Retrieve the backup specification of the previous backup file if the previous backup isn't there but is still in the same relative directory
                else if (File.Exists(currentSpecification.PreviousBackupFilePath))
                {
                    // The previous archive exists at its recorded path. The entry already parsed
                    // from the restore folder is reused when its path matches, ignoring case;
                    // otherwise its manifest is read straight from the archive.
                    if (this.LocalNetworkBackupsAvailableToRestore.Any(b => b.ZipFilePath.Equals(currentSpecification.PreviousBackupFilePath, StringComparison.CurrentCultureIgnoreCase)))
                    {
                        currentSpecification = this.LocalNetworkBackupsAvailableToRestore.FirstOrDefault(b => b.ZipFilePath.Equals(currentSpecification.PreviousBackupFilePath, StringComparison.CurrentCultureIgnoreCase));
                    }
                    else
                    {
                        // ExtractAndDeserialize may return null, and a null result ends the walk
                        // at this point.
                        var originalName = currentSpecification.PreviousBackupFilePath;
                        currentSpecification = BackupSpecification.ExtractAndDeserialize(currentSpecification.PreviousBackupFilePath);
                        if (currentSpecification != null)
                        {
                            // Keeps the archive's file name and full path so the restore can find
                            // it, the same way the local scan fills these fields.
                            currentSpecification.SFPZipFileName = String.IsNullOrEmpty(originalName) ? null : Path.GetFileName(originalName);
                            currentSpecification.ZipFilePath = originalName;
                        }
                    }
                }
                else if (!String.IsNullOrEmpty(currentSpecification.PreviousBackupFilePath) && File.Exists(Path.Combine(this.LocalNetworkRestoreDirectory, Path.GetFileName(currentSpecification.PreviousBackupFilePath))))
                {
                    // The recorded path is gone, but a file with the same name is in the current
                    // restore folder, as when a backup folder has been moved. For example,
                    // E:\Old\D23x.7z becomes F:\Backups\D23x.7z when the restore folder is
                    // F:\Backups.
                    var newPath = Path.Combine(this.LocalNetworkRestoreDirectory, Path.GetFileName(currentSpecification.PreviousBackupFilePath));
                    if (this.LocalNetworkBackupsAvailableToRestore.Any(b => b.ZipFilePath.Equals(newPath, StringComparison.CurrentCultureIgnoreCase)))
                    {
                        currentSpecification = this.LocalNetworkBackupsAvailableToRestore.FirstOrDefault(b => b.ZipFilePath.Equals(newPath, StringComparison.CurrentCultureIgnoreCase));
                    }
                    else
                    {
                        currentSpecification = BackupSpecification.ExtractAndDeserialize(newPath);
                        if (currentSpecification != null)
                        {
                            currentSpecification.SFPZipFileName = Path.GetFileName(newPath);
                            currentSpecification.ZipFilePath = newPath;
                        }
                    }
                }
                else if (currentSpecification.PreviousBackupSentToSFP && this.SFPBackupsAvailableToRestore.Any(b => b.SFPZipFileName.Replace("AUTO_", String.Empty).Equals(currentSpecification.PreviousBackupFileName, StringComparison.CurrentCultureIgnoreCase)))
                {
                    // The previous backup was sent to SFP. It is matched by comparing each SFP
                    // archive name, with "AUTO_" removed, to the recorded previous file name,
                    // ignoring case. This only succeeds when the SFP list has been loaded.
                    currentSpecification = this.SFPBackupsAvailableToRestore.FirstOrDefault(b => b.SFPZipFileName.Replace("AUTO_", String.Empty).Equals(currentSpecification.PreviousBackupFileName, StringComparison.CurrentCultureIgnoreCase));
                }
                else
                    currentSpecification = null;
            }

            // The merge includes all DDM data if any backup in the chain included some; otherwise
            // it includes none.
            mergedSpecification.IncludeDDM = mergedSpecification.SourceSpecifications.Any(s => s.IncludeDDM != BackupSpecification.DDMIncludeMode.DontInclude) ? BackupSpecification.DDMIncludeMode.IncludeAll : BackupSpecification.DDMIncludeMode.DontInclude;
            // The merged result always carries this description, whatever the descriptions of its
            // sources.
            mergedSpecification.BackupDescription = "Automatic Backup";

            return mergedSpecification;
        }

        /// <summary>
        ///     Auto-configuration on first run of the GUI; attempts to open the automatic backup log,
        ///     the location of FS backups from which to restore, and lists all files located there.
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
            // The log must be read before RefreshAutomaticBackupStatus runs below, since that
            // method reads this.Log.
            this.Log = AutomaticBackupLog.Deserialize();

            // Watch the log file for changes in real time
            this.LogWatcher = new FileSystemWatcher(CommonOperations.GetSetupFileDirectory(), "AutomaticBackup.log");
            // Events are enabled before the handlers are attached, so a change in that short gap
            // is not reported.
            this.LogWatcher.EnableRaisingEvents = true;
            // Creation and modification both reload the log. The watcher raises these events on a
            // thread-pool thread, which is why the handler posts its work to the UI thread.
            this.LogWatcher.Created += LogWatcher_LogFileChangedOrCreated;
            this.LogWatcher.Changed += LogWatcher_LogFileChangedOrCreated;

            // Loads Settings. It has to come before the lines below that read the saved locations
            // and LastRestoreFSPath.
            this.RefereshAutomaticBackupInfo();
            this.RefreshAutomaticBackupStatus();

            // Sets the baseline count used by the browse button to manage the list of up to five
            // locations.
            this.InitialFSPathCount = this.Settings.BackupFSLocations.Count;
            manualLocalBackupPathCombo.DataSource = this.Settings.BackupFSLocations;
            // Expects at least one saved location, since selecting index 0 of an empty combo
            // raises an exception.
            manualLocalBackupPathCombo.SelectedIndex = 0;

            // The restore folder must be set before LoadRestorableBackups runs, because the scan
            // reads it.
            this.LocalNetworkRestoreDirectory = this.Settings.LastRestoreFSPath;
            #region    Load available backups

            // In backup-only mode the restore group is disabled below, so the folder scan is
            // skipped entirely.
            if (Program.SecurityMode != SecurityMode.BACKUP)
                this.LoadRestorableBackups();
            #endregion

            // The tooltip shows the full path, because the label cuts long text off with an
            // ellipsis at its maximum width.
            restoreLocationText.Text = this.LocalNetworkRestoreDirectory;
            this.tooltips.SetToolTip(restoreLocationText, this.LocalNetworkRestoreDirectory);

            #region    Enable/disable buttons based on the current security mode of the restore program.
            // Backup-only mode locks the restore group. Restore-only mode locks both the manual
            // and automatic backup groups.
            if (Program.SecurityMode == SecurityMode.BACKUP)
                restoreGroupContainer.Enabled = false;
            else if (Program.SecurityMode == SecurityMode.RESTORE)
            {
                backupGroupContainer.Enabled = false;
                autoBackupBox.Enabled = false;
            }

            // Gives the first focus to the enable check box.
            this.ActiveControl = this.autoEnableDisabledCheck;

            #endregion
        }

        // The tooltip durations are not working unless after showing the dialog, we switch between tabs to focus the 
        // tooltips; this fix was brought in from the main application.
        private void Form1_Shown(object sender, EventArgs e)
        {
            // Tabs don't work on their own, the program needs a little help.
            SendKeys.SendWait("{TAB}");
            // Shift+Tab moves focus back, so the two keystrokes together leave focus where Load
            // put it.
            SendKeys.SendWait("+{TAB}");
        }

        /// <summary>
        ///     Attempts to refresh the automatic backup window display for adapting to changes
        ///     in the automaticbackup.log if possible, exiting the loop only if not being used
        ///     by any other process and assumes that the file could never be completely locked.
        /// </summary>
        private void LogWatcher_LogFileChangedOrCreated(object sender, FileSystemEventArgs e)
        {
            // The reload runs on the UI thread because it updates controls. It keeps retrying
            // while reading the file raises IOException, and the UI thread waits here until a read
            // succeeds. Any other exception type escapes the loop.
            this.BeginInvoke(new Action(() =>
            {
                bool logModifiedSuccessfully = false;
                while (!logModifiedSuccessfully)
                {
                    try
                    {
                        this.Log = AutomaticBackupLog.Deserialize();
                        this.RefreshAutomaticBackupStatus();
                        logModifiedSuccessfully = true;
                    }
                    catch (IOException)
                    {
                        // Do nothing, just loop back again since that just means the file is being written to at the moment.
                    }
                }
            }));
        }

        /// <summary>
        ///     Enables or disables the automatic backup at the project level by writing the change
        ///     to the backup settings  to be deserialized by the backup thread on startup.
        /// </summary>
        private void autoEnableDisabledCheck_CheckedChanged(object sender, EventArgs e)
        {
            // True only for the enabling transition: the box was just checked while the saved
            // settings still say disabled. Unchecking skips every check below and simply saves the
            // disabled state.
            var isCurrentlyDisabled = this.autoEnableDisabledCheck.Checked && !this.Settings.AutomaticBackupEnabled;

            if (isCurrentlyDisabled)
            {
                #region    If automatic backups are configured to send to SFP, attempt to validate SFP credentials first before allowing automatic backups to be enabled...
                // When automatic backups upload to SFP, a working login is required before they
                // can be turned on.
                if (!String.IsNullOrEmpty(this.Settings.AutomaticBackupSFPBelritecUserName))
                {
                    if (this.AuthenticatedUserInfo == null)
                        this.AuthenticatedUserInfo = Program.AuthenticateSFPUser();

                    if (this.AuthenticatedUserInfo == null)
                    {
                        MessageBox.Show("Automatic backups are currently configured to be sent to SFP; valid credentials must be available in order for automatic backups to be enabled.\n\nThis check box will be unable to activate automatic backups unless valid credentials are provided and activated or the sending of automatic backups to SFP is disabled.", "Automatic Backups Cannot be Enabled", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        // Reverts the check without running this handler again; the same detach,
                        // set and re-attach pattern is used for each refusal below.
                        this.autoEnableDisabledCheck.CheckedChanged -= this.autoEnableDisabledCheck_CheckedChanged;
                        this.autoEnableDisabledCheck.Checked = false;
                        this.autoEnableDisabledCheck.CheckedChanged += this.autoEnableDisabledCheck_CheckedChanged;
                        return;
                    }
                }
                #endregion
                #region    If running in the hosted environment, automatic backups are unavailable...
                // Refuses when the hosted-environment variable is set to a non-empty value at
                // either machine or user scope.
                if (!String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DRAKEHOSTED", EnvironmentVariableTarget.Machine)) || !String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DRAKEHOSTED", EnvironmentVariableTarget.User)))
                {
                    MessageBox.Show("The automatic backup system is unavailable on Quillfield Hosted", "Automatic Backups Unavailable", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.autoEnableDisabledCheck.CheckedChanged -= this.autoEnableDisabledCheck_CheckedChanged;
                    this.autoEnableDisabledCheck.Checked = false;
                    this.autoEnableDisabledCheck.CheckedChanged += this.autoEnableDisabledCheck_CheckedChanged;
                    return;
                }
                #endregion
                #region    If  a MAC address is defined in the settings and it is different than the new machines we're enabling...
                // Asks for confirmation only when a machine address is already saved and differs
                // from this machine's wired address. With no saved address, enabling goes ahead
                // without the prompt.
                if (this.Settings.AutomaticBackupMachineMACAddress != null && CommonOperations.GetWiredMACAddress() != this.Settings.AutomaticBackupMachineMACAddress)
                {
                    DialogResult choice = MessageBox.Show("You are about to enable automatic backups on a machine that they were previously NOT running on.\n\nAre you sure you want to do this?", "Confirm Enable of Automatic Backups on New PC", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (choice == DialogResult.No)
                    {
                        this.autoEnableDisabledCheck.CheckedChanged -= this.autoEnableDisabledCheck_CheckedChanged;
                        this.autoEnableDisabledCheck.Checked = false;
                        this.autoEnableDisabledCheck.CheckedChanged += this.autoEnableDisabledCheck_CheckedChanged;
                        return;
                    }
                }
                #endregion

                // Records this machine's wired address as the one that now runs automatic backups.
                this.Settings.AutomaticBackupMachineMACAddress = CommonOperations.GetWiredMACAddress();
            }

            // Reached on both enabling and disabling. Disabling goes straight here without any
            // checks.
            this.Settings.AutomaticBackupEnabled = this.autoEnableDisabledCheck.Checked;
            if (isCurrentlyDisabled)
                this.RefreshAutomaticBackupStatus(); // Extra refresh is needed when the user tries to enable automatic backups because the last status might be showing a backup failure and is one way to enable the request for backups again.
            // The new state is saved before EnableAutomaticBackups is called on the settings, and
            // that call happens only on the enabling transition.
            BackupSettings.Serialize(this.Settings);
            if (isCurrentlyDisabled)
                this.Settings.EnableAutomaticBackups();

            // Rereads the settings from disk so the detail rows match what was saved.
            this.RefereshAutomaticBackupInfo();
        }

        /// <summary>
        /// Space on a focused link does not raise LinkClicked, so it is routed to that handler
        /// here. A null event argument is passed, which works because the handler never reads it.
        /// </summary>
        private void autoChangeSettingsLink_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            #region    If the space bar was pressed, assume the user wanted to follow the link and show the window...
            if (e.KeyCode == Keys.Space)
                this.autoChangeSettingsLink_LinkClicked(this, null);
            #endregion
        }

        /// <summary>
        ///     Displays the modal window allowing the user to change where the off-site backups are sent and
        ///     if the automatic backups should be uploaded to SFP.
        /// </summary>
        private void autoChangeSettingsLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            #region    If running in the hosted environment, automatic backups are unavailable...
            // Same hosted-environment refusal as in the enable handler. It also unchecks the
            // enable box without re-running its handler.
            if (!String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DRAKEHOSTED", EnvironmentVariableTarget.Machine)) || !String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DRAKEHOSTED", EnvironmentVariableTarget.User)))
            {
                MessageBox.Show("The automatic backup system is unavailable on Quillfield Hosted", "Automatic Backups Unavailable", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.autoEnableDisabledCheck.CheckedChanged -= this.autoEnableDisabledCheck_CheckedChanged;
                this.autoEnableDisabledCheck.Checked = false;
                this.autoEnableDisabledCheck.CheckedChanged += this.autoEnableDisabledCheck_CheckedChanged;
                return;
            }
            #endregion

            // The settings window gets the current Settings and Log objects. After it closes, the
            // settings are reloaded from disk so the display shows what the window saved.
            using (AutoBackupSettingsWindow window = new AutoBackupSettingsWindow(this.Settings, this.Log))
            {
                window.ShowDialog();
                this.RefereshAutomaticBackupInfo();
            }
        }

        /// <summary>
        ///     Makes an assumption that the file should be uploaded if there is a retry attempt is made.
        /// </summary>
        private void retrySendingToSFPButton_Click(object sender, EventArgs e)
        {
            #region    Validate the saved SFP credentials...
            // Always authenticates again instead of using the cached login. A failed login returns
            // without any message.
            this.AuthenticatedUserInfo = Program.AuthenticateSFPUser();
            if (this.AuthenticatedUserInfo == null)
                return;
            #endregion

            // Only a previous failure for lack of account space asks for confirmation; other
            // failure types go straight to the retry.
            if (Log.LastBackupSFPAuthenticationResult == SFPAuthenticationResult.InsufficientSpaceOnAccount)
            {
                DialogResult dlgChoice = MessageBox.Show("Sending the automatic backup to SFP previously failed due to there being insufficient space available to the account.  It is recommended that you attempt to free up some space on your SFP account before attempting to send the automatic backup to SFP again.\n\nAre you sure you want to attempt re-uploading the automatic backup at this time?", "Insufficient Space in SFP Account", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                if (dlgChoice == DialogResult.No)
                {
                    return;
                }
            }

            // Writes an empty file named do_backup_reupload in the setup directory. Its presence
            // is the only signal this method gives to request the upload.
            File.WriteAllText(Path.Combine(CommonOperations.GetSetupFileDirectory(), "do_backup_reupload"), String.Empty);

            // Hides the retry row right away. It shows again when the watcher sees a log that
            // still records an SFP error.
            this.autoSFPSendErrorContainer.Visible = false;
            this.autoSFPSendErrorContainer.Enabled = false;

            MessageBox.Show("The backup will be uploaded in the background.\n\nYou will be notified when it completes.", "Upload in Progress...", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        ///     Change the Manual backup options panel to adapt to the choice of doing a
        ///     full backup or a selective backup.
        /// </summary>
        private void manualFullBackupCheck_CheckedChanged(object sender, EventArgs e)
        {
            // Including the DDM archive is offered only for full backups. The check box keeps its
            // value while disabled.
            if (manualFullBackupRadio.Checked)
                manualIncludeDDMCheck.Enabled = true;
            else
                manualIncludeDDMCheck.Enabled = false;
        }

        /// <summary>
        ///     Warns the user when choosing to include the DDM Archive Cabinet folder that the folder doesn't
        ///     exist and the backup program can't possibly backup files at a folder that doesn't exist.
        /// </summary>
        private void manualIncludeDDMCheck_CheckedChanged(object sender, EventArgs e)
        {
            #region    Make sure that the DDM Archive Cabinet directory exists; if not, warn the user and disabled the checkbox...
            // Runs on every change, including unchecking. If the archive folder is missing, the
            // box is forced off without firing this handler again.
            if (!Directory.Exists(CommonOperations.GetDDMArchivePath()))
            {
                MessageBox.Show("The DDM Archive Cabinet has not been set up and/or used with this installation of Quillfield Tax so it cannot be included in backups.\n\nDDM Working Cabinet files will be backed up with the returns they are associated with.\n\nThe Archive Cabinet can be set up within Quillfield Tax by navigating to the Setup->Printing->Quillfield Documents menu.", "DDM Archive Cabinet not Found", MessageBoxButtons.OK, MessageBoxIcon.Error);
                manualIncludeDDMCheck.CheckedChanged -= manualIncludeDDMCheck_CheckedChanged;
                manualIncludeDDMCheck.Checked = false;
                manualIncludeDDMCheck.CheckedChanged += manualIncludeDDMCheck_CheckedChanged;
            }
            #endregion
        }

        /// <summary>
        ///     Handles the initializing of anything required to begin the backup process and prompts
        ///     the user to select whether the backup is a Selective Backup or a Full Backup.
        /// </summary>
        private void manualBackupButton_Click(object sender, EventArgs e)
        {
            // A backup needs at least one destination, local or SFP.
            if (!manualLocalNetworkCheck.Checked && !manualSFPCheck.Checked)
            {
                MessageBox.Show("At least one backup destination must be selected.", "No Backup Destination Selected", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if (manualLocalNetworkCheck.Checked)
            {
                try
                {
                    // Tries to create a missing folder. Failures are ignored here because the
                    // write probe below catches any location that is still unusable.
                    if (!Directory.Exists(manualLocalBackupPathCombo.Text))
                        Directory.CreateDirectory(manualLocalBackupPathCombo.Text);
                }
                catch (Exception) { /** Exception is being handled below **/ }

                // Probes the location with a file name built from a new GUID, so the probe cannot
                // match an existing file.
                string tempBackupFilePath = Path.Combine(manualLocalBackupPathCombo.Text, Guid.NewGuid().ToString() + ".text");
                if (!Win32FileOperations.CanWriteFile(tempBackupFilePath))
                {
                    MessageBox.Show("The local or network location specified to send the backup to cannot be accessed; please make sure the device the location is on is connected, available, and that you have the permissions required to create files at the location.", "Unable to Create Backup File at Location", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }

            #region    If SFP should be backed up to, warn when credentials are blank and validate provided credentials
            // Uses the cached login, or authenticates when there is none.
            if (manualSFPCheck.Checked)
            {
                // Default based on previous authenticaton
                if (AuthenticatedUserInfo == null)
                    AuthenticatedUserInfo = Program.AuthenticateSFPUser();

                // but present the user the authentication window if no pre-filled credentials
                if (AuthenticatedUserInfo == null
                    && manualLocalNetworkCheck.Checked)
                {
                    // With a local destination also chosen, the user can continue without SFP;
                    // answering Yes unchecks the SFP box. With SFP as the only destination, the
                    // backup is cancelled instead.
                    DialogResult dlgChoice = MessageBox.Show("This manual one-time backup will not be sent to SFP.\n\nDo you want to continue?", "SFP Credentials Not Provided", MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    if (dlgChoice == DialogResult.Yes)
                        manualSFPCheck.Checked = false;
                    else
                        return;
                }
                else if (AuthenticatedUserInfo == null)
                {
                    MessageBox.Show("The backup process cannot continue without valid SFP credentials or an alternative destination.", "Backup Canceled", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
            #endregion

            // Holds the exception that a backup window reports for the SFP upload, if any; it is
            // checked after either branch.
            Exception exBackup = null;
            if (this.manualFullBackupRadio.Checked)
            {
                // SFP upload is requested only when the box is still checked and a login exists.
                // The local destination is null when the local option is off.
                BackupSpecification spec = new BackupSpecification()
                {
                    DoFullBackup = true,
                    BackupDescription = "Manual Full Backup",
                    IncludeDDM = (this.manualIncludeDDMCheck.Checked) ? BackupSpecification.DDMIncludeMode.IncludeAll : BackupSpecification.DDMIncludeMode.DontInclude,
                    BackupFSDestination = (this.manualLocalNetworkCheck.Checked) ? this.manualLocalBackupPathCombo.Text : null,
                    SendBackupToSFP = ((this.manualSFPCheck.Checked) && (AuthenticatedUserInfo != null)) ? true : false,
                    TaxSoftwareUserName = Program.PassedInTaxUserName
                };

                // If the path is local/network and it's not already at the top so it's the default selected, bring it to the top of the list because it's being used at the moment...
                if (!String.IsNullOrEmpty(spec.BackupFSDestination) && manualLocalBackupPathCombo.SelectedIndex != 0)
                {
                    // Moves the chosen path to the top so it becomes the default next time. For
                    // example, with [A, B, C] and index 2 selected, C is removed to give [A, B],
                    // then inserted at the front to give [C, A, B], and index 0 is selected.
                    int selectedPath = manualLocalBackupPathCombo.SelectedIndex;
                    string oldTop = Settings.BackupFSLocations[selectedPath];

                    Settings.BackupFSLocations.RemoveAt(selectedPath);
                    Settings.BackupFSLocations.Insert(0, oldTop);
                    manualLocalBackupPathCombo.SelectedIndex = 0;
                }

                // Also saves any path added by the browse button since the last save.
                BackupSettings.Serialize(Settings);

                #region    Save settings for next time for editable simple manual backup settings and reset counter for new default dropped item...
                // The saved list becomes the new baseline for the browse logic.
                this.InitialFSPathCount = this.Settings.BackupFSLocations.Count;
                this.Over5FSPathCountsFirstDropped = false;
                #endregion

                BackupDriver driver = null;
                try
                {
                    // A failure to build the driver is reported as missing required folders, and
                    // the backup stops there.
                    driver = new BackupDriver(spec, Program.PassedInTaxUserName);
                }
                catch (Exception)
                {
                    MessageBox.Show("One or more folders important to the function of the tax software was not found.\n\nYour current Quillfield Tax installation needs to be repaired before any data can be backed up.\n\nPlease contact Quillfield support at (555)555-0100 or support@quillfield.example for assistance with this issue.", "Required Folders Missing", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                #region    Once the backup process does it's own input validation and everything is ready to go...
                try
                {
                    // The progress window runs the backup while it is shown; its SFP exception is
                    // read only after it closes.
                    using (BackupProgressWindow backupProgress = new BackupProgressWindow(driver))
                    {
                        backupProgress.ShowDialog();
                        exBackup = backupProgress.SFPException;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("An error occurred while attempting to start the backup process.", "Error Starting Backup Process", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    CommonOperations.RecordBackupError(false, ex);
                }
                #endregion
            }
            else
            {
                #region    Configure the backup specification with a selective backup and allow the user to select the files to include in the backup
                // A selective backup leaves the description and DDM mode unset here; the selection
                // window fills in the files to back up.
                BackupSpecification spec = new BackupSpecification()
                {
                    DoFullBackup = false,
                    BackupFSDestination = (manualLocalNetworkCheck.Checked) ? this.manualLocalBackupPathCombo.Text : null,
                    SendBackupToSFP = ((manualSFPCheck.Checked) && (AuthenticatedUserInfo != null)) ? true : false,
                    TaxSoftwareUserName = Program.PassedInTaxUserName
                };

                // If the path is local/network and it's not already at the top so it's the default selected, bring it to the top of the list because it's being used at the moment...
                if (!String.IsNullOrEmpty(spec.BackupFSDestination) && manualLocalBackupPathCombo.SelectedIndex != 0)
                {
                    int selectedPath = manualLocalBackupPathCombo.SelectedIndex;
                    string oldTop = Settings.BackupFSLocations[selectedPath];

                    Settings.BackupFSLocations.RemoveAt(selectedPath);
                    Settings.BackupFSLocations.Insert(0, oldTop);
                    manualLocalBackupPathCombo.SelectedIndex = 0;
                }

                BackupSettings.Serialize(Settings);
                #region    Save settings for next time for editable simple manual backup settings and reset counter for new default dropped item...
                this.InitialFSPathCount = this.Settings.BackupFSLocations.Count;
                this.Over5FSPathCountsFirstDropped = false;
                #endregion
                // The selection window is given the settings along with the spec and reports its
                // own SFP exception.
                using (SelectiveBackupWindow window = new SelectiveBackupWindow(spec, Settings))
                {
                    window.ShowDialog();
                    exBackup = window.SFPException;
                }
                #endregion
            }

            #region    If backing up to SFP failed due to an authentication error, clear local credentials so the user will have to login again...
            // An SFP failure drops the cached login so the next SFP action asks for credentials
            // again.
            if (exBackup != null && exBackup is SFPException)
            {
                this.AuthenticatedUserInfo = null;
            }
            #endregion

            #region    If the previous backup went to a local network path, update the last backup time to ensure a new backup is called for since files have been changed in the local network backup...
            // After a local backup, the restore view switches to that folder, is forced to rescan,
            // and the folder is saved as the restore path.
            if (manualLocalNetworkCheck.Checked)
            {
                // Update restore settings with the last backup information used
                this.LastTimeLocalBackupsChecked = null;
                this.LocalNetworkRestoreDirectory = this.manualLocalBackupPathCombo.Text;
                restoreLocationText.Text = this.LocalNetworkRestoreDirectory;
                Settings.LastRestoreFSPath = this.LocalNetworkRestoreDirectory;
                BackupSettings.Serialize(this.Settings);
            }
            #endregion

            #region    If the previous backup went to Secure File Pro, update the last backup time to ensure a new backup is called for since files have been changed in the backup process
            // Checks the box's current state. If SFP was unchecked at the prompt above, the SFP
            // cache is left as it was.
            if (manualSFPCheck.Checked)
                this.LastTimeSFPBackupsChecked = null;
            #endregion

            #region    Update the restore section to ensure that if the manual backup made any changes...

            // Reloads whichever restore source is selected so a new backup appears in the list.
            if (restoreLocalPathRadio.Checked)
                this.LoadRestorableBackups();
            else if (restoreFromSFPRadio.Checked)
                this.LoadRestorableBackupsFromSFP();
            #endregion
        }

        /// <summary>
        ///     Enables/Disables the fields pertaining to the local/network location where the one-time manual
        ///     backup may be sent to if the user chose to include it.
        /// </summary>
        private void manualLocalNetworkCheck_CheckedChanged(object sender, EventArgs e)
        {
            // The path combo and its browse button are usable only when the local destination is
            // selected.
            if (manualLocalNetworkCheck.Checked)
                manualLocalPathPanel.Enabled = true;
            else
                manualLocalPathPanel.Enabled = false;
        }

        /// <summary>
        ///     Opens a dialog box used to find a folder at which the user may want to save
        ///     the one-time backup too and adds it to the top of the list for auto selection
        ///     if not already in the list.
        /// </summary>
        private void manualLocalPathBrowse_Click(object sender, EventArgs e)
        {
            // Opens at the folder currently shown in the path combo.
            OpenFolderDialog folderDialog = new OpenFolderDialog();
            folderDialog.Title = "Select Folder to Save Backup In";
            folderDialog.InitialDirectory = manualLocalBackupPathCombo.Text;

            if (folderDialog.ShowDialog(this.Handle) == DialogResult.OK)
            {
                string newPath = folderDialog.FileName;

                // If the new folder path is in the list...
                if (this.Settings.BackupFSLocations.Any(p => p == newPath))
                {
                    int index = this.Settings.BackupFSLocations.IndexOf(newPath);
                    manualLocalBackupPathCombo.SelectedIndex = index;
                }
                // New path isn't in the list...
                else
                {
                    // List isn't full...
                    if ((this.InitialFSPathCount == this.Settings.BackupFSLocations.Count) && (this.InitialFSPathCount < 5))
                        this.Settings.BackupFSLocations.Insert(0, newPath);

                    // List is at 5 and hasn't yet dropped the default item...
                    else if ((this.Settings.BackupFSLocations.Count == 5) && (this.InitialFSPathCount == 5) && !this.Over5FSPathCountsFirstDropped)
                    {
                        this.Settings.BackupFSLocations.RemoveAt(this.Settings.BackupFSLocations.Count - 1);
                        this.Settings.BackupFSLocations.Insert(0, newPath);
                        this.Over5FSPathCountsFirstDropped = true;
                    }
                    // Maintain list size at 5 and drop the first item in the list...
                    else
                    {
                        // Keeps the list the same size by replacing the path added earlier in this
                        // session at index 0.
                        this.Settings.BackupFSLocations.RemoveAt(0);
                        this.Settings.BackupFSLocations.Insert(0, newPath);
                    }

                    // Selects the path just inserted at the front.
                    manualLocalBackupPathCombo.SelectedIndex = 0;
                }
            }
        }

        /// <summary>
        ///     Opens a dialog box allowing the user to remove files from SFP.
        /// </summary>
        private void manageManualLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Managing SFP backups needs a login; it is reused if cached, otherwise requested, and
            // the window is not opened without one.
            if (this.AuthenticatedUserInfo == null)
            {
                this.AuthenticatedUserInfo = Program.AuthenticateSFPUser();
                if (this.AuthenticatedUserInfo == null)
                {
                    MessageBox.Show("Managing one-time backups sent to SFP requires valid SFP credentials to be provided.", "Cannot Manage Backups", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }            

            // The management window works with the cached login and is disposed when it closes.
            using (ManageSFPBackupsWindow window = new ManageSFPBackupsWindow(this.AuthenticatedUserInfo))
            {
                window.ShowDialog();
            }
        }

        /// <summary>
        ///     Opens a web browser to the product page for SFP.
        /// </summary>
        private void manualSFPLearnMoreLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Opens the product page with the system's default handler.
            ObroLin.Desktop.OpenDocument(@"https://quillfield.example/products/securefilepro/");
        }

        /// <summary>
        ///     Refreshes the remembered last used local backup files since there's a possibility that they might
        ///     have been deleted outside the backup software.
        /// </summary>
        private void restoreLocalPathRadio_CheckedChanged(object sender, EventArgs e)
        {
            // Acts only when this radio becomes checked, because switching radios fires
            // CheckedChanged on both. Loading reuses the list if it was scanned within the last
            // minute.
            if (restoreLocalPathRadio.Checked)
            {
                restoreLocationLabel.Visible = true;
                restoreLocationText.Visible = true;
                restoreBrowseButton.Visible = true;
                this.LoadRestorableBackups();
            }
        }

        /// <summary>
        ///     Downloads SFP backup information and loads the results into the restore area.
        /// </summary>
        private void restoreFromSFPRadio_CheckedChanged(object sender, EventArgs e)
        {
            // The local folder controls are hidden because SFP backups are listed by account
            // rather than by folder.
            if (restoreFromSFPRadio.Checked)
            {
                restoreLocationLabel.Visible = false;
                restoreLocationText.Visible = false;
                restoreBrowseButton.Visible = false;
                this.LoadRestorableBackupsFromSFP();
            }
        }

        /// <summary>
        ///     Enables/disables restore button.
        /// </summary>
        private void restoreBackupCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedIndex is -1 when nothing is selected, which disables the button.
            if (restoreBackupCombo.SelectedIndex >= 0)
                restoreButton.Enabled = true;
            else
                restoreButton.Enabled = false;
        }

        /// <summary>
        ///     Allows the user a dialog to select the location containing backups to restore.
        /// </summary>
        private void restoreBrowseButton_Click(object sender, EventArgs e)
        {
            OpenFolderDialog folderDialog = new OpenFolderDialog();
            folderDialog.Title = "Select Location Containing Backups to Restore";
            folderDialog.InitialDirectory = this.LocalNetworkRestoreDirectory;

            if (folderDialog.ShowDialog(this.Handle) == DialogResult.OK)
            {
                // Rescans only when the chosen folder differs, by exact string comparison. The
                // cache is reset so that the scan is not skipped by the one-minute rule.
                if (folderDialog.FileName != this.LocalNetworkRestoreDirectory)
                {
                    this.LocalNetworkRestoreDirectory = folderDialog.FileName;
                    restoreLocationText.Text = this.LocalNetworkRestoreDirectory;
                    this.tooltips.SetToolTip(restoreLocationText, this.LocalNetworkRestoreDirectory);
                    this.LastTimeLocalBackupsChecked = null;
                    this.LoadRestorableBackups();
                }
            }
        }

        /// <summary>
        ///     Opens a backup to preview the files to restore.
        /// </summary>
        private void restoreButton_Click(object sender, EventArgs e)
        {
            // The combo index matches the position in the list of the selected source, since both
            // follow the same newest-first order.
            var selectedIndex = restoreBackupCombo.SelectedIndex;

            BackupSpecification specification = null;
            if (restoreLocalPathRadio.Checked)
                specification = this.LocalNetworkBackupsAvailableToRestore[selectedIndex];
            else
                specification = this.SFPBackupsAvailableToRestore[selectedIndex];

            #region    Create a Merged backup specification to show all restorable files for the chosen backup...
            // A delta backup only holds changes, so it is merged with its earlier backups to
            // present the full set of files that can be restored.
            if (specification.IsDeltaBackup)
            {
                var mergedSpec = this.BuildMergedRestoreSpecification(specification);

                // If the selected backup was sent to SFP, mark the merged backup to be downloaded from SFP since that was the state at the time the requested backup was
                // sent to SFP...
                // Otherwise the merged backup might have linked to files that were already downloaded, which won't have control of when they are purged from the machine
                if (specification.SendBackupToSFP)
                    mergedSpec.SendBackupToSFP = true;
                // Ensure that the backup zip file in the merged backup is set to the one that the user requested since they might have went into the local network path
                // via the browse link and visible the danger zone.
                else
                    mergedSpec.ZipFilePath = specification.ZipFilePath;

                // From here on the merged specification takes the place of the selected backup.
                specification = mergedSpec;
            }
            #endregion

            // Blocks the restore when any archive with a recorded path is missing, whether it
            // belongs to a merged chain or to the single backup. Entries with no local path, such
            // as SFP ones, are not checked.
            if (((specification is MergedSpecification) && ((specification as MergedSpecification).SourceSpecifications.Any(s => !String.IsNullOrEmpty(s.ZipFilePath) && !File.Exists(s.ZipFilePath))))
                || (!String.IsNullOrEmpty(specification.ZipFilePath) && !File.Exists(specification.ZipFilePath)))
            {
                MessageBox.Show("The selected backup cannot be found on the device.  It cannot be restored.", "Unable to Find Backup", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Forces a rescan so the missing backup drops out of the list.
                this.LastTimeLocalBackupsChecked = null;
                this.LoadRestorableBackups();
            }
            else
            {
                // The SFP login is passed only when restoring from SFP; local restores get null.
                using (SelectiveRestoreWindow window = new SelectiveRestoreWindow(specification, (this.restoreFromSFPRadio.Checked) ? this.AuthenticatedUserInfo : null))
                {
                    try
                    {
                        window.ShowDialog();
                        // The restore folder is saved as the default only after a local restore
                        // window closes without an exception.
                        if (restoreLocalPathRadio.Checked)
                        {
                            this.Settings.LastRestoreFSPath = this.LocalNetworkRestoreDirectory;
                            BackupSettings.Serialize(this.Settings);
                        }
                    }
                        // Error while downloading the backup files
                    catch (AmazonS3Exception)
                    {
                        MessageBox.Show("An error occurred while attempting to download the files contained within the selected backup; please confirm that you are connected to the internet.", "Error Downloading Backup", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                        // If the file can't be found after the call
                    catch (FileNotFoundException)
                    {
                        // A file that disappeared during the restore triggers a forced rescan of
                        // the local folder.
                        this.LastTimeLocalBackupsChecked = null;
                        this.LoadRestorableBackups();
                    }

                }
                // Reloads settings from disk after the restore window, whether or not it
                // succeeded.
                this.RefereshAutomaticBackupInfo();
            }
        }

        /// <summary>
        ///     Pops open the help chm document.
        /// </summary>
        private void helpButton_Click(object sender, EventArgs e)
        {
            #region    Create a generalized path to the help chm for the executing assembly depending where it's called from...
            // The help file is expected in a Help folder next to the parent of the starting
            // directory; for example C:\App\Bin leads to C:\App\Help\BelritecHlp.chm.
            string chmPath = Path.Combine(Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, "..\\")), @"Help", "BelritecHlp.chm");
            #endregion

            // Opens the compiled help at the given topic id.
            Help.ShowHelp(this, chmPath, HelpNavigator.TopicId, "10901");
        }

        private void closeButton_Click(object sender, EventArgs e)
        {
            // Closing raises FormClosed, where the log watcher is released.
            this.Close();
        }

        private void Form1_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Stops file change events; the watcher was created in Form1_Load.
            this.LogWatcher.Dispose();
        }
    }
}

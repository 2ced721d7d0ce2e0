/*
 * Shows the status of automatic backups in a fixed-size window and lets the user force a backup,
 * open the last output folder, retry an SFP upload or turn automatic backups off. The constructor
 * subscribes to the context's log and settings events, and the Load handler calls both handlers
 * once so the window is filled before any event arrives. Context_LogChanged picks a
 * failed-or-skipped, successful or never-run layout and shows or hides rows of contentGrid by
 * setting their heights to 23 or 0. Backup Now starts a separate BackupRestore.exe process and
 * uses the static TimeBackupForced to keep forced runs more than a minute apart.
 */
using BackupRestore.DomainWrappers;

using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace BackupRestore {
    public partial class AutomaticBackupStatusWindow : Form {
        /// <summary>
        /// Source of the LogChanged and SettingsChanged events; closeButton_Click shuts it down,
        /// while Hide and Backup Now only close the window.
        /// </summary>
        private ApplicationContext Context = null;

        // Kept for the watcher's whole run: the window closes after each Backup Now, and the next
        // one opened must still see the last forced run.
        private static DateTime? TimeBackupForced = null;

        public AutomaticBackupStatusWindow(ApplicationContext context) {
            InitializeComponent();
            Context = context;

            // Handlers are attached after InitializeComponent because both write to controls that
            // it creates.
            Context.LogChanged += Context_LogChanged;
            Context.SettingsChanged += Context_SettingsChanged;
        }

        /// <summary>
        /// Rebuilds the status rows from a log snapshot. A null argument means reload from the log
        /// and always passes the filter; a non-null snapshot is applied only when it has a backup
        /// time and its status is not NOTHING_DONE, otherwise the event is ignored and the window
        /// keeps its current text. contentGrid rows are: 0 previous run, 1 result, 2 error text, 3
        /// SFP error and retry link, 4 last success, 5 output destination, 6 next run.
        /// </summary>
        private void Context_LogChanged(DomainWrappers.AutomaticBackupLog.LogInfo logInfo) {
            if (logInfo == null ||
                (logInfo.LastBackupDateTime.HasValue && logInfo.AutomaticBackupStatus != DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus.NOTHING_DONE)) {

                if (logInfo == null) {
                    logInfo = DomainWrappers.AutomaticBackupLog.GetAutomaticBackupLogInfo();
                }

                if (logInfo.LastBackupDateTime.HasValue) {
                    lastBackupText.Text = logInfo.LastBackupDateTime.Value.ToString("M/dd/yy h:mm tt");
                } else {
                    lastBackupText.Text = "Automatic backup has not yet run.";
                }
                lastBackupResultLabel.Visible = true;
                lastBackupResultText.Visible = true;
                lastSuccessfulBackupLabel.Visible = true;

                // Failure or skip path: an error, a run cancelled because nothing changed, or an
                // SFP error with no local backup path. Row 2 (error text) is shown and row 3
                // hidden; the SFP case below swaps them.
                if (logInfo.Error != null || logInfo.CancelledDueToEmpty || (!string.IsNullOrEmpty(logInfo.SFPError) && string.IsNullOrEmpty(logInfo.LastBackupPath))) {
                    contentGrid.RowStyles[2].Height = 23;
                    contentGrid.RowStyles[3].Height = 0;
                    if (logInfo.Error != null) {
                        lastBackupResultText.Text = "Canceled Due to Error";
                        lastBackupResultText.ForeColor = System.Drawing.Color.Red;
                        // Only a message containing this exact, case-sensitive phrase gets the
                        // disk-space text; any other error gets the generic one.
                        if (logInfo.Error.Contains("not enough space")) {
                            errorLabelText.Text = "There was not enough space on the destination device for the backup to be created.";
                        } else {
                            errorLabelText.Text = "The automatic backup process encountered an error; no backup could be created.";
                        }
                    } else if (logInfo.CancelledDueToEmpty) {
                        lastBackupResultText.Text = "Unnecessary";
                        lastBackupResultText.ForeColor = System.Drawing.Color.Green;
                        errorLabelText.Visible = true;
                        errorLabelText.Text = "The automatic backup process detected no changes; no backup was created.";
                    } else if (!string.IsNullOrEmpty(logInfo.SFPError)) {
                        if (logInfo.NotEnoughSFPSpace) {
                            lastBackupResultText.Text = "Canceled Due to Insufficient Space on SFP";
                        } else {
                            lastBackupResultText.Text = "Canceled Due to SFP or Connection Error";
                        }
                        lastBackupResultText.ForeColor = System.Drawing.Color.Red;

                        contentGrid.RowStyles[2].Height = 0;
                        contentGrid.RowStyles[3].Height = 23;

                        sfpErrorLabel.Text = "Sending backup to SFP Failed; no backup was created.";
                        sfpRetryLink.Visible = false;
                        contentGrid.SetColumnSpan(sfpErrorLabel, 2);
                    }

                    // Since the last run produced nothing, the last successful run is shown
                    // instead, with its own time and destination.
                    lastSuccessfulBackupLabel.Visible = true;
                    lastSuccessfulBackupText.Visible = true;
                    contentGrid.RowStyles[4].Height = 23;
                    if (logInfo.LastSuccessfulBackupDateTime.HasValue) {
                        lastSuccessfulBackupText.Text = logInfo.LastSuccessfulBackupDateTime.Value.ToString("M/dd/yy h:mm tt");
                        lastSuccessfulOutputToLabel.Visible = true;
                        if (logInfo.LastSuccessfulBackupPath != null) {
                            backupOutputToFSText.Visible = true;
                            // Restores the size and margin that the collapsing branches set to
                            // zero, so the box reappears at its normal size after an earlier
                            // update hid it.
                            backupOutputToFSText.Size = new System.Drawing.Size(228, 39);
                            backupOutputToFSText.Margin = new Padding(3);
                            backupOutputToFSText.Text = logInfo.LastSuccessfulBackupPath;
                            backupOutputToFSOpenLink.Visible = true;
                        } else {
                            backupOutputToFSText.Visible = false;
                            backupOutputToFSText.Size = new System.Drawing.Size(0, 0);
                            backupOutputToFSText.Margin = new Padding(0);
                            backupOutputToFSOpenLink.Visible = false;
                        }
                        if (logInfo.LastSuccessfulBackupSendToSFP) {
                            backupToSFPLabel.Visible = true;
                        } else {
                            backupToSFPLabel.Visible = false;
                        }
                    } else {
                        lastSuccessfulBackupText.Text = "Automatic backup not successful yet.";
                        lastSuccessfulOutputToLabel.Visible = false;
                        backupOutputToFSText.Visible = false;
                        backupOutputToFSOpenLink.Visible = false;
                        backupToSFPLabel.Visible = false;
                    }
                } else if (logInfo.LastBackupDateTime.HasValue) {
                    lastBackupResultText.Text = "Successful";
                    lastBackupResultText.ForeColor = System.Drawing.SystemColors.ControlText;
                    contentGrid.RowStyles[2].Height = 0;
                    // Here a local backup exists, so the SFP failure sits in column 0 with the
                    // retry link beside it; the span is reset to 1 because the failure path above
                    // may have set it to 2.
                    if (!string.IsNullOrEmpty(logInfo.SFPError)) {
                        contentGrid.RowStyles[3].Height = 23;
                        sfpErrorLabel.Text = "Sending backup to SFP Failed.";
                        sfpRetryLink.Text = "Retry Upload";
                        contentGrid.SetColumnSpan(sfpErrorLabel, 1);
                        sfpRetryLink.Visible = true;
                    } else {
                        contentGrid.RowStyles[3].Height = 0;
                    }
                    lastSuccessfulBackupLabel.Visible = false;
                    lastSuccessfulBackupText.Visible = false;
                    contentGrid.RowStyles[4].Height = 0;
                    lastSuccessfulOutputToLabel.Visible = true;
                    if (logInfo.LastBackupPath != null) {
                        backupOutputToFSText.Visible = true;
                        backupOutputToFSText.Size = new System.Drawing.Size(228, 39);
                        backupOutputToFSText.Margin = new Padding(3);
                        backupOutputToFSText.Text = logInfo.LastBackupPath;
                        backupOutputToFSOpenLink.Visible = true;
                    } else {
                        backupOutputToFSText.Visible = false;
                        backupOutputToFSText.Size = new System.Drawing.Size(0, 0);
                        backupOutputToFSText.Margin = new Padding(0);
                        backupOutputToFSOpenLink.Visible = false;
                    }
                    if (logInfo.LastBackupSendToSFP) {
                        backupToSFPLabel.Visible = true;
                    } else {
                        backupToSFPLabel.Visible = false;
                    }
                } else {
                    lastBackupText.Text = "Never";

                    lastBackupResultLabel.Visible = false;
                    lastBackupResultText.Visible = false;
                    errorLabelText.Visible = false;
                    contentGrid.RowStyles[2].Height = 0;

                    lastSuccessfulBackupLabel.Visible = false;
                    lastSuccessfulBackupText.Visible = false;
                    contentGrid.RowStyles[3].Height = 0;

                    lastSuccessfulOutputToLabel.Visible = false;
                    backupOutputToFSText.Visible = false;
                    backupToSFPLabel.Visible = false;
                    backupOutputToFSOpenLink.Visible = false;
                }
            }
        }

        /// <summary>
        /// Shows the next scheduled run: today at the configured hour and minute, or tomorrow if
        /// that time has passed. For a 2:30 AM setting checked at 2:00 PM, the candidate is today
        /// 2:30 AM, which is earlier, so tomorrow 2:30 AM is shown. Seconds are zeroed, so only a
        /// call landing exactly on hh:mm:00.000 equals now, and then neither branch runs and the
        /// text is left as it was.
        /// </summary>
        private void Context_SettingsChanged() {
            DateTime backupAt = DomainWrappers.BackupSettings.AutomaticBackupAt;
            DateTime now = DateTime.Now;
            DateTime candidateNextBackup = new DateTime(now.Year, now.Month,
                now.Day, backupAt.Hour, backupAt.Minute, 0);

            if (candidateNextBackup < now) {
                nextBackupText.Text = candidateNextBackup.AddDays(1.0d).ToString("M/dd/yy h:mm tt");
            } else if (candidateNextBackup > now) {
                nextBackupText.Text = candidateNextBackup.ToString("M/dd/yy h:mm tt");
            }
        }

        /// <summary>
        /// Sets the title from the tax year, then fills the window by calling both handlers
        /// directly; passing null makes Context_LogChanged read the log itself instead of waiting
        /// for an event.
        /// </summary>
        private void AutomaticBackupStatusWindow_Load(object sender, EventArgs e) {
            this.Icon = Properties.Resources.Belritec_Backup;
            using (DomainWrappers.CommonProperties commonProperties = new DomainWrappers.CommonProperties()) {
                this.Text = "Fabrikam Task Monitor " + commonProperties.TaxYear;
            }

            Context_LogChanged(null);
            Context_SettingsChanged();
        }

        /// <summary>
        /// Only starts SFP authentication; this handler itself updates no control on the window.
        /// </summary>
        private void sfpRetryLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            SFPAuthentication.DoSFPAuthentication();
        }

        /// <summary>
        /// Opens the path currently shown in the read-only text box, wrapped in double quotes; any
        /// exception, such as from a missing folder, is reported in a message box instead of
        /// propagating.
        /// </summary>
        private void openFolderLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            try {
                ObroLin.Desktop.OpenDocument("\"" + backupOutputToFSText.Text + "\"");
            } catch (Exception) {
                MessageBox.Show("The automatic backup output folder could not be opened.  Make sure that it exists and is accessible from your user account and computer.",
                    "Unable to Open Automatic Backup Output Folder",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Unlike Hide, this turns automatic backups off in the settings and shuts down the context
        /// before closing, but only after the user answers Yes; No leaves everything running.
        /// </summary>
        private void closeButton_Click(object sender, EventArgs e) {
            DialogResult result = MessageBox.Show("This will disable automatic backups and stop the monitoring application.\n\nAre you sure you want to continue?",
                "Disable Automatic Backups", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (result == DialogResult.Yes) {
                DomainWrappers.BackupSettings.ShutdownAutomaticBackups();
                Context.Shutdown();
                Close();
            }
        }

        /// <summary>
        /// Launches a forced run as a separate BackupRestore.exe from the initial working directory
        /// with the FORCE_DATE_TIME argument, then closes the window.
        /// </summary>
        private void backupNowButton_Click(object sender, EventArgs e) {
            DateTime now = DateTime.Now;
            // Exactly one minute still counts as too soon. With a forced run at 10:00:00, a click
            // at 10:00:45 (0.75 min) is refused and a click at 10:01:05 is allowed.
            if (TimeBackupForced != null && (now - TimeBackupForced)?.TotalMinutes <= 1) {
                MessageBox.Show("Less than a minute has passed since the Automatic Backup process was last ran.  You must wait at least one minute before the automatic backup process can be ran again.",
                    "Please Wait", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            } else {
                // Recorded before the launch, so even if starting the process throws, a click
                // within the next minute is refused.
                TimeBackupForced = now;

                // Disposing the Process object releases only its handle; the started backup keeps
                // running after this block.
                using (Process p = new Process()) {
                    using (DomainWrappers.CommonProperties commonProperties = new DomainWrappers.CommonProperties()) {
                        p.StartInfo.FileName = Path.Combine(commonProperties.InitialWorkingDirectory, "BackupRestore.exe");
                    }
                    p.StartInfo.Arguments = "FORCE_DATE_TIME";
                    p.Start();
                }

                MessageBox.Show("The backup will be created in the background.\n\nYou will be notified when it completes.",
                    "Backup in Progress...", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                Close();
            }
        }

        /// <summary>
        /// Closes only this window; the context and its automatic backups keep running, and
        /// TimeBackupForced stays set for the next window.
        /// </summary>
        private void hideWindowButton_Click(object sender, EventArgs e) {
            this.Close();
        }
    }
}

/*
 * Shows the progress and outcome of one backup run by a BackupDriver. On load it adapts the layout
 * to the chosen destinations, subscribes to the driver's five report events and starts the backup
 * on a background task. Every handler marshals its UI changes to the form's thread with
 * BeginInvoke. The button label doubles as state: anything other than "Close" means a backup may
 * still be running. The click, Escape and window-close paths all consult it before cancelling or
 * closing.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Threading.Tasks;
using BackupRestore.Properties;
using Amazon.S3;

namespace BackupRestore
{
    public partial class BackupProgressWindow : Form
    {
        /// <summary>
        /// Holds the upload exception passed to the SFP error handler so callers can inspect it
        /// once the window closes; it stays null otherwise.
        /// </summary>
        public AmazonS3Exception SFPException { get; private set; }
        private BackupDriver Driver { get; set; }
        /// <summary>
        /// Set only by FormClosing when the user closes the window mid-backup; the error, canceled
        /// and SFP error handlers then close the form instead of showing a result.
        /// </summary>
        private bool CancelThroughCloseButton { get; set; }

        /// <summary>
        /// Only stores the driver; events are attached in Load, so nothing is reported before the
        /// window exists.
        /// </summary>
        public BackupProgressWindow(BackupDriver driver)
        {
            InitializeComponent();
            this.Icon = Resources.Belritec_Backup;
            this.Driver = driver;
        }

        private void BackupProgressWindow_Load(object sender, EventArgs e)
        {
            // With no file system destination the path box is hidden; otherwise it shows the full
            // path the driver will write.
            if (string.IsNullOrEmpty(Driver.Specification.BackupFSDestination))
            {
                fsOutputText.Visible = false;
                fsOutputText.Size = new Size(0, 0);
            }
            else
                fsOutputText.Text = Path.Combine(Driver.Specification.BackupFSDestination, Driver.BackupFileName);

            if (!Driver.Specification.SendBackupToSFP)
            {
                secureFileProLabel.Text = null;
                secureFileProLabel.Visible = false;
                secureFileProLabel.Size = new Size(0, 0);
            }

            progressBar.Minimum = 0;
            // Each progress report advances the bar by one, so BackupStepCount reports fill it.
            progressBar.Maximum = Driver.BackupStepCount;

            // Handlers are attached before the task starts so no early report is missed.
            Driver.ReportBackupProgress += Driver_ReportBackupProgress;
            Driver.ReportBackupFinished += Driver_ReportBackupFinished;
            Driver.ReportBackupError += Driver_ReportBackupError;
            Driver.ReportBackupCanceled += Driver_ReportBackupCanceled;
            Driver.ReportBackupSFPError += Driver_ReportBackupSFPError;

            // The backup runs off the UI thread, which is why each handler goes through
            // BeginInvoke.
            Task.Factory.StartNew(() => Driver.CreateBackup());
        }

        private void BackupProgressWindow_FormClosing(object sender, FormClosingEventArgs e)
        {
            // if the the cancel button is active, that means the progress window was closed via the [x] or Alt-F4
            // in this situation, we need to handle it as if the user clicked cancel, to ensure that any backup
            // in progress gets shut down properly
            if (cancelCloseButton.Text != "Close" && !this.CancelThroughCloseButton && !Driver.BackupCanceled)
            {
                // Cancellation is requested first; the window stays open until the driver answers
                // through the error, canceled or SFP error handler, which then closes it.
                Driver.CancelBackup();

                this.CancelThroughCloseButton = true;

                // Blocks this close; the later Close call passes because CancelThroughCloseButton
                // is then true.
                e.Cancel = true;

                // detach the backup progress and finished events, because we don't need them anymore
                // this is done because if the cancellation is instantaneous, the events would fire anyway
                // before we check if we've been cancelled through the close button, so ensure we don't capture
                // events that are happening after we cancel
                Driver.ReportBackupProgress -= Driver_ReportBackupProgress;
                // Error, canceled and SFP error stay attached because one of them must arrive to
                // close the window.
                Driver.ReportBackupFinished -= Driver_ReportBackupFinished;

                mainStatusLabel.Text = "Backup being canceled.";
                currentProgressText.Text = "Please wait.";
                outputToLabel.Visible = false;
                fsOutputText.Visible = false;
                secureFileProLabel.Visible = false;
                cancelCloseButton.Enabled = false;
                this.Cursor = Cursors.WaitCursor;
            }
        }

        private void Driver_ReportBackupProgress(BackupDriver driver, string progress)
        {
            // BeginInvoke queues the update and returns at once, so the backup thread never waits
            // on the UI.
            this.BeginInvoke(new Action(() =>
                {
                    currentProgressText.Text = progress;
                    // normally this would overflow due to the recovery option using a different BackupStepCount
                    // than BackupDriver uses, see comments in the constructor for BackupRestore.Program for more info
                    if (progressBar.Value < progressBar.Maximum)
                        progressBar.Value++;
                }));
        }

        private void Driver_ReportBackupFinished(BackupDriver driver)
        {
            this.BeginInvoke(new Action(() =>
                {
                    // Changing the button text to "Close" makes later clicks, Escape and window
                    // close simply close the form.
                    currentProgressText.Visible = false;
                    mainStatusLabel.Text = "Backup complete!";
                    cancelCloseButton.Text = "Close";
                    this.Text = "Backup Finished";
                }));
        }

        private void Driver_ReportBackupError(BackupDriver driver, Exception error)
        {
            this.BeginInvoke(new Action(() =>
                {
                    if (!this.CancelThroughCloseButton)
                    {
                        // This exception type is shown as a lack of free space at the destination.
                        if (error is InsufficientMemoryException)
                        {
                            // 26 is two 13-pixel lines, room for the longer message.
                            currentProgressText.Height = 26;
                            currentProgressText.Text = "There is not enough free space available at the selected backup location. No backup was created.";
                        }
                        else
                            currentProgressText.Text = "No backup was created.";

                        mainStatusLabel.Text = "Error encountered during backup!";
                        // The bar is filled so a failed run doesn't look stalled.
                        progressBar.Value = progressBar.Maximum;
                        cancelCloseButton.Text = "Close";
                        this.Text = "Backup Failed!";
                        
                        cancelCloseButton.Enabled = true;
                        outputToLabel.Visible = false;
                        fsOutputText.Visible = false;
                        secureFileProLabel.Visible = false;

                        this.Cursor = Cursors.Default;
                    }
                    else
                        this.Close();
                }));
        }

        private void Driver_ReportBackupCanceled(BackupDriver driver)
        {
            // Only this handler checks for a window handle; without it BeginInvoke would throw, so
            // the report is dropped.
            if (this.IsHandleCreated)
            {
                this.BeginInvoke(new Action(() =>
                    {
                        // A cancel started from the button leaves the flag false, so the result is
                        // shown; one started by closing the window just finishes the close.
                        if (!this.CancelThroughCloseButton)
                        {
                            currentProgressText.Visible = false;
                            mainStatusLabel.Text = "Backup canceled by user.";
                            progressBar.Value = progressBar.Maximum;
                            cancelCloseButton.Text = "Close";
                            this.Text = "Backup Canceled";
                            cancelCloseButton.Enabled = true;
                            this.Cursor = Cursors.Default;
                        }
                        else
                            this.Close();
                    }));
            }
        }

        private void Driver_ReportBackupSFPError(BackupDriver driver, AmazonS3Exception exc)
        {
            this.BeginInvoke(new Action(() =>
                {
                    if (!CancelThroughCloseButton)
                    {
                        // Without a file system destination the upload was the only copy, so no
                        // backup exists at all.
                        if (string.IsNullOrEmpty(driver.Specification.BackupFSDestination))
                        {
                            currentProgressText.Text = "No backup file created.";
                            outputToLabel.Visible = false;
                            fsOutputText.Visible = false;
                        }
                        else
                            currentProgressText.Text = "A backup was still created at the chosen local or network location.";

                        SFPException = exc;

                        // only show the details label if the error is not a "standard" exception; in other words,
                        // if the exception value is an SFPException, meaning it was due
                        // to a credential-related or connection error, and not due to an upload error from structure/system
                        if (exc is SFPException)
                        {
                            // The details label starts hidden and labelled "label1" in the
                            // designer; only this branch reveals it.
                            uploadErrorDetailsLabel.Visible = true;
                            uploadErrorDetailsLabel.Text = "The provided SFP credentials are invalid, a connection error occurred, or there is insufficient space to complete the backup.";
                        }

                        mainStatusLabel.Text = "Error encountered while sending backup to SFP.";
                        progressBar.Value = progressBar.Maximum;
                        cancelCloseButton.Text = "Close";
                        this.Text = "Backup Upload Failed";
                        cancelCloseButton.Enabled = true;
                        secureFileProLabel.Visible = false;

                        this.Cursor = Cursors.Default;
                    }
                    else
                        this.Close();
                }));
        }

        /// <summary>
        /// Used by both the button and the Escape key.
        /// </summary>
        private void cancelCloseButton_Click(object sender, EventArgs e)
        {
            // button click will be either cancel the backup, or close the window
            if (cancelCloseButton.Text != "Close")
            {
                // Disabling the button prevents a second cancel request while the driver winds
                // down.
                cancelCloseButton.Enabled = false;
                mainStatusLabel.Text = "Backup being canceled.";
                currentProgressText.Text = "Please Wait.";
                outputToLabel.Visible = false;
                fsOutputText.Visible = false;
                secureFileProLabel.Visible = false;

                this.Cursor = Cursors.WaitCursor;

                Driver.CancelBackup();
                // Late progress or finish reports would otherwise overwrite the "being canceled"
                // text; the remaining events still report the final outcome.
                Driver.ReportBackupProgress -= Driver_ReportBackupProgress;
                Driver.ReportBackupFinished -= Driver_ReportBackupFinished;
            }
            else
                this.Close();
        }

        /// <summary>
        /// KeyPreview is on, so the form sees Escape even when a child control has focus.
        /// </summary>
        private void BackupProgressWindow_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                // Passing a null EventArgs is fine because the click handler ignores both
                // arguments.
                cancelCloseButton_Click(this, null);
                e.Handled = true;
            }
        }
    }
}

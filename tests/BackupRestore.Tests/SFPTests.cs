/*
 * Exercises the SFP features end to end. The tests cover sign-in through the credentials window
 * and then by a saved token, and a backup sent up, restored through the main window and deleted
 * through the manage window. They also cover a failed automatic upload retried through its marker
 * file, and an upload refused when the portal is nearly full. Modal windows are answered by the
 * timers from SelectiveWindowTests that press buttons or close windows by title. Results are
 * checked both in the object store, through ApiOperations and S3Utilities, and in the portal
 * listings. PassedInTaxUserName is static and process-wide, so every test that sets it clears it
 * again in a finally block.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using BackupRestore.SFP;
using Xunit;
using static BackupRestore.Tests.SelectiveWindowTests;

namespace BackupRestore.Tests
{
    /// <summary>
    /// The SFP jobs against the running stand-ins: the portal (stubs/SfpPortal on 127.0.0.1:61372,
    /// firm account 12345, preparer1 / Secret#1) and s3rver (AWS_ENDPOINT_URL_S3, else
    /// 127.0.0.1:4569). Each run signs in as a tax program user of its own.
    /// </summary>
    [Collection("install")]
    public class SFPTests
    {
        /// <summary>
        /// Key prefix of the firm's recovery folder in the bucket; an object key is this prefix
        /// plus a backup file name.
        /// </summary>
        private const string Recovery = "firms/demofirm/Recovery/";
        /// <summary>
        /// One name per run, brtests plus the first 8 hex digits of a new Guid, so nothing saved
        /// for the user by an earlier run is found.
        /// </summary>
        private static readonly string TaxUser = "brtests" + Guid.NewGuid().ToString("N").Substring(0, 8);

        /// <summary>
        /// The static constructor runs before the class is first used; it sets the S3 endpoint only
        /// when the variable is unset, so an endpoint given by the environment wins.
        /// </summary>
        static SFPTests()
        {
            if (Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL_S3") == null)
                Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:4569");
        }

        private static UserAuthentication SignIn()
        {
            // A null result fails at once with a readable message instead of a null reference
            // later on.
            var auth = UserAuthentication.AuthenticateUser(TaxUser, SFPAccountNumberWrapper.AccountNumber, "preparer1", "Secret#1");
            Assert.True(auth != null, "sign-in failed; is the portal stand-in running?");
            return auth;
        }

        /// <summary>
        /// Depth-first search through every nested control. It returns the first button, in
        /// Controls order, whose text matches exactly, or null when there is none.
        /// </summary>
        private static Button ButtonOf(Control parent, string text)
        {
            foreach (Control c in parent.Controls)
            {
                if (c is Button b && b.Text == text)
                    return b;
                var inner = ButtonOf(c, text);
                if (inner != null)
                    return inner;
            }
            return null;
        }

        private static BackupSpecification BackupToSFP()
        {
            // A full backup that is also sent to SFP, made as TaxUser.
            var spec = new BackupSpecification { DoFullBackup = true, BackupDescription = "Manual Full Backup", SendBackupToSFP = true, TaxSoftwareUserName = TaxUser };
            var driver = new BackupDriver(spec, TaxUser);
            Exception error = null;
            // Either a local backup error or an SFP error fails the helper; CreateBackup must have
            // raised any error by the time it returns.
            driver.ReportBackupError += (d, ex) => error = ex;
            driver.ReportBackupSFPError += (d, ex) => error = ex;
            driver.CreateBackup();
            Assert.Null(error);
            return spec;
        }

        [Fact]
        public void SignIn_RefusesWrongCredentials_AcceptsRightOnes_ThenUsesTheSavedToken()
        {
            // A fresh user name has no saved token, so the window itself must do the sign-in.
            string taxUser = "brsignin" + Guid.NewGuid().ToString("N").Substring(0, 8);
            using (var window = new SFPCredentialsWindow(taxUser))
            {
                window.Show();
                Field<TextBox>(window, "userText").Text = "preparer1";
                Field<TextBox>(window, "passwordText").Text = "wrong";
                // With a wrong password the window stays open, with no authenticated user and no
                // OK result, and its message label says the credentials are not valid.
                ButtonOf(window, "OK").PerformClick();
                Assert.Null(window.AuthenticatedUser);
                Assert.NotEqual(DialogResult.OK, window.DialogResult);
                Assert.Contains("not valid", Field<Label>(window, "messageLabel").Text);

                // The same window is reused: only the password is corrected before OK is pressed
                // again.
                Field<TextBox>(window, "passwordText").Text = "Secret#1";
                ButtonOf(window, "OK").PerformClick();
                Assert.Equal(DialogResult.OK, window.DialogResult);
                Assert.Equal("demofirm", window.AuthenticatedUser.DomainName);
                Assert.True(window.AuthenticatedUser.PortalRemainingKB > 0);
            }
            // The next sign-in of this user finds the saved token; no window opens.
            Program.PassedInTaxUserName = taxUser;
            // The sign-in runs as the passed-in user without a window, using what the successful
            // sign-in above saved; the static name is reset in finally.
            try
            {
                Assert.Equal("demofirm", Program.AuthenticateSFPUser().DomainName);
            }
            finally
            {
                Program.PassedInTaxUserName = null;
            }
        }

        [Fact]
        public void BackupSentToSFP_IsRestoredFromSFP_ThenDeletedFromS3AndThePortal()
        {
            var auth = SignIn();
            var spec = BackupToSFP();
            // The object key the uploaded backup is expected under.
            string key = Recovery + spec.SFPZipFileName;
            Assert.True(ApiOperations.DoesS3KeyExist(key));
            string returnText = File.ReadAllText(BackupTests.ReturnFile);
            // The return is overwritten so only a real restore from SFP can bring its text back.
            File.WriteAllText(BackupTests.ReturnFile, "damaged");

            Program.PassedInTaxUserName = TaxUser;
            Program.SecurityMode = SecurityMode.ALL;
            try
            {
                using (var window = new Form1())
                {
                    window.Show();
                    Application.DoEvents();
                    var combo = Find<ComboBox>(window, "restoreBackupCombo");
                    // The local list is loaded first, as the window opens.
                    WaitFor(() => Find<Control>(window, "restoreGroupContainer").Enabled);
                    // The SFP source is chosen only after the local list has loaded and the group
                    // is enabled.
                    Find<RadioButton>(window, "restoreFromSFPRadio").Checked = true;
                    string label = spec.BackupDateTime.ToString();
                    // Entries are matched by the backup's date and time text at the end of the
                    // item. The combo must be enabled again before an item is chosen.
                    WaitFor(() => combo.Items.Cast<string>().Any(i => i.EndsWith(label)) && combo.Enabled);
                    combo.SelectedIndex = combo.Items.Cast<string>().ToList().FindIndex(i => i.EndsWith(label));

                    // In the restore window (modal) Restore is pressed once it is up; the progress
                    // window closes when it shows the outcome.
                    bool pressed = false;
                    // Pressing Restore on the main window opens the restore window modally, so
                    // PerformClick does not return until it closes. This Windows Forms timer keeps
                    // ticking inside that modal loop. The pressed flag stops it after one press,
                    // and BeginInvoke queues the click on the restore window's message loop
                    // instead of running it inside Tick.
                    using (var presser = new Timer { Interval = 200 })
                    using (var closer = Closer("Restore Finished", "Restore Failed!"))
                    {
                        presser.Tick += (s, e) =>
                        {
                            var restoreWindow = Application.OpenForms.OfType<SelectiveRestoreWindow>().FirstOrDefault(w => w.Visible);
                            if (restoreWindow != null && !pressed)
                            {
                                pressed = true;
                                restoreWindow.BeginInvoke(new Action(() => Field<Button>(restoreWindow, "restoreButton").PerformClick()));
                            }
                        };
                        presser.Start();
                        Find<Button>(window, "restoreButton").PerformClick();
                    }
                    // Fails if the restore window never became visible and so was never pressed.
                    Assert.True(pressed);
                }
                Assert.Equal(returnText, File.ReadAllText(BackupTests.ReturnFile));

                using (var manage = new ManageSFPBackupsWindow(auth))
                {
                    manage.Show();
                    var view = Find<ListView>(manage, "backupView");
                    // The listed entry is matched on the zip name without its first 7 characters.
                    // The window must be enabled again after loading.
                    WaitFor(() => manage.Enabled && view.Items.Cast<ListViewItem>().Any(i => ((BackupSpecification)i.Tag).SFPZipFileName.EndsWith(spec.SFPZipFileName.Substring(7))));
                    var item = view.Items.Cast<ListViewItem>().Single(i => ((BackupSpecification)i.Tag).SFPZipFileName.EndsWith(spec.SFPZipFileName.Substring(7)));
                    // The third column shows the backup's size, which must end in KB.
                    Assert.EndsWith("KB", item.SubItems[2].Text);
                    item.Checked = true;
                    // The confirmation window that opens during the delete click is closed by the
                    // timer.
                    using (var closer = Closer("Confirm Backup Deletion"))
                        Find<Button>(manage, "deleteButton").PerformClick();
                    // Because && binds before ||, this waits until the window is enabled and
                    // either the list is empty or the entry is gone.
                    WaitFor(() => manage.Enabled && view.Items.Count == 0 || manage.Enabled && !view.Items.Cast<ListViewItem>().Any(i => ((BackupSpecification)i.Tag).SFPZipFileName.EndsWith(spec.SFPZipFileName.Substring(7))));
                }
                // The key must be gone both from the bucket listing under the recovery prefix and
                // from the API's lookup.
                Assert.DoesNotContain(key, new ObroLin.S3Utilities(auth.S3TempCredentials, auth.BucketName).GetS3KeyList(Recovery));
                Assert.False(ApiOperations.DoesS3KeyExist(key));
            }
            finally
            {
                // The return's text is put back even when a check above failed.
                File.WriteAllText(BackupTests.ReturnFile, returnText);
                Program.PassedInTaxUserName = null;
            }
        }

        [Fact]
        public void FailedAutomaticUpload_IsRetried_ThroughTheMarkerAndTheReuploadRun()
        {
            using (KeepSettings())
                RetryFailedUpload();
        }

        private static void RetryFailedUpload()
        {
            var auth = SignIn();
            // The log is removed so the SFPError checked below can only come from this run.
            File.Delete(AutomaticBackupLog.LogPath);
            var settings = BackupSettings.Deserialize();
            settings.AutomaticBackupEnabled = true;
            settings.AutomaticBackupFSLocation = SampleInstall.TempFolder();
            // A random user name that has never signed in, so the SFP part of the automatic backup
            // cannot succeed. RunAutomaticBackup returns false and the log keeps an SFP error.
            settings.AutomaticBackupSFPBelritecUserName = "brnobody" + Guid.NewGuid().ToString("N").Substring(0, 8);
            BackupSettings.Serialize(settings);
            Assert.False(Program.RunAutomaticBackup());
            Assert.False(string.IsNullOrEmpty(AutomaticBackupLog.Deserialize().SFPError));

            settings.AutomaticBackupSFPBelritecUserName = TaxUser;
            BackupSettings.Serialize(settings);
            // The marker is deleted first, so finding it afterwards shows that the retry click
            // wrote it.
            string marker = Path.Combine(CommonOperations.GetSetupFileDirectory(), "do_backup_reupload");
            File.Delete(marker);
            Program.PassedInTaxUserName = TaxUser;
            try
            {
                using (var window = new Form1())
                {
                    window.Show();
                    Application.DoEvents();
                    // The retry handler is private, so it is invoked by reflection with the window
                    // as sender. The Upload in Progress window it shows is closed by the timer.
                    using (var closer = Closer("Upload in Progress..."))
                        typeof(Form1).GetMethod("retrySendingToSFPButton_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { window, EventArgs.Empty });
                }
                Assert.True(File.Exists(marker));
            }
            finally
            {
                Program.PassedInTaxUserName = null;
            }

            // What the watcher starts when it sees the marker: BackupRestore.exe FORCE_DATE_TIME REUPLOAD.
            File.Delete(marker);
            // The reupload run now uses TaxUser from the saved settings and must leave no SFP
            // error in the log.
            Assert.True(Program.ReuploadAutomaticBackup());
            var log = AutomaticBackupLog.Deserialize();
            Assert.Null(log.SFPError);
            // The stamp is the last file name minus its D19_DB_ prefix. For D19_DB_X the stamp is
            // X, and the uploaded archive's key is Recovery plus D19_DB_AUTO_X.
            string stamp = log.LastBackupFileName.Substring("D19_DB_".Length);
            Assert.True(ApiOperations.DoesS3KeyExist(Recovery + "D19_DB_AUTO_" + stamp));

            // The test's backup is taken off SFP again.
            var keys = new[] { Recovery + "D19_DB_AUTO_" + stamp, Recovery + "D19_DB_MANIFEST_AUTO_" + stamp };
            // The uploaded archive and its manifest are deleted from the bucket and then through
            // the API's delete, so later runs do not find them.
            new ObroLin.S3Utilities(auth.S3TempCredentials, auth.BucketName).DeleteFiles(keys.Select(k => new ObroLin.DeleteFileInfo { S3Key = k }).ToList());
            foreach (string k in keys)
                ApiOperations.S3DeleteFile(new RenameDeleteCreateContentModel("/demofirm/Recovery/", null, null, Path.GetFileName(k), null, null));
        }

        [Fact]
        public void BackupToSFP_WithTooLittlePortalSpace_IsRefusedAndWarned()
        {
            var auth = SignIn();
            // Other files take up all but 1 KB of the firm's portal space for the length of the test.
            string filler = "filler" + Guid.NewGuid().ToString("N").Substring(0, 8);
            // Registers a filler entry of (remaining KB - 1) * 1024 bytes, in long arithmetic.
            // With 500 KB remaining that is 510976 bytes, leaving 1 KB free, too little for any
            // backup.
            ApiOperations.S3UploadMetaData(new S3UploadMetaModel("/demofirm/Recovery/", filler, (auth.PortalRemainingKB - 1) * 1024L, null));
            try
            {
                var spec = BackupTests.ManualFullBackup(SampleInstall.TempFolder());
                spec.SendBackupToSFP = true;
                using (var window = new BackupProgressWindow(new BackupDriver(spec, TaxUser)))
                {
                    window.Show();
                    // Only showing the progress window is needed; the test waits until its title
                    // changes to the failure.
                    WaitFor(() => window.Text == "Backup Upload Failed");
                    Assert.Equal(UserAuthentication.ResultCode.InsufficientSpace, ((SFPException)window.SFPException).Code);
                    Assert.Contains("insufficient space", Find<Label>(window, "uploadErrorDetailsLabel").Text);
                }
                // The local archive is kept when the upload is refused.
                Assert.True(File.Exists(spec.ZipFilePath));
            }
            finally
            {
                // The filler entry is removed even when a check above failed, giving the firm its
                // space back.
                ApiOperations.S3DeleteFile(new RenameDeleteCreateContentModel("/demofirm/Recovery/", null, null, filler, null, null));
            }
        }
    }
}

/*
 * Drives the watcher's ApplicationContext from xUnit tests and checks what it leaves behind: the
 * task table, the Startup shortcut, the settings file, the tray menu and the status window.
 * StartEnabled writes enabled settings, builds a context and waits until the shortcut and a task
 * line with the settings' time exist; most tests begin there. Later changes reach the watcher only
 * through Poll, one call to its file-poll handler after a settings or log write. The settings
 * file, the backup log and the task table are shared between tests, so each test sets what it
 * reads first and ends with a shutdown.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Xunit;
using static BackupRestore.Tests.Watcher;
using Status = BackupRestore.DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus;

namespace BackupRestore.Tests
{
    [Collection("install")]
    public class WatcherTests
    {
        /// <summary>
        /// 21.5 hours after midnight is 21:30 today, so the task line should read "21:30" and the
        /// window shows it as "9:30 PM".
        /// </summary>
        private static readonly DateTime NineThirtyPM = DateTime.Today.AddHours(21.5);

        /// <summary>
        /// Each test starts from the install's program folder, as the watcher is started, with an
        /// empty task table (the schtasks stand-in keeps it under XDG_DATA_HOME).
        /// </summary>
        public WatcherTests()
        {
            Directory.SetCurrentDirectory(ProgramFolder);
            // A new folder per test holds no task table yet, so TaskLine returns null until the
            // watcher writes one.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", SampleInstall.TempFolder());
        }

        /// <summary>
        /// Callers own the returned context and must shut it down. The wait allows up to 60 s,
        /// because the shortcut and the task appear after the constructor returns.
        /// </summary>
        private static ApplicationContext StartEnabled(DateTime at)
        {
            WriteSettings(true, at);
            var context = new ApplicationContext();
            Assert.False(context.ShouldAbort);
            // For NineThirtyPM the time check looks for "21:30" in the task line.
            WaitFor(() => File.Exists(LinkPath) && TaskLine() != null && TaskLine().Contains(at.ToString("HH:mm")));
            return context;
        }

        /// <summary>
        /// The three things every shutdown path must undo: enabled settings, the Startup shortcut
        /// and the task line.
        /// </summary>
        private static void AssertShutDown()
        {
            Assert.False(BackupSettings.Deserialize().AutomaticBackupEnabled, "settings still enabled");
            Assert.False(File.Exists(LinkPath), "shortcut still there");
            Assert.Null(TaskLine());
        }

        [Fact]
        public void Start_WithAutomaticBackupsOff_RemovesTaskAndShortcut_AndAborts()
        {
            // Starting and shutting down once leaves the settings disabled. The stray shortcut and
            // the hand-made 10:00 task then give the next constructor something to remove.
            StartEnabled(NineThirtyPM).Shutdown();
            File.WriteAllText(LinkPath, "left over");
            using (var cmd = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("cmd.exe") { UseShellExecute = false, RedirectStandardInput = true }))
            {
                cmd.StandardInput.WriteLine($"schtasks /Create /SC DAILY /TN \"{CommonProperties.TimedBackupTaskName}\" /TR x /ST 10:00 /F");
                // Closing standard input ends cmd after the one schtasks line, so WaitForExit
                // returns.
                cmd.StandardInput.Close();
                cmd.WaitForExit();
            }
            // Checks the task is really in the table, so its absence afterwards shows the
            // constructor removed it.
            Assert.NotNull(TaskLine());

            var context = new ApplicationContext();

            Assert.True(context.ShouldAbort);
            AssertShutDown();
        }

        [Fact]
        public void Start_WithAutomaticBackupsOn_MakesDailyTaskAndShortcut_TrayShutdownUndoesThem()
        {
            var context = StartEnabled(NineThirtyPM);

            // Task lines are tab separated: name, schedule, start time, one column left unchecked,
            // then the command.
            string[] task = TaskLine().Split('\t');
            Assert.Equal(new[] { "DAILY", "21:30" }, new[] { task[1], task[2] });
            Assert.EndsWith(@"\BackupRestore.exe", task[4]);
            // The shortcut is read as text, TargetPath on its first line and WorkingDirectory on
            // its second.
            string[] link = File.ReadAllLines(LinkPath);
            Assert.Equal("TargetPath=" + Path.Combine(ProgramFolder, "BackupRestoreWatcher.exe"), link[0]);
            Assert.Equal("WorkingDirectory=" + ProgramFolder, link[1]);
            Assert.NotNull(Field<NotifyIcon>(context, "TrayIcon"));

            // The tray's shutdown item must undo the setup and also drop the tray icon.
            Field<MenuItem>(context, "ShutdownItem").PerformClick();

            AssertShutDown();
            Assert.Null(Field<NotifyIcon>(context, "TrayIcon"));
        }

        [Fact]
        public void SettingsChanged_NewTimeRemakesTask_DisabledShutsDown()
        {
            var context = StartEnabled(NineThirtyPM);

            // 6.75 hours is 06:45. WriteSettings moves the file's write time a minute on, which is
            // what makes this Poll see a change.
            WriteSettings(true, DateTime.Today.AddHours(6.75));
            Poll(context);
            // The tabs pin the match to the time column.
            Assert.Contains("\t06:45\t", TaskLine());
            // The shortcut can reappear only after Poll returns, so it is waited for rather than
            // asserted.
            WaitFor(() => File.Exists(LinkPath));

            // Same time, now disabled: a poll of that change alone must shut everything down.
            WriteSettings(false, DateTime.Today.AddHours(6.75));
            Poll(context);
            AssertShutDown();
            Assert.Null(Field<NotifyIcon>(context, "TrayIcon"));
        }

        [Fact]
        public void ReuploadMarker_IsDeleted_AndReuploadRuns()
        {
            var context = StartEnabled(NineThirtyPM);
            // With the old log gone, LogWritten can only turn true from the run this marker
            // starts.
            File.Delete(AutomaticBackupLog.LogPath);
            string marker = Path.Combine(CommonOperations.GetSetupFileDirectory(), "do_backup_reupload");
            File.WriteAllText(marker, "");

            Poll(context);

            // Poll removes the marker before returning; the run it starts ends later, hence the
            // wait below.
            Assert.False(File.Exists(marker));
            // BackupRestore.exe FORCE_DATE_TIME REUPLOAD finds no automatic backup to send and logs it.
            WaitFor(() => LogWritten() && AutomaticBackupLog.Deserialize().SFPError != null);
            Assert.Contains("not found", AutomaticBackupLog.Deserialize().SFPError);
            context.Shutdown();
        }

        [Fact]
        public void LogStatus_FollowsTheLastBackup_AndIsReportedOnce()
        {
            // Each Read moves the time a minute on, so every serialized log is newer than the one
            // before it.
            DateTime at = DateTime.Now.AddDays(-1);
            Status Read(AutomaticBackupLog log)
            {
                at = at.AddMinutes(1);
                log.LastBackupDateTime = at;
                AutomaticBackupLog.Serialize(log);
                return DomainWrappers.AutomaticBackupLog.GetAutomaticBackupLogInfo().AutomaticBackupStatus;
            }

            // InsufficientSpace outranks both the SFP error text and Error; plain Failed below
            // gives SFP_ERROR.
            Assert.Equal(Status.SFP_NOT_ENOUGH_SPACE, Read(new AutomaticBackupLog { SFPError = "x", LastBackupSFPAuthenticationResult = SFP.UserAuthentication.ResultCode.InsufficientSpace, Error = "y" }));
            Assert.Equal(Status.SFP_ERROR, Read(new AutomaticBackupLog { SFPError = "x", LastBackupSFPAuthenticationResult = SFP.UserAuthentication.ResultCode.Failed }));
            // Error outranks LastBackupCancelledDueToEmpty, even when its text mentions space.
            Assert.Equal(Status.OTHER_ERROR, Read(new AutomaticBackupLog { Error = "not enough space", LastBackupCancelledDueToEmpty = true }));
            Assert.Equal(Status.CANCELLED_EMPTY, Read(new AutomaticBackupLog { LastBackupCancelledDueToEmpty = true }));
            Assert.Equal(Status.SUCCESSFUL, Read(new AutomaticBackupLog { LastBackupPath = "/b" }));
            // No new log since the last read, so the same backup is not reported a second time.
            Assert.Equal(Status.NOTHING_DONE, DomainWrappers.AutomaticBackupLog.GetAutomaticBackupLogInfo().AutomaticBackupStatus);
        }

        /// <summary>No automatic backup made yet; they go to a folder of their own, not to SFP.</summary>
        private static BackupSettings NoAutomaticBackupYet()
        {
            File.Delete(AutomaticBackupLog.LogPath);
            var settings = BackupSettings.Deserialize();
            // A fresh folder and no SFP user name: the backup stays on disk and the .7z count
            // below starts at zero.
            settings.AutomaticBackupFSLocation = SampleInstall.TempFolder();
            settings.AutomaticBackupSFPBelritecUserName = null;
            BackupSettings.Serialize(settings);
            return settings;
        }

        [Fact]
        public void BackupNow_RunsTheAutomaticBackup_AndIsRefusedAgainWithinAMinute()
        {
            var settings = NoAutomaticBackupYet();
            var context = StartEnabled(NineThirtyPM);
            // The answer is armed before the click, because the message box blocks PerformClick
            // until the timer on this thread closes it.
            AutomaticBackupStatusWindow PressBackupNow()
            {
                Field<MenuItem>(context, "ShowWindowItem").PerformClick();
                var window = Field<AutomaticBackupStatusWindow>(context, "Window");
                AnswerNextMessageBox(DialogResult.OK);
                Field<Button>(window, "backupNowButton").PerformClick();
                return window;
            }

            // The first press starts a backup, shows "Backup in Progress..." and closes the
            // window.
            Assert.True(PressBackupNow().IsDisposed);
            Assert.Equal("Backup in Progress...", AnsweredTitle);
            // Exactly one archive shows that the press ran one backup into the new folder.
            WaitFor(() => LogWritten() && Directory.GetFiles(settings.AutomaticBackupFSLocation, "*.7z").Length == 1);

            // The window closes after each Backup Now; the next one opened still refuses.
            var again = PressBackupNow();
            // The second press comes soon after the first and gets "Please Wait" with the window
            // left open.
            Assert.Equal("Please Wait", AnsweredTitle);
            Assert.False(again.IsDisposed);
            again.Close();
            context.Shutdown();
        }

        [Fact]
        public void StatusWindow_ShowsTheDestinationFolder_RetryUploadSendsAgainAndTheWindowShowsTheOutcome()
        {
            // An automatic backup written by BackupRestore itself, whose upload failed a day ago (a
            // connection error: no sign-in is asked for); the retry signs in as a tax user the
            // portal doesn't know.
            var settings = NoAutomaticBackupYet();
            // Back-dating the log by a day makes any log dated after midnight below come from the
            // retry.
            Assert.True(Program.RunAutomaticBackup());
            var log = AutomaticBackupLog.Deserialize();
            log.LastBackupDateTime = log.LastBackupDateTime.Value.AddDays(-1);
            log.LastBackupSendToSFP = true;
            log.SFPError = "connection error";
            AutomaticBackupLog.Serialize(log);
            // A random suffix gives a user name that can't be signed in, so the retry's
            // authentication fails.
            settings.AutomaticBackupSFPBelritecUserName = "brnobody" + Guid.NewGuid().ToString("N").Substring(0, 8);
            BackupSettings.Serialize(settings);
            var context = StartEnabled(NineThirtyPM);
            Field<MenuItem>(context, "ShowWindowItem").PerformClick();
            var window = Field<AutomaticBackupStatusWindow>(context, "Window");
            // Lets the window finish loading before its controls are read.
            Application.DoEvents();
            Assert.Equal(settings.AutomaticBackupFSLocation, Field<Control>(window, "backupOutputToFSText").Text);
            Assert.True(Field<LinkLabel>(window, "sfpRetryLink").Visible);

            // Started before the retry, because that box comes from another AppDomain and blocks
            // until clicked; the task waits for the window itself.
            var ok = ClickOkOnScreen("Upload in Progress...");
            // The link handler is called directly, with null sender and args.
            typeof(AutomaticBackupStatusWindow).GetMethod("sfpRetryLink_LinkClicked", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(window, new object[] { null, null });
            WaitFor(() => ok.IsCompleted);
            WaitFor(() => LogWritten() && AutomaticBackupLog.Deserialize().LastBackupDateTime > DateTime.Today);

            log = AutomaticBackupLog.Deserialize();
            Assert.Equal(SFP.UserAuthentication.ResultCode.Failed, log.LastBackupSFPAuthenticationResult);
            // The log changed, and the open window shows it only after a poll.
            Poll(context);
            WaitFor(() => Field<Label>(window, "lastBackupText").Text == log.LastBackupDateTime.Value.ToString("M/dd/yy h:mm tt"));
            Assert.Equal("Sending backup to SFP Failed.", Field<Label>(window, "sfpErrorLabel").Text);
            context.Shutdown();
        }

        [Fact]
        public void StatusWindow_ShowsLastRun_RefreshesOnLogChange_CloseDisablesAndStops()
        {
            // The last run ended in an error, while the last successful backup still gives the
            // folder path shown below.
            AutomaticBackupLog.Serialize(new AutomaticBackupLog
            {
                LastBackupDateTime = DateTime.Today.AddHours(-1), Error = "The drive is not ready.",
                LastSuccessfulBackupDateTime = DateTime.Today.AddDays(-1).AddHours(23), LastSuccessfulBackupPath = "/backups/monday"
            });
            var context = StartEnabled(NineThirtyPM);
            Field<MenuItem>(context, "ShowWindowItem").PerformClick();
            var window = Field<AutomaticBackupStatusWindow>(context, "Window");
            Application.DoEvents();

            // While the window is open its menu item is disabled, so no second window can be
            // opened.
            Assert.False(Field<MenuItem>(context, "ShowWindowItem").Enabled);
            Assert.Equal("Canceled Due to Error", Field<Label>(window, "lastBackupResultText").Text);
            Assert.Equal("The automatic backup process encountered an error; no backup could be created.", Field<Label>(window, "errorLabelText").Text);
            Assert.Equal("/backups/monday", Field<Control>(window, "backupOutputToFSText").Text);
            // Next run is today at 21:30, or tomorrow once that time has passed, in M/dd/yy h:mm
            // tt form.
            Assert.Equal(NineThirtyPM.AddDays(DateTime.Now > NineThirtyPM ? 1 : 0).ToString("M/dd/yy h:mm tt"), Field<Label>(window, "nextBackupText").Text);

            // A newer log with a path reads as Successful once polled.
            AutomaticBackupLog.Serialize(new AutomaticBackupLog { LastBackupDateTime = DateTime.Now, LastBackupPath = "/backups/tuesday" });
            Poll(context);
            WaitFor(() => Field<Label>(window, "lastBackupResultText").Text == "Successful");
            Assert.Equal("/backups/tuesday", Field<Control>(window, "backupOutputToFSText").Text);

            // Yes answers the close confirmation; closing the window then disables backups and
            // shuts the watcher down.
            AnswerNextMessageBox(DialogResult.Yes);
            Field<Button>(window, "closeButton").PerformClick();
            AssertShutDown();
            Assert.True(window.IsDisposed);
        }
    }
}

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
        private static readonly DateTime NineThirtyPM = DateTime.Today.AddHours(21.5);

        /// <summary>
        /// Each test starts from the install's program folder, as the watcher is started, with an
        /// empty task table (the schtasks stand-in keeps it under XDG_DATA_HOME).
        /// </summary>
        public WatcherTests()
        {
            Directory.SetCurrentDirectory(ProgramFolder);
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", SampleInstall.TempFolder());
        }

        private static ApplicationContext StartEnabled(DateTime at)
        {
            WriteSettings(true, at);
            var context = new ApplicationContext();
            Assert.False(context.ShouldAbort);
            WaitFor(() => File.Exists(LinkPath) && TaskLine() != null && TaskLine().Contains(at.ToString("HH:mm")));
            return context;
        }

        private static void AssertShutDown()
        {
            Assert.False(BackupSettings.Deserialize().AutomaticBackupEnabled, "settings still enabled");
            Assert.False(File.Exists(LinkPath), "shortcut still there");
            Assert.Null(TaskLine());
        }

        [Fact]
        public void Start_WithAutomaticBackupsOff_RemovesTaskAndShortcut_AndAborts()
        {
            StartEnabled(NineThirtyPM).Shutdown();
            File.WriteAllText(LinkPath, "left over");
            using (var cmd = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("cmd.exe") { UseShellExecute = false, RedirectStandardInput = true }))
            {
                cmd.StandardInput.WriteLine($"schtasks /Create /SC DAILY /TN \"{CommonProperties.TimedBackupTaskName}\" /TR x /ST 10:00 /F");
                cmd.StandardInput.Close();
                cmd.WaitForExit();
            }
            Assert.NotNull(TaskLine());

            var context = new ApplicationContext();

            Assert.True(context.ShouldAbort);
            AssertShutDown();
        }

        [Fact]
        public void Start_WithAutomaticBackupsOn_MakesDailyTaskAndShortcut_TrayShutdownUndoesThem()
        {
            var context = StartEnabled(NineThirtyPM);

            string[] task = TaskLine().Split('\t');
            Assert.Equal(new[] { "DAILY", "21:30" }, new[] { task[1], task[2] });
            Assert.EndsWith(@"\BackupRestore.exe", task[4]);
            string[] link = File.ReadAllLines(LinkPath);
            Assert.Equal("TargetPath=" + Path.Combine(ProgramFolder, "BackupRestoreWatcher.exe"), link[0]);
            Assert.Equal("WorkingDirectory=" + ProgramFolder, link[1]);
            Assert.NotNull(Field<NotifyIcon>(context, "TrayIcon"));

            Field<MenuItem>(context, "ShutdownItem").PerformClick();

            AssertShutDown();
            Assert.Null(Field<NotifyIcon>(context, "TrayIcon"));
        }

        [Fact]
        public void SettingsChanged_NewTimeRemakesTask_DisabledShutsDown()
        {
            var context = StartEnabled(NineThirtyPM);

            WriteSettings(true, DateTime.Today.AddHours(6.75));
            Poll(context);
            Assert.Contains("\t06:45\t", TaskLine());
            WaitFor(() => File.Exists(LinkPath));

            WriteSettings(false, DateTime.Today.AddHours(6.75));
            Poll(context);
            AssertShutDown();
            Assert.Null(Field<NotifyIcon>(context, "TrayIcon"));
        }

        [Fact]
        public void ReuploadMarker_IsDeleted_AndReuploadRuns()
        {
            var context = StartEnabled(NineThirtyPM);
            File.Delete(AutomaticBackupLog.LogPath);
            string marker = Path.Combine(CommonOperations.GetSetupFileDirectory(), "do_backup_reupload");
            File.WriteAllText(marker, "");

            Poll(context);

            Assert.False(File.Exists(marker));
            // BackupRestore.exe FORCE_DATE_TIME REUPLOAD finds no automatic backup to send and logs it.
            WaitFor(() => File.Exists(AutomaticBackupLog.LogPath) && AutomaticBackupLog.Deserialize().SFPError != null);
            Assert.Contains("not found", AutomaticBackupLog.Deserialize().SFPError);
            context.Shutdown();
        }

        [Fact]
        public void LogStatus_FollowsTheLastBackup_AndIsReportedOnce()
        {
            DateTime at = DateTime.Now.AddDays(-1);
            Status Read(AutomaticBackupLog log)
            {
                at = at.AddMinutes(1);
                log.LastBackupDateTime = at;
                AutomaticBackupLog.Serialize(log);
                return DomainWrappers.AutomaticBackupLog.GetAutomaticBackupLogInfo().AutomaticBackupStatus;
            }

            Assert.Equal(Status.SFP_NOT_ENOUGH_SPACE, Read(new AutomaticBackupLog { SFPError = "x", LastBackupSFPAuthenticationResult = SFP.UserAuthentication.ResultCode.InsufficientSpace, Error = "y" }));
            Assert.Equal(Status.SFP_ERROR, Read(new AutomaticBackupLog { SFPError = "x", LastBackupSFPAuthenticationResult = SFP.UserAuthentication.ResultCode.Failed }));
            Assert.Equal(Status.OTHER_ERROR, Read(new AutomaticBackupLog { Error = "not enough space", LastBackupCancelledDueToEmpty = true }));
            Assert.Equal(Status.CANCELLED_EMPTY, Read(new AutomaticBackupLog { LastBackupCancelledDueToEmpty = true }));
            Assert.Equal(Status.SUCCESSFUL, Read(new AutomaticBackupLog { LastBackupPath = "/b.7z" }));
            Assert.Equal(Status.NOTHING_DONE, DomainWrappers.AutomaticBackupLog.GetAutomaticBackupLogInfo().AutomaticBackupStatus);
        }

        [Fact]
        public void StatusWindow_ShowsLastRun_RefreshesOnLogChange_CloseDisablesAndStops()
        {
            AutomaticBackupLog.Serialize(new AutomaticBackupLog
            {
                LastBackupDateTime = DateTime.Today.AddHours(-1), Error = "The drive is not ready.",
                LastSuccessfulBackupDateTime = DateTime.Today.AddDays(-1).AddHours(23), LastSuccessfulBackupPath = "/backups/D19_DB_1.7z"
            });
            var context = StartEnabled(NineThirtyPM);
            Field<MenuItem>(context, "ShowWindowItem").PerformClick();
            var window = Field<AutomaticBackupStatusWindow>(context, "Window");
            Application.DoEvents();

            Assert.False(Field<MenuItem>(context, "ShowWindowItem").Enabled);
            Assert.Equal("Canceled Due to Error", Field<Label>(window, "lastBackupResultText").Text);
            Assert.Equal("The automatic backup process encountered an error; no backup could be created.", Field<Label>(window, "errorLabelText").Text);
            Assert.Equal("/backups/D19_DB_1.7z", Field<Control>(window, "backupOutputToFSText").Text);
            Assert.Equal(NineThirtyPM.AddDays(DateTime.Now > NineThirtyPM ? 1 : 0).ToString("M/dd/yy h:mm tt"), Field<Label>(window, "nextBackupText").Text);

            AutomaticBackupLog.Serialize(new AutomaticBackupLog { LastBackupDateTime = DateTime.Now, LastBackupPath = "/backups/D19_DB_2.7z" });
            Poll(context);
            WaitFor(() => Field<Label>(window, "lastBackupResultText").Text == "Successful");
            Assert.Equal("/backups/D19_DB_2.7z", Field<Control>(window, "backupOutputToFSText").Text);

            AnswerNextMessageBox(DialogResult.Yes);
            Field<Button>(window, "closeButton").PerformClick();
            AssertShutDown();
            Assert.True(window.IsDisposed);
        }
    }
}

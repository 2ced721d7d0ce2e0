/*
 * Runs the program's automatic backup path against the sample install. The cases are a run that
 * writes an archive and a log, a second run that finds nothing changed, a full run listing a
 * custom file that no longer exists, a reupload without a valid portal sign-in, and the check of
 * whether a scheduled run is due. Each test first deletes the automatic backup log and turns
 * automatic backups on through Enable, which saves settings that point at a fresh temp folder with
 * no portal user. The tests share the "install" collection with the other suites that change the
 * same install and settings.
 */
using System;
using System.IO;
using System.Linq;
using Xunit;

namespace BackupRestore.Tests
{
    [Collection("install")]
    public class AutomaticBackupTests
    {
        /// <summary>
        /// Saves the changed settings so that the program run that follows can pick them up. The
        /// returned object lets a test adjust the settings and save them again.
        /// </summary>
        private static BackupSettings Enable(DateTime at)
        {
            var settings = BackupSettings.Deserialize();
            settings.AutomaticBackupEnabled = true;
            settings.AutomaticBackupAt = at;
            settings.AutomaticBackupFSLocation = SampleInstall.TempFolder();
            settings.AutomaticBackupSFPBelritecUserName = null;
            BackupSettings.Serialize(settings);
            return settings;
        }

        [Fact]
        public void AutomaticRun_WritesBackupAndLog_ThenSkipsWhenNothingChanged()
        {
            File.Delete(AutomaticBackupLog.LogPath);
            var settings = Enable(DateTime.Now);

            Assert.True(Program.RunAutomaticBackup());
            var log = AutomaticBackupLog.Deserialize();
            Assert.Null(log.Error);
            Assert.Equal(settings.AutomaticBackupFSLocation, log.LastSuccessfulBackupPath);
            Assert.True(File.Exists(Path.Combine(log.LastSuccessfulBackupPath, log.LastSuccessfulBackupFileName)));
            Assert.StartsWith(settings.AutomaticBackupFSLocation, log.LastFullBackupPath);
            Assert.False(log.LastBackupCancelledDueToEmpty);

            // The second run starts more than a second after the first. With nothing changed since
            // then, it is logged as cancelled for emptiness, and the folder still holds exactly
            // one archive.
            System.Threading.Thread.Sleep(1100);
            Assert.True(Program.RunAutomaticBackup());
            log = AutomaticBackupLog.Deserialize();
            Assert.True(log.LastBackupCancelledDueToEmpty);
            Assert.Single(Directory.GetFiles(settings.AutomaticBackupFSLocation));
        }

        [Fact]
        public void AutomaticFullBackup_SkipsAListedCustomFileThatIsGone()
        {
            File.Delete(AutomaticBackupLog.LogPath);
            var settings = Enable(DateTime.Now);
            string kept = Path.Combine(SampleInstall.TempFolder(), "kept.txt");
            File.WriteAllText(kept, "kept");
            // One custom entry exists on disk and the other does not, so the full backup's
            // manifest must list only the existing one.
            settings.BackupCustomFiles.Add(new CustomBackupEntry { Source = kept });
            settings.BackupCustomFiles.Add(new CustomBackupEntry { Source = Path.Combine(SampleInstall.TempFolder(), "gone.txt") });
            BackupSettings.Serialize(settings);

            bool done = Program.RunAutomaticBackup();
            // The custom entries are cleared and saved before the asserts, so a failing assert
            // does not leave them behind for later tests.
            settings.BackupCustomFiles.Clear();
            BackupSettings.Serialize(settings);
            Assert.True(done);
            var log = AutomaticBackupLog.Deserialize();
            Assert.Null(log.Error);
            var manifest = BackupSpecification.ExtractAndDeserialize(log.LastFullBackupPath);
            Assert.Equal(new[] { kept }, manifest.BackupCustomFiles.Select(f => f.Source));
        }

        [Fact]
        public void Reupload_WithoutValidSFPSignIn_RecordsTheSFPError()
        {
            File.Delete(AutomaticBackupLog.LogPath);
            var settings = Enable(DateTime.Now);
            Assert.True(Program.RunAutomaticBackup());
            // A portal user name with no valid sign-in makes the reupload fail. The log must then
            // record the portal error and a Failed authentication result.
            settings.AutomaticBackupSFPBelritecUserName = "nobody";
            BackupSettings.Serialize(settings);

            Assert.False(Program.ReuploadAutomaticBackup());
            var log = AutomaticBackupLog.Deserialize();
            Assert.False(string.IsNullOrEmpty(log.SFPError));
            Assert.Equal(SFP.UserAuthentication.ResultCode.Failed, log.LastBackupSFPAuthenticationResult);
        }

        [Fact]
        public void ScheduledStart_RunsOnlyWhenEnabledDueAndNotYetRun()
        {
            // The schedule is set two minutes before noon today. The test expects a run to be due
            // at noon, but not three minutes before the scheduled time and not thirty-two minutes
            // after it.
            DateTime now = DateTime.Today.AddHours(12);
            File.Delete(AutomaticBackupLog.LogPath);
            Enable(now.AddMinutes(-2));
            Assert.True(Program.AutomaticBackupIsDue(now));
            Assert.False(Program.AutomaticBackupIsDue(now.AddMinutes(-5)));
            Assert.False(Program.AutomaticBackupIsDue(now.AddMinutes(30)));

            // A log showing a backup one minute before noon, which is after the scheduled time,
            // means the day's run is already done.
            AutomaticBackupLog.Serialize(new AutomaticBackupLog { LastBackupDateTime = now.AddMinutes(-1) });
            Assert.False(Program.AutomaticBackupIsDue(now));

            File.Delete(AutomaticBackupLog.LogPath);
            var settings = BackupSettings.Deserialize();
            // With the log deleted again but automatic backups disabled, nothing is due.
            settings.AutomaticBackupEnabled = false;
            BackupSettings.Serialize(settings);
            Assert.False(Program.AutomaticBackupIsDue(now));
        }
    }
}

/*
 * Drives the main window and the progress window through their controls, reaching them by name
 * with Find and reaching their event handlers by reflection. Open sets the program's security mode
 * before creating Form1, then shows the window and pumps pending messages so its startup work
 * runs. The tests check the backup list and which groups each security mode enables, the
 * learn-more link, the backup button with the recent folder list, cancelling from the progress
 * window with Esc, and switching automatic backups on and off. Where work finishes later, tests
 * poll while pumping messages, up to a time limit.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace BackupRestore.Tests
{
    [Collection("install")]
    public class MainWindowTests
    {
        private static T Find<T>(Form form, string name) where T : Control
        {
            // Searches nested controls too and takes the first match. A missing name throws when
            // the empty result is indexed.
            return (T)form.Controls.Find(name, true)[0];
        }

        private static Form1 Open(SecurityMode mode)
        {
            // The mode is a static program setting, so it is set before the window is built.
            Program.SecurityMode = mode;
            var window = new Form1();
            window.Show();
            Application.DoEvents();
            return window;
        }

        [Fact]
        public void MainWindow_ListsLocalBackupsAndHonoursSecurityMode()
        {
            var spec = BackupTests.ManualFullBackup(SampleInstall.TempFolder());
            BackupTests.Run(spec);
            var settings = BackupSettings.Deserialize();
            // The backup just made sits in the last restore folder, so the restore list of a fresh
            // window should show it.
            settings.LastRestoreFSPath = spec.BackupFSDestination;
            BackupSettings.Serialize(settings);

            using (var window = Open(SecurityMode.RESTORE))
            {
                var combo = Find<ComboBox>(window, "restoreBackupCombo");
                var wait = Stopwatch.StartNew();
                // The list can fill after the window has opened, so messages are pumped for up to
                // 30 seconds.
                while (combo.Items.Count == 0 && wait.Elapsed < TimeSpan.FromSeconds(30))
                    Application.DoEvents();
                Assert.Single(combo.Items);
                Assert.Contains("Manual Full Backup", (string)combo.Items[0]);
                // In RESTORE mode the backup and automatic backup groups are disabled and restore
                // is enabled. BACKUP mode reverses the backup and restore groups.
                Assert.False(Find<Control>(window, "backupGroupContainer").Enabled);
                Assert.False(Find<Control>(window, "autoBackupBox").Enabled);
                Assert.True(Find<Control>(window, "restoreGroupContainer").Enabled);
            }
            using (var window = Open(SecurityMode.BACKUP))
            {
                Assert.False(Find<Control>(window, "restoreGroupContainer").Enabled);
                Assert.True(Find<Control>(window, "backupGroupContainer").Enabled);
            }
            Program.SecurityMode = SecurityMode.ALL;
        }

        [Fact]
        public void LearnMore_OpensTheProductPage()
        {
            // The desktop's opener is a script that writes down what it was given.
            string dir = SampleInstall.TempFolder(), opened = Path.Combine(dir, "opened.txt"), opener = Path.Combine(dir, "opener.sh");
            // The script writes its first argument to opened.txt and is then made executable.
            // DOCUMENT_OPENER is restored in finally.
            File.WriteAllText(opener, "#!/bin/sh\necho \"$1\" > '" + opened + "'\n");
            Process.Start("chmod", "+x " + opener).WaitForExit();
            string before = Environment.GetEnvironmentVariable("DOCUMENT_OPENER");
            Environment.SetEnvironmentVariable("DOCUMENT_OPENER", opener);
            try
            {
                // The private link handler is invoked by reflection with a null sender and null
                // arguments.
                using (var window = Open(SecurityMode.ALL))
                    typeof(Form1).GetMethod("manualSFPLearnMoreLink_LinkClicked", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(window, new object[] { null, null });
                var wait = Stopwatch.StartNew();
                // The opener runs as a separate process, so the output file is polled for up to 10
                // seconds.
                while (!File.Exists(opened) && wait.Elapsed < TimeSpan.FromSeconds(10))
                    System.Threading.Thread.Sleep(100);
                Assert.StartsWith("https://", File.ReadAllText(opened));
            }
            finally { Environment.SetEnvironmentVariable("DOCUMENT_OPENER", before); }
        }

        [Fact]
        public void BackupButton_BacksUpToTheRecentFolderPicked_WhichComesFirstInTheList()
        {
            string picked = SampleInstall.TempFolder(), other = SampleInstall.TempFolder();
            var settings = BackupSettings.Deserialize();
            // picked is listed second and is chosen by index 1. After the backup it must come
            // first in the saved list and be the only folder holding an archive.
            settings.BackupFSLocations = new System.ComponentModel.BindingList<string> { other, picked };
            BackupSettings.Serialize(settings);

            using (var window = Open(SecurityMode.ALL))
            {
                Find<CheckBox>(window, "manualLocalNetworkCheck").Checked = true;
                var folders = Find<ComboBox>(window, "manualLocalBackupPathCombo");
                folders.SelectedIndex = 1;
                // The click runs inside the Closer scope for the window titled Backup Finished.
                using (SelectiveWindowTests.Closer("Backup Finished"))
                    Find<Button>(window, "manualBackupButton").PerformClick();
                Assert.Equal(picked, folders.Text);
            }
            Assert.Single(Directory.GetFiles(picked, "D19_DB_*.7z"));
            Assert.Equal(new[] { picked, other }, BackupSettings.Deserialize().BackupFSLocations);
        }

        [Fact]
        public void ProgressWindow_EscCancelsTheBackup()
        {
            var spec = BackupTests.ManualFullBackup(SampleInstall.TempFolder());
            using (var window = new BackupProgressWindow(new BackupDriver(spec, null)))
            {
                window.Show();
                // The private key handler is invoked directly with Escape. The title is then
                // polled until it reads Backup Canceled, and no archive may be left behind.
                typeof(BackupProgressWindow).GetMethod("BackupProgressWindow_KeyUp", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                    .Invoke(window, new object[] { window, new KeyEventArgs(Keys.Escape) });
                var wait = Stopwatch.StartNew();
                while (window.Text != "Backup Canceled" && wait.Elapsed < TimeSpan.FromSeconds(30))
                    Application.DoEvents();
                Assert.Equal("Backup Canceled", window.Text);
            }
            Assert.Empty(Directory.GetFiles(spec.BackupFSDestination));
        }

        [Fact]
        public void AutomaticBackupsCheckbox_TurnsThemOnAndOff()
        {
            var settings = BackupSettings.Deserialize();
            // The user name and MAC address are cleared first, so the check below shows that
            // enabling saves this machine's wired MAC address.
            settings.AutomaticBackupEnabled = false;
            settings.AutomaticBackupSFPBelritecUserName = null;
            settings.AutomaticBackupMachineMACAddress = null;
            BackupSettings.Serialize(settings);

            using (var window = Open(SecurityMode.ALL))
            {
                var check = Find<CheckBox>(window, "autoEnableDisabledCheck");
                check.Checked = true;
                var saved = BackupSettings.Deserialize();
                Assert.True(saved.AutomaticBackupEnabled);
                Assert.Equal(CommonOperations.GetWiredMACAddress(), saved.AutomaticBackupMachineMACAddress);

                // Unchecking the box saves automatic backups as disabled.
                check.Checked = false;
                Assert.False(BackupSettings.Deserialize().AutomaticBackupEnabled);
            }
            StopStartedWatchers();
        }

        /// <summary>
        /// Turning automatic backups on starts the watcher (BackupRestoreWatcher.exe beside the
        /// program), as the program does; the watchers this test process started are stopped so
        /// they do not work on the install while the other tests run.
        /// </summary>
        private static void StopStartedWatchers()
        {
            // Any /proc entry whose stat line names this process as its parent and whose command
            // line holds the watcher's name is killed. For example, "4321 (app) S 1000 ..." splits
            // after the closing parenthesis into "S 1000 ...", whose second field, 1000, is the
            // parent id.
            string self = Process.GetCurrentProcess().Id.ToString();
            foreach (string dir in Directory.GetDirectories("/proc"))
            {
                try
                {
                    string parent = File.ReadAllText(Path.Combine(dir, "stat")).Split(')')[1].Trim().Split(' ')[1];
                    if (parent == self && File.ReadAllText(Path.Combine(dir, "cmdline")).Contains("BackupRestoreWatcher.exe"))
                        Process.GetProcessById(int.Parse(Path.GetFileName(dir))).Kill();
                }
                catch (Exception) { /* not a process, or it has ended */ }
            }
        }
    }
}

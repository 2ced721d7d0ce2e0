/*
 * Reads the backup settings and keeps the startup shortcut and the daily scheduled backup task in
 * line with them, doing each step inside a short-lived AppDomain that is unloaded afterwards.
 * PreviousAutomaticBackupAt remembers the scheduled time last seen. It is loaded by the static
 * constructor or SetinitialiAutomaticBackupAtTime and refreshed by OnSettingsFileChanged, which
 * compares it with the current settings to choose between recreating the task, deleting it, or
 * doing nothing. Scheduled-task changes are made by writing a schtasks command into a hidden
 * cmd.exe through redirected standard input. Results come back through named domain data slots,
 * ref parameters and return values.
 */
using System;
using BackupRestore;
using IWshRuntimeLibrary;
using System.IO;
using System.Diagnostics;
using System.Security.Principal;

namespace BackupRestore.DomainWrappers
{
    static public class BackupSettings
    {
        /// <summary>
        /// Scheduled backup time last acted on. OnSettingsFileChanged uses it to tell a moved
        /// backup time apart from any other change to the settings file.
        /// </summary>
        static DateTime PreviousAutomaticBackupAt;
        static BackupSettings()
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings AutomaticBackupAt");
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var settings = BackupRestore.BackupSettings.Deserialize();
                currentAppDomain.SetData("result", settings.AutomaticBackupAt);
            });
            PreviousAutomaticBackupAt = (DateTime)backupRestoreAppDomain.GetData("result");
            AppDomain.Unload(backupRestoreAppDomain);
        }
        /// <summary>
        /// Each read deserializes the settings afresh in a new domain, so the value reflects the
        /// file at call time and nothing is cached between reads.
        /// </summary>
        static public bool AutomaticBackupEnabled
        {
            get
            {
                var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings AutomaticBackupEnabled");
                backupRestoreAppDomain.DoCallBack(() =>
                {
                    var currentAppDomain = AppDomain.CurrentDomain;
                    var settings = BackupRestore.BackupSettings.Deserialize();
                    currentAppDomain.SetData("result", settings.AutomaticBackupEnabled);
                });
                var result = (bool)backupRestoreAppDomain.GetData("result");
                AppDomain.Unload(backupRestoreAppDomain);
                return result;
            }
        }
        static public DateTime AutomaticBackupAt
        {
            get
            {
                var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings AutomaticBackupAt");
                backupRestoreAppDomain.DoCallBack(() =>
                {
                    var currentAppDomain = AppDomain.CurrentDomain;
                    var settings = BackupRestore.BackupSettings.Deserialize();
                    currentAppDomain.SetData("result", settings.AutomaticBackupAt);
                });
                var result = (DateTime)backupRestoreAppDomain.GetData("result");
                AppDomain.Unload(backupRestoreAppDomain);
                return result;
            }
        }
        /// <summary>
        /// Re-reads the scheduled time into PreviousAutomaticBackupAt, doing the same work as the
        /// static constructor. A later OnSettingsFileChanged then treats the current time as
        /// already handled and does not recreate the task.
        /// </summary>
        static public void SetinitialiAutomaticBackupAtTime()
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings SetinitialiAutomaticBackupAtTime");
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var settings = BackupRestore.BackupSettings.Deserialize();
                currentAppDomain.SetData("result", settings.AutomaticBackupAt);
            });
            PreviousAutomaticBackupAt = (DateTime)backupRestoreAppDomain.GetData("result");
            AppDomain.Unload(backupRestoreAppDomain);
        }
        /// <summary>
        /// Turns automatic backups off in three steps: clears the enabled flag, removes the startup
        /// shortcut, and deletes the scheduled task.
        /// </summary>
        static public void ShutdownAutomaticBackups()
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings ShutdownAutomaticBackups");
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var settings = BackupRestore.BackupSettings.Deserialize();
                // The settings are written back only when the flag was set, so an already disabled
                // configuration is not rewritten on disk.
                if (settings.AutomaticBackupEnabled)
                {
                    settings.AutomaticBackupEnabled = false;
                    BackupRestore.BackupSettings.Serialize(settings);
                }
                // The Programs special folder plus "Startup" is the current user's Start Menu
                // startup folder. If the shortcut is missing, the delete is simply skipped.
                var startupDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Programs), "Startup");
                var linkFilePath = Path.Combine(startupDir, "BackupRestoreWatcher.lnk");
                if (File.Exists(linkFilePath))
                    File.Delete(linkFilePath);
                var process = new Process();
                try
                {
                    process.StartInfo.FileName = "cmd.exe";
                    process.StartInfo.UseShellExecute = false;
                    process.StartInfo.CreateNoWindow = true;
                    // Standard input is redirected so the command can be typed into the shell.
                    // Closing it after the command makes cmd.exe reach end of input and exit,
                    // which lets WaitForExit return.
                    process.StartInfo.RedirectStandardInput = true;
                    process.StartInfo.RedirectStandardOutput = true;
                    process.Start();
                    // /F suppresses the confirmation prompt, which the hidden shell could not
                    // answer.
                    var command = $"schtasks /Delete /TN \"{BackupRestore.CommonProperties.TimedBackupTaskName}\" /F";
                    process.StandardInput.WriteLine(command);
                    process.StandardInput.Close();
                    process.WaitForExit();
                }
                finally
                {
                    process.Dispose();
                }
            });
            AppDomain.Unload(backupRestoreAppDomain);
        }
        /// <summary>
        /// Returns true when the watcher should stop, which happens whenever automatic backups are
        /// disabled. If the time changed while backups are enabled, the task is recreated and the
        /// three ref values receive the deleted shortcut path, the watcher executable path and the
        /// working directory; otherwise they come back null. The remembered time is updated on
        /// every path.
        /// </summary>
        static public bool OnSettingsFileChanged(ref string outLinkFilePath, ref string outBackupRestorePath, ref string outWorkingDirectory)
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings OnSettingsFileChanged");
            backupRestoreAppDomain.SetData("date", PreviousAutomaticBackupAt);
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var settings = BackupRestore.BackupSettings.Deserialize();
                // The slots are preset so that GetData finds a value even on the path that does
                // nothing, in which case the as-string reads yield null.
                currentAppDomain.SetData("outLinkFilePath", null);
                currentAppDomain.SetData("outBackupRestorePath", null);
                currentAppDomain.SetData("outWorkingDirectory", null);
                currentAppDomain.SetData("killWatcher", false);
                // Example: remembered 02:00 with settings now at 03:00 and enabled takes the
                // recreate branch. The same time with backups enabled falls through both branches.
                // Disabled always takes the delete branch, whatever the time.
                if (((DateTime)currentAppDomain.GetData("date")) != settings.AutomaticBackupAt && settings.AutomaticBackupEnabled)
                {
                    var startupDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Programs), "Startup");
                    var linkFilePath = Path.Combine(startupDir, "BackupRestoreWatcher.lnk");
                    if (File.Exists(linkFilePath))
                        File.Delete(linkFilePath);
                    currentAppDomain.SetData("outLinkFilePath", linkFilePath);
                    currentAppDomain.SetData("outBackupRestorePath", Path.Combine(BackupRestore.CommonProperties.InitialWorkingDirectory, "BackupRestoreWatcher.exe"));
                    currentAppDomain.SetData("outWorkingDirectory", BackupRestore.CommonProperties.InitialWorkingDirectory);
                    currentAppDomain.SetData("killWatcher", false);
                    var process = new Process();
                    try
                    {
                        process.StartInfo.FileName = "cmd.exe";
                        process.StartInfo.UseShellExecute = false;
                        process.StartInfo.CreateNoWindow = true;
                        process.StartInfo.RedirectStandardInput = true;
                        process.StartInfo.RedirectStandardOutput = true;
                        process.Start();
                        // /SC DAILY with /ST runs BackupRestore.exe once a day at the configured
                        // time; the HH format gives a 24-hour hour, so 6:30 PM becomes 18:30. /RU
                        // with /IT runs the task as the current user only while that user is
                        // logged on, and /F replaces any existing task with the same name.
                        var command = $"schtasks /Create /RU \"{WindowsIdentity.GetCurrent().Name}\" /SC DAILY /TN \"{BackupRestore.CommonProperties.TimedBackupTaskName}\" /TR \"{BackupRestore.CommonProperties.InitialWorkingDirectory}\\BackupRestore.exe\" /ST {settings.AutomaticBackupAt.ToString("HH:mm")} /IT /F /V1";
                        process.StandardInput.WriteLine(command);
                        process.StandardInput.Close();
                        process.WaitForExit();
                    }
                    finally
                    {
                        process.Dispose();
                    }
                }
                else if (!settings.AutomaticBackupEnabled)
                {
                    var startupDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Programs), "Startup");
                    var linkFilePath = Path.Combine(startupDir, "BackupRestoreWatcher.lnk");
                    if (File.Exists(linkFilePath))
                        File.Delete(linkFilePath);
                    var process = new Process();
                    try
                    {
                        process.StartInfo.FileName = "cmd.exe";
                        process.StartInfo.UseShellExecute = false;
                        process.StartInfo.CreateNoWindow = true;
                        process.StartInfo.RedirectStandardInput = true;
                        process.StartInfo.RedirectStandardOutput = true;
                        process.Start();
                        var command = $"schtasks /Delete /TN \"{BackupRestore.CommonProperties.TimedBackupTaskName}\" /F";
                        process.StandardInput.WriteLine(command);
                        process.StandardInput.Close();
                        process.WaitForExit();
                    }
                    finally
                    {
                        process.Dispose();
                    }
                    // Set only on the disabled branch and returned to the caller as the signal to
                    // stop the watcher.
                    currentAppDomain.SetData("killWatcher", true);
                }
                // Recorded on every path, including when backups are off, so the next call
                // compares against the time just seen.
                currentAppDomain.SetData("newDate", settings.AutomaticBackupAt);
            });
            outLinkFilePath = backupRestoreAppDomain.GetData("outLinkFilePath") as string;
            outBackupRestorePath = backupRestoreAppDomain.GetData("outBackupRestorePath") as string;
            outWorkingDirectory = backupRestoreAppDomain.GetData("outWorkingDirectory") as string;
            var toKill = (bool)backupRestoreAppDomain.GetData("killWatcher");
            PreviousAutomaticBackupAt = (DateTime)backupRestoreAppDomain.GetData("newDate");
            AppDomain.Unload(backupRestoreAppDomain);
            return toKill;
        }
        /// <summary>
        /// Unconditionally rebuilds the scheduled task from the current settings and removes the
        /// startup shortcut. It returns the same three paths as the recreate branch of
        /// OnSettingsFileChanged, but it does not update PreviousAutomaticBackupAt.
        /// </summary>
        static public void UpdateAutomaticBackupTask(ref string outLinkFilePath, ref string outBackupRestorePath, ref string outWorkingDirectory)
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("backup settings UpdateAutomaticBackupTask");
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var settings = BackupRestore.BackupSettings.Deserialize();
                var startupDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Programs), "Startup");
                var linkFilePath = Path.Combine(startupDir, "BackupRestoreWatcher.lnk");
                if (File.Exists(linkFilePath))
                    File.Delete(linkFilePath);
                currentAppDomain.SetData("outLinkFilePath", linkFilePath);
                currentAppDomain.SetData("outBackupRestorePath", Path.Combine(BackupRestore.CommonProperties.InitialWorkingDirectory, "BackupRestoreWatcher.exe"));
                currentAppDomain.SetData("outWorkingDirectory", BackupRestore.CommonProperties.InitialWorkingDirectory);
                var process = new Process();
                try
                {
                    process.StartInfo.FileName = "cmd.exe";
                    process.StartInfo.UseShellExecute = false;
                    process.StartInfo.CreateNoWindow = true;
                    process.StartInfo.RedirectStandardInput = true;
                    process.StartInfo.RedirectStandardOutput = true;
                    process.Start();
                    var command = $"schtasks /Create /RU \"{WindowsIdentity.GetCurrent().Name}\" /SC DAILY /TN \"{BackupRestore.CommonProperties.TimedBackupTaskName}\" /TR \"{BackupRestore.CommonProperties.InitialWorkingDirectory}\\BackupRestore.exe\" /ST {settings.AutomaticBackupAt.ToString("HH:mm")} /IT /F /V1";
                    process.StandardInput.WriteLine(command);
                    process.StandardInput.Close();
                    process.WaitForExit();
                }
                finally
                {
                    process.Dispose();
                }
            });
            // Direct casts are used here because the callback always sets all three slots.
            outLinkFilePath = (string)backupRestoreAppDomain.GetData("outLinkFilePath");
            outBackupRestorePath = (string)backupRestoreAppDomain.GetData("outBackupRestorePath");
            outWorkingDirectory = (string)backupRestoreAppDomain.GetData("outWorkingDirectory");
            AppDomain.Unload(backupRestoreAppDomain);
        }
    }
}

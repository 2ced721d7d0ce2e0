/*
 * Runs automatic backups as a tray application: if automatic backups are disabled it shuts down at
 * once and sets ShouldAbort, otherwise it refreshes the backup task shortcut in the background,
 * builds the tray icon and menu, and polls three files in the setup directory every two minutes.
 * Each watched file is paired with a handler in WatchedFilesModifiedTimes, and a changed write
 * time runs that handler. The handlers start a reupload process, show a balloon or forward the log
 * to the open status window, or rewrite the shortcut and may shut down. The tray icon, the menu
 * and the single status window share the Window field, which is null whenever no window is open.
 */
using BackupRestore.DomainWrappers;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.Remoting.Messaging;
using System.Threading.Tasks;
using System.Timers;
using System.Windows.Forms;

namespace BackupRestore
{
    public class ApplicationContext : System.Windows.Forms.ApplicationContext
    {
        // The poll runs on the tray's own (UI) thread: the tray icon, its balloon and Shutdown work
        // only from there under Mono.
        System.Windows.Forms.Timer FilePollTimer = null;
        MenuItem ShowWindowItem = null;
        MenuItem ShutdownItem = null;
        NotifyIcon TrayIcon = null;
        AutomaticBackupStatusWindow Window = null;

        /// <summary>
        /// Keys pair a watched path with the handler to run when it changes; the value is the last
        /// write time seen, or null while the file was absent.
        /// </summary>
        Dictionary<Tuple<string, Action<string>>, DateTime?> WatchedFilesModifiedTimes = new Dictionary<Tuple<string, Action<string>>, DateTime?>();

        /// <summary>
        /// Set only when the constructor finds automatic backups disabled, so the caller can skip
        /// running this context.
        /// </summary>
        public bool ShouldAbort { get; private set; } = false;

        /*Constructors*/

        public ApplicationContext()
        {
            // On this early path Window and TrayIcon are still null, so Shutdown only stops
            // automatic backups and exits the thread.
            if (!DomainWrappers.BackupSettings.AutomaticBackupEnabled)
            {
                Shutdown();
                ShouldAbort = true;

                return;
            }

            DomainWrappers.BackupSettings.SetinitialiAutomaticBackupAtTime();
            // Runs on a thread-pool thread, concurrently with the tray setup below.
            Task.Factory.StartNew(UpdateAutomaticBackupTask);

            /*Create tray icon*/
            TrayIcon = new NotifyIcon()
            {
                Icon = BackupRestore.Properties.Resources.Belritec_Backup
            };
            using (DomainWrappers.CommonProperties DomainProps = new DomainWrappers.CommonProperties())
            {
                // The tax year is read inside the using block, so the CommonProperties object is
                // disposed right after.
                TrayIcon.Text = "Belritec " + DomainProps.TaxYear + " Automatic Backup";
            }
            TrayIcon.MouseUp += TrayIcon_MouseUp;
            TrayIcon.BalloonTipClicked += TrayIcon_BalloonTipClick;

            /*Create tray icon context*/
            ContextMenu TrayIconMenu = new ContextMenu();

            ShowWindowItem = new MenuItem("&Show Window");
            ShowWindowItem.Click += ShowWindow_Click;

            ShutdownItem = new MenuItem("Shutdown Automatic Backups");
            ShutdownItem.Click += Shutdown_Click;

            TrayIconMenu.MenuItems.Add(ShowWindowItem);
            TrayIconMenu.MenuItems.Add("-");
            TrayIconMenu.MenuItems.Add(ShutdownItem);

            TrayIcon.ContextMenu = TrayIconMenu;

            /*Show tray icon*/
            TrayIcon.Visible = true;

            /*Initialize and run timer to check files' modified times*/
            InitializeFileModificationTimes();

            // 120000 ms gives one poll every two minutes, raised on the UI thread.
            FilePollTimer = new System.Windows.Forms.Timer()
            {
                Interval = 120000
            };
            FilePollTimer.Tick += FilePollTimer_Elapsed;
            FilePollTimer.Enabled = true;
            FilePollTimer.Start();
        }

        private void InitializeFileModificationTimes()
        {
            using (DomainWrappers.CommonOperations ops = new DomainWrappers.CommonOperations())
            {
                string setupFileDir = ops.GetSetupFileDirectory();
                string updatesDir = ops.GetUpdatesDirectory();

                /*Store initial modified time for '<setup-files-dir>/do_backup_reupload'*/
                string filePath = Path.Combine(setupFileDir, "do_backup_reupload");
                // The stored time is null when the file is absent; the first poll then treats any
                // existing file as changed.
                WatchedFilesModifiedTimes.Add(
                    Tuple.Create(filePath, (Action<string>)OnReuploadFileAppeared),
                    File.Exists(filePath) ? new FileInfo(filePath).LastWriteTime : (DateTime?)null);

                /*Check immediately if '<setup-files-dir>/do_backup_reupload' exists physically*/
                if (WatchedFilesModifiedTimes.First().Value.HasValue)
                {
                    // At this point the dictionary holds only this entry, so First() is the
                    // reupload file; a trigger left over from before start-up is acted on
                    // immediately rather than after two minutes.
                    OnReuploadFileAppeared(filePath);
                }

                /*Store initial modified time for '<setup-files-dir>/AutomaticBackup.log'*/
                filePath = Path.Combine(setupFileDir, "AutomaticBackup.log");
                // Only the reupload file gets the immediate check; the log and settings handlers
                // run only after a later poll sees a change.
                WatchedFilesModifiedTimes.Add(
                    Tuple.Create(filePath, (Action<string>)OnLogFileChanged),
                    File.Exists(filePath) ? new FileInfo(filePath).LastWriteTime : (DateTime?)null);

                /*Store initial modified time for '<setup-files-dir>/BackupSettings.xml'*/
                filePath = Path.Combine(setupFileDir, "BackupSettings.xml");
                WatchedFilesModifiedTimes.Add(
                    Tuple.Create(filePath, (Action<string>)OnSettingsFileChanged),
                    File.Exists(filePath) ? new FileInfo(filePath).LastWriteTime : (DateTime?)null);
            }
        }

        /*Events*/

        public event LogChangedHandler LogChanged;
        public event SettingsChangedHandler SettingsChanged;

        /// <summary>
        /// Raised on the status window's thread with the freshly read log info.
        /// </summary>
        public delegate void LogChangedHandler(DomainWrappers.AutomaticBackupLog.LogInfo log);
        public delegate void SettingsChangedHandler();

        /*Methods*/

        public void Shutdown()
        {
            // Closing the window raises its FormClosed handler, which clears Window and re-enables
            // the menu item.
            if (Window != null)
                Window.Close();

            DomainWrappers.BackupSettings.ShutdownAutomaticBackups();

            if (TrayIcon != null)
            {
                // The icon is hidden and cleared before Dispose so it is removed from the tray.
                TrayIcon.Visible = false;
                TrayIcon.Icon = null;

                TrayIcon.Dispose();
                TrayIcon = null;
            }

            // Ends the message loop that runs this context.
            ExitThread();
        }

        /// <summary>
        /// The WSH shell class, found by its CLSID among this program's classes (there is no COM to
        /// look it up in).
        /// </summary>
        static readonly Type WshShellClass = typeof(ApplicationContext).Assembly.GetTypes()
            .First(t => t.IsClass && t.GUID == new Guid("72C24DD5-D70A-438B-8A42-98424B88AFB8"));

        /*Internal event handlers (file polling)*/

        private void UpdateAutomaticBackupTask()
        {
            string linkPath = null;
            string targetPath = null;
            string workingDir = null;

            // BackupSettings fills in the shortcut location, its target and its working directory
            // through the ref arguments.
            DomainWrappers.BackupSettings.UpdateAutomaticBackupTask(ref linkPath, ref targetPath, ref workingDir);

            /*Create the shell and the shortcut*/
            Type tp = WshShellClass;
            // Creates the shell object from the class found by its GUID and casts it to the
            // WshShell interface.
            IWshRuntimeLibrary.WshShell shell = (IWshRuntimeLibrary.WshShell)Activator.CreateInstance(tp);
            IWshRuntimeLibrary.IWshShortcut shortcut = (IWshRuntimeLibrary.IWshShortcut)shell.CreateShortcut(linkPath);

            /*Set its values*/
            shortcut.TargetPath = targetPath;
            shortcut.WorkingDirectory = workingDir;
            shortcut.Save();
        }

        private void FilePollTimer_Elapsed(object sender, EventArgs e)
        {
            // The timer is stopped for the whole poll, so the two-minute interval counts from the
            // end of one poll and not from its start.
            FilePollTimer.Stop();

            // The relative name is resolved against the current working directory; while this file
            // exists, polling is skipped.
            if (!File.Exists("suspend_automatic_backup_polling"))
            {
                try
                {
                    // Changes are gathered first and applied in a second loop, because
                    // WatchedFilesModifiedTimes cannot be modified while it is being enumerated.
                    Dictionary<Tuple<string, Action<string>>, DateTime?> filesThatChanged = new Dictionary<Tuple<string, Action<string>>, DateTime?>();
                    
                    foreach (KeyValuePair<Tuple<string, Action<string>>, DateTime?> setUpFile in WatchedFilesModifiedTimes)
                    {
                        if (File.Exists(setUpFile.Key.Item1))
                        {
                            try
                            {
                                FileInfo info = new FileInfo(setUpFile.Key.Item1);
                                DateTime? watchedLastWriteTime = setUpFile.Value;
                                DateTime givenLastWriteTime = info.LastWriteTime;
                                // True when no time was stored, or when the stored time differs
                                // from the file's time. Example: stored null and the file now
                                // exists means changed; stored 10:00 with the file at 10:00 means
                                // unchanged; stored 10:00 with the file at 10:05 means changed.
                                if (watchedLastWriteTime.HasValue ? watchedLastWriteTime.HasValue ? (watchedLastWriteTime.GetValueOrDefault() != givenLastWriteTime) : false : true)
                                {
                                    // If reading the file info throws, nothing is recorded, so the
                                    // file is compared again on the next poll.
                                    filesThatChanged.Add(setUpFile.Key, info.LastWriteTime);
                                }
                            }
                            catch (Exception) { /*Do nothing; exceptions will just be caught again next go*/ }
                        }
                        else
                        {
                            // A missing file is stored as null and runs no handler, so when it
                            // reappears later it counts as changed.
                            filesThatChanged.Add(setUpFile.Key, null);
                        }
                    }

                    foreach (KeyValuePair<Tuple<string, Action<string>>, DateTime?> filePair in filesThatChanged)
                    {
                        // The new time is stored before the handler runs. If a handler throws, the
                        // outer catch ends this loop, and any later entries keep their old times,
                        // so they are detected again on the next poll.
                        WatchedFilesModifiedTimes[filePair.Key] = filePair.Value;

                        if (filePair.Value.HasValue)
                            filePair.Key.Item2(filePair.Key.Item1);
                    }
                }
                catch (Exception) { /*Blanket catch-all so the service doesn't fail randomly when some file stuff happens*/ }
            }
            else
            {
                /*Check if the suspension file was created more than 30 minutes ago*/
                FileInfo suspensionFile = new FileInfo("suspend_automatic_backup_polling");
                DateTime now = DateTime.Now;
                // Example: if the file was created at 10:00, a tick at 10:31 deletes it and the
                // next tick polls normally again.
                if (now.Subtract(suspensionFile.CreationTime).TotalMinutes > 30)
                {
                    File.Delete("suspend_automatic_backup_polling");
                }
            }

            FilePollTimer.Start();
        }

        /// <summary>
        /// The trigger file is deleted first, so the next poll stores null for it, and a later
        /// re-creation of the file starts another reupload.
        /// </summary>
        private void OnReuploadFileAppeared(string fileName)
        {
            /*Delete the file*/
            File.Delete(Path.Combine(fileName));

            /*Start the reupload*/
            using (Process intert2MonitorProcess = new Process())
            {
                using (DomainWrappers.CommonProperties CommonProps = new DomainWrappers.CommonProperties())
                {
                    // The child is this same executable, started from the initial working
                    // directory with the FORCE_DATE_TIME and REUPLOAD arguments.
                    intert2MonitorProcess.StartInfo.FileName = Path.Combine(CommonProps.InitialWorkingDirectory, "BackupRestore.exe");
                }
                intert2MonitorProcess.StartInfo.Arguments = "FORCE_DATE_TIME REUPLOAD";

                // Disposing the Process object after Start releases only its handle; the child
                // process keeps running.
                intert2MonitorProcess.Start();
            }
        }

        private void OnLogFileChanged(string fileName)
        {
            /*Check the log*/
            DomainWrappers.AutomaticBackupLog.LogInfo log = DomainWrappers.AutomaticBackupLog.GetAutomaticBackupLogInfo();

            /*Notify via balloon tip, or update window if open*/
            if (Window == null)
            {
                // The balloons are shown only when no window is open. Error balloons stay up for
                // 30 s and the success balloon for 20 s, and any status not listed here shows
                // nothing. Clicking a balloon opens the window.
                switch (log.AutomaticBackupStatus)
                {
                    case DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus.SFP_NOT_ENOUGH_SPACE:
                        TrayIcon.ShowBalloonTip(30000, "Insufficient Space", "There was insufficient space available in your SFP account.\n\nClick for details.", ToolTipIcon.Error);
                        break;
                    case DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus.SFP_ERROR:
                        TrayIcon.ShowBalloonTip(30000, "SFP Error", "The previous automatic backup could not be sent to SFP.\n\nClick for details.", ToolTipIcon.Error);
                        break;
                    case DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus.OTHER_ERROR:
                    {
                        // The OTHER_ERROR balloon text depends on whether the error message
                        // reports a lack of space.
                        if (log.Error.Contains("not enough space"))
                            TrayIcon.ShowBalloonTip(
                            30000,
                            "Automatic Backup Error",
                            "Not enough free space available; no backup was created.\n\nClick for details.",
                            ToolTipIcon.Error);
                        else
                            TrayIcon.ShowBalloonTip(
                            30000,
                            "Automatic Backup Error",
                            "Automatic backup encountered errors; no backup was created.\n\nClick for details.",
                            ToolTipIcon.Error);
                        break;
                    }
                    case DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus.CANCELLED_EMPTY:
                        TrayIcon.ShowBalloonTip(30000, "Automatic Backup Unnecessary", "No changes have been made since the last successful automatic backup.", ToolTipIcon.Info);
                        break;
                    case DomainWrappers.AutomaticBackupLog.AutomaticBackupStatus.SUCCESSFUL:
                        TrayIcon.ShowBalloonTip(20000, "Automatic Backup Complete", "An automatic backup was just performed successfully.\n\nClick for details.", ToolTipIcon.Info);
                        break;
                }
            }
            else
            {
                // Window updates are queued to the window's UI thread.
                Window.BeginInvoke(new Action(() =>
                {
                    // With the window open, it gets the log through LogChanged and is brought to
                    // the front instead of showing a balloon.
                    LogChanged?.Invoke(log);
                    Window.Activate();
                }));
            }
        }

        private void OnSettingsFileChanged(string fileName)
        {
            /*Notify a settings change*/
            if (Window != null)
                Window.BeginInvoke(new Action(() =>
                {
                    // The event is queued to the window's thread, while the shortcut work below
                    // continues on the poll thread.
                    SettingsChanged?.Invoke();
                }));

            /*Refollow the shortcut*/
            string linkPath = null;
            string updatedTargetPath = null;
            string updatedWorkingDir = null;

            bool haltRequired = DomainWrappers.BackupSettings.OnSettingsFileChanged(ref linkPath, ref updatedTargetPath, ref updatedWorkingDir);

            // A null linkPath means BackupSettings reported no shortcut to rewrite.
            if (linkPath != null)
            {
                Type tp = WshShellClass;
                IWshRuntimeLibrary.WshShell shell = (IWshRuntimeLibrary.WshShell)Activator.CreateInstance(tp);
                IWshRuntimeLibrary.IWshShortcut shortcut = (IWshRuntimeLibrary.IWshShortcut)shell.CreateShortcut(linkPath);

                shortcut.TargetPath = updatedTargetPath;
                shortcut.WorkingDirectory = updatedWorkingDir;
                shortcut.Save();
            }

            // The shortcut is updated before any shutdown, so it reflects the new settings either
            // way.
            if (haltRequired)
                Shutdown();
        }

        /*Internal event handlers (system tray window)*/

        private void TrayIcon_MouseUp(object sender, MouseEventArgs e)
        {
            // A left click acts like clicking a balloon: it opens the window or activates the one
            // already open.
            if (e.Button == MouseButtons.Left)
                TrayIcon_BalloonTipClick(this, null);
        }

        private void TrayIcon_BalloonTipClick(object sender, EventArgs e)
        {
            if (Window == null)
                ShowWindow_Click(this, null);
            else
                Window.Activate();
        }

        private void ShowWindow_Click(object sender, EventArgs e)
        {
            /*Create and show window*/
            Window = new AutomaticBackupStatusWindow(this);

            Window.Show();
            // Clearing Window when the form closes lets the tray handlers open a new window later.
            Window.FormClosed += (object s, FormClosedEventArgs args) =>
            {
                Window = null;
                ShowWindowItem.Enabled = true;
            };

            /*Disable tray icon menu button*/
            ShowWindowItem.Enabled = false;
        }

        private void Shutdown_Click(object sender, EventArgs e)
        {
            Shutdown();
        }
    }
}

using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Amazon.S3;
using BackupRestore.SFP;

namespace BackupRestore
{
    /// <summary>
    /// Start of BackupRestore.exe. The arguments:
    ///   FORCE_DATE_TIME            run the automatic backup now, without a window (the watcher's "Backup Now");
    ///   FORCE_DATE_TIME REUPLOAD   send the last automatic backup to SFP again, without a window;
    ///   (none)                     from the daily scheduled task: run the automatic backup when it is
    ///                              enabled and its time has come (up to 10 minutes late) and it has not
    ///                              run since; otherwise the main window opens;
    ///   [tax user] [BACKUP|RESTORE|ALL]   the main window for that tax program user, limited to
    ///                              backups or restores (ALL when no mode is given).
    /// </summary>
    public static class Program
    {
        public static SecurityMode SecurityMode { get; set; } = SecurityMode.ALL;

        public static string PassedInTaxUserName { get; set; }

        private static readonly TimeSpan ScheduledRunWindow = TimeSpan.FromMinutes(10);

        [STAThread]
        public static int Main(string[] args)
        {
            bool force = args.Any(a => a.Equals("FORCE_DATE_TIME", StringComparison.OrdinalIgnoreCase));
            bool reupload = args.Any(a => a.Equals("REUPLOAD", StringComparison.OrdinalIgnoreCase));
            foreach (var arg in args.Where(a => !a.Equals("FORCE_DATE_TIME", StringComparison.OrdinalIgnoreCase) && !a.Equals("REUPLOAD", StringComparison.OrdinalIgnoreCase)))
            {
                SecurityMode mode;
                if (Enum.TryParse(arg, true, out mode) && Enum.IsDefined(typeof(SecurityMode), mode))
                    SecurityMode = mode;
                else if (PassedInTaxUserName == null)
                    PassedInTaxUserName = arg;
            }

            if (force && reupload)
                return ReuploadAutomaticBackup() ? 0 : 1;
            if (force || (args.Length == 0 && AutomaticBackupIsDue(DateTime.Now)))
                return RunAutomaticBackup() ? 0 : 1;

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1());
            return 0;
        }

        /// <summary>
        /// True when automatic backups are on, the daily time has come no more than 10 minutes ago,
        /// and no automatic backup has run since that time today.
        /// </summary>
        public static bool AutomaticBackupIsDue(DateTime now)
        {
            var settings = BackupSettings.Deserialize();
            if (!settings.AutomaticBackupEnabled)
                return false;
            DateTime slot = now.Date + settings.AutomaticBackupAt.TimeOfDay;
            if (now < slot || now - slot > ScheduledRunWindow)
                return false;
            var log = AutomaticBackupLog.Deserialize();
            return !log.LastBackupDateTime.HasValue || log.LastBackupDateTime.Value < slot;
        }

        /// <summary>
        /// Checks the SFP sign-in of the tax program user: a saved token first, then the SFP
        /// credentials window. Null when the user gives no valid credentials.
        /// </summary>
        public static UserAuthentication AuthenticateSFPUser()
        {
            return AuthenticateSFPUser(PassedInTaxUserName);
        }

        private static UserAuthentication AuthenticateSFPUser(string taxUserName)
        {
            UserAuthentication auth = null;
            try
            {
                auth = UserAuthentication.CheckUserToken(taxUserName, SFPAccountNumberWrapper.AccountNumber);
            }
            catch (Exception ex)
            {
                CommonOperations.RecordBackupError(false, ex);
            }
            if (auth != null)
                return auth;
            using (var window = new SFPCredentialsWindow(taxUserName))
            {
                window.ShowDialog();
                return window.AuthenticatedUser;
            }
        }

        /// <summary>
        /// The automatic backup: a full backup when there is no earlier full backup in the log (or
        /// its file is gone), else a delta backup of what changed since the last backup. The result
        /// goes to AutomaticBackup.log, which the main window and the watcher show.
        /// </summary>
        public static bool RunAutomaticBackup()
        {
            var settings = BackupSettings.Deserialize();
            var log = AutomaticBackupLog.Deserialize();

            bool full = !log.LastFullBackupDateTime.HasValue
                || (!log.LastFullBackupSentToSFP && !File.Exists(log.LastFullBackupPath))
                || String.IsNullOrEmpty(log.LastSuccessfulBackupPath);
            var spec = new BackupSpecification
            {
                BackupDescription = "Automatic Backup",
                DoFullBackup = full,
                IsDeltaBackup = !full,
                IncludeDDM = settings.AutomaticBackupIncludesDDM ? BackupSpecification.DDMIncludeMode.IncludeAll : BackupSpecification.DDMIncludeMode.DontInclude,
                BackupFSDestination = settings.AutomaticBackupFSLocation,
                SendBackupToSFP = !String.IsNullOrEmpty(settings.AutomaticBackupSFPBelritecUserName),
                TaxSoftwareUserName = settings.AutomaticBackupSFPBelritecUserName,
                BackupCustomFiles = settings.BackupCustomFiles,
                BackupCustomFolders = settings.BackupCustomFolders
            };
            if (!full)
            {
                spec.PreviousBackupFilePath = Path.Combine(log.LastSuccessfulBackupPath, log.LastSuccessfulBackupFileName);
                spec.PreviousBackupFileName = log.LastSuccessfulBackupFileName;
                spec.PreviousBackupSentToSFP = log.LastSuccessfulBackupSendToSFP;
            }

            BackupDriver driver;
            try
            {
                driver = new BackupDriver(spec, settings.AutomaticBackupSFPBelritecUserName, true);
            }
            catch (Exception ex)
            {
                CommonOperations.RecordBackupError(true, ex);
                log.LastBackupDateTime = DateTime.Now;
                log.Error = ex.Message;
                log.StackTrace = ex.StackTrace;
                AutomaticBackupLog.Serialize(log);
                return false;
            }

            Exception error = null;
            AmazonS3Exception sfpError = null;
            driver.ReportBackupError += (d, ex) => error = ex;
            driver.ReportBackupSFPError += (d, ex) => sfpError = ex;
            driver.CreateBackup();

            log.LastBackupDateTime = spec.BackupDateTime;
            // The log keeps the destination folder and the archive's name apart: the watcher's window
            // shows the folder and opens it.
            log.LastBackupPath = Path.GetDirectoryName(spec.ZipFilePath);
            log.LastBackupFileName = driver.BackupFileName;
            log.LastBackupSendToSFP = spec.SendBackupToSFP;
            log.LastBackupCancelledDueToEmpty = driver.NothingToBackUp;
            log.Error = error?.Message;
            log.StackTrace = error?.StackTrace;
            log.SFPError = sfpError?.Message;
            log.LastBackupSFPAuthenticationResult = (sfpError as SFPException)?.Code ?? UserAuthentication.ResultCode.Authenticated;
            if (error == null && !driver.NothingToBackUp)
            {
                log.LastSuccessfulBackupDateTime = spec.BackupDateTime;
                log.LastSuccessfulBackupPath = Path.GetDirectoryName(spec.ZipFilePath);
                log.LastSuccessfulBackupFileName = driver.BackupFileName;
                log.LastSuccessfulBackupSendToSFP = spec.SendBackupToSFP && sfpError == null;
                if (full)
                {
                    log.LastFullBackupDateTime = spec.BackupDateTime;
                    log.LastFullBackupPath = spec.ZipFilePath;
                    log.LastFullBackupSentToSFP = log.LastSuccessfulBackupSendToSFP;
                    log.PreviousDeltaBackupPaths.Clear();
                }
                else
                    log.PreviousDeltaBackupPaths.Add(spec.ZipFilePath);
            }
            AutomaticBackupLog.Serialize(log);
            return error == null && sfpError == null;
        }

        /// <summary>
        /// Sends the last automatic backup to SFP again (after the watcher saw the re-upload marker,
        /// or "Retry Upload"), and records the outcome in the log.
        /// </summary>
        public static bool ReuploadAutomaticBackup()
        {
            var settings = BackupSettings.Deserialize();
            var log = AutomaticBackupLog.Deserialize();
            string zipFilePath = String.IsNullOrEmpty(log.LastBackupPath) || String.IsNullOrEmpty(log.LastBackupFileName) ? null : Path.Combine(log.LastBackupPath, log.LastBackupFileName);
            if (zipFilePath == null || !File.Exists(zipFilePath))
            {
                log.SFPError = "The last automatic backup file was not found; it cannot be sent to SFP.";
                AutomaticBackupLog.Serialize(log);
                return false;
            }

            Exception sfpError = null;
            try
            {
                var spec = BackupSpecification.ExtractAndDeserialize(zipFilePath);
                spec.ZipFilePath = zipFilePath;
                BackupDriver.Upload(spec, settings.AutomaticBackupSFPBelritecUserName, true);
            }
            catch (Exception ex)
            {
                CommonOperations.RecordBackupError(true, ex);
                sfpError = ex;
            }

            // A new time tells the watcher that this run has ended, so it reports the outcome.
            log.LastBackupDateTime = DateTime.Now;
            log.LastBackupSendToSFP = true;
            log.SFPError = sfpError?.Message;
            log.LastBackupSFPAuthenticationResult = (sfpError as SFPException)?.Code ?? UserAuthentication.ResultCode.Authenticated;
            if (sfpError == null && log.LastSuccessfulBackupFileName == log.LastBackupFileName)
                log.LastSuccessfulBackupSendToSFP = true;
            AutomaticBackupLog.Serialize(log);
            return sfpError == null;
        }
    }
}

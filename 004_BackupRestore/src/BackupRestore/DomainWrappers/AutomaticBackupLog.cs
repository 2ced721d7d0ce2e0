/*
 * Reads the automatic backup log inside a short-lived AppDomain and turns it into a serializable
 * LogInfo snapshot with a computed status. The static constructor records the log's last backup
 * time when the class is first used. Each GetAutomaticBackupLogInfo call compares the log against
 * that remembered time, so a real status is reported once for each new backup and NOTHING_DONE
 * after that. Values cross the domain boundary only through SetData/GetData, and the domain is
 * unloaded before the method returns.
 */
using BackupRestore;
using System;

namespace BackupRestore.DomainWrappers
{
    static public class AutomaticBackupLog
    {
        /// <summary>
        /// Last backup time seen by this domain, or null if the log had no backup time. Static
        /// fields are separate in each AppDomain, so this value is passed into and out of the child
        /// domain through the "lastDateTime" slot rather than read there directly.
        /// </summary>
        static DateTime? PreviousLastBackupDateTime = null;
        static AutomaticBackupLog()
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("automatic backup log GetAutomaticBackupLogInfo");
            backupRestoreAppDomain.SetData("lastDateTime", PreviousLastBackupDateTime);
            // The lambda captures no locals. A lambda that captures locals compiles to a closure
            // object that cannot be marshalled into another domain, so data travels through
            // SetData instead.
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var log = BackupRestore.AutomaticBackupLog.Deserialize();
                currentAppDomain.SetData("lastDateTime", log.LastBackupDateTime);
            });
            PreviousLastBackupDateTime = (DateTime?)backupRestoreAppDomain.GetData("lastDateTime");
            AppDomain.Unload(backupRestoreAppDomain);
        }
        /// <summary>
        /// Marked serializable so that the instance built in the child domain can be copied back to
        /// the caller through GetData.
        /// </summary>
        [Serializable]
        public class LogInfo
        {
            public string Error { get; set; }
            public string SFPError { get; set; }
            public DateTime? LastBackupDateTime { get; set; }
            public string LastBackupPath { get; set; }
            public DateTime? LastSuccessfulBackupDateTime { get; set; }
            public string LastSuccessfulBackupPath { get; set; }
            public bool CancelledDueToEmpty { get; set; }
            public bool NotEnoughSFPSpace { get; set; }
            public bool LastBackupSendToSFP { get; set; }
            public bool LastSuccessfulBackupSendToSFP { get; set; }
            public AutomaticBackupStatus AutomaticBackupStatus { get; set; }
        }
        public enum AutomaticBackupStatus
        {
            NOTHING_DONE,
            SFP_NOT_ENOUGH_SPACE,
            SFP_ERROR,
            CANCELLED_EMPTY,
            OTHER_ERROR,
            SUCCESSFUL,
        }
        static public LogInfo GetAutomaticBackupLogInfo()
        {
            var backupRestoreAppDomain = AppDomain.CreateDomain("automatic backup log GetAutomaticBackupLogInfo");
            backupRestoreAppDomain.SetData("lastDateTime", PreviousLastBackupDateTime);
            backupRestoreAppDomain.DoCallBack(() =>
            {
                var currentAppDomain = AppDomain.CurrentDomain;
                var log = BackupRestore.AutomaticBackupLog.Deserialize();
                var info = new LogInfo
                {
                    Error = log.Error,
                    SFPError = log.SFPError,
                    LastBackupDateTime = log.LastBackupDateTime,
                    LastSuccessfulBackupDateTime = log.LastSuccessfulBackupDateTime,
                    LastBackupPath = log.LastBackupPath,
                    LastSuccessfulBackupPath = log.LastSuccessfulBackupPath,
                    CancelledDueToEmpty = log.LastBackupCancelledDueToEmpty,
                    NotEnoughSFPSpace = log.LastBackupSFPAuthenticationResult == BackupRestore.SFP.UserAuthentication.ResultCode.NOT_ENOUGH_SPACE,
                    LastBackupSendToSFP = log.LastBackupSendToSFP,
                    LastSuccessfulBackupSendToSFP = log.LastSuccessfulBackupSendToSFP,
                };
                // Nullable equality treats two nulls as equal. For example, if the constructor
                // stored 09:00 and the log now shows 10:00, a status is computed and 10:00 is
                // stored; a later call while the log still shows 10:00 yields NOTHING_DONE.
                if (log.LastBackupDateTime == (DateTime?)currentAppDomain.GetData("lastDateTime"))
                    info.AutomaticBackupStatus = AutomaticBackupStatus.NOTHING_DONE;
                else
                {
                    currentAppDomain.SetData("lastDateTime", log.LastBackupDateTime);
                    // Priority order: any SFP result other than AUTHORIZED wins over a recorded
                    // error, and a recorded error wins over an empty-cancel. Only when none of
                    // these applies is the run SUCCESSFUL.
                    if (log.LastBackupSFPAuthenticationResult != SFP.UserAuthentication.ResultCode.AUTHORIZED)
                    {
                        if(log.LastBackupSFPAuthenticationResult == SFP.UserAuthentication.ResultCode.NOT_ENOUGH_SPACE)
                            info.AutomaticBackupStatus = AutomaticBackupStatus.SFP_NOT_ENOUGH_SPACE;
                        else
                            info.AutomaticBackupStatus = AutomaticBackupStatus.SFP_ERROR;
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(log.Error))
                            info.AutomaticBackupStatus = AutomaticBackupStatus.OTHER_ERROR;
                        else if (log.LastBackupCancelledDueToEmpty)
                            info.AutomaticBackupStatus = AutomaticBackupStatus.CANCELLED_EMPTY;
                        else
                            info.AutomaticBackupStatus = AutomaticBackupStatus.SUCCESSFUL;
                    }
                }
                currentAppDomain.SetData("result", info);
            });
            var log = (LogInfo)backupRestoreAppDomain.GetData("result");
            // Copies the possibly advanced time back out so the next call compares against it.
            // This must be read before Unload, because an unloaded domain can no longer be
            // queried.
            PreviousLastBackupDateTime = (DateTime?)backupRestoreAppDomain.GetData("lastDateTime");
            AppDomain.Unload(backupRestoreAppDomain);
            return log;
        }
    }
}

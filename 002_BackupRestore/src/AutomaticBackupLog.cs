using System;
using System.IO;
using BackupRestore.SFP;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Threading.Tasks;

namespace BackupRestore
{
    /// <summary>
    /// Class representing the data we'll write to the automatic backup log file (our way to communicate the results of automatic backup back to the UI)
    /// </summary>
    public class AutomaticBackupLog
    {
        /// <summary>
        /// Static constructor of xml serializer so that it can be initialized detached from the UI to speed up startup
        /// </summary>
        static AutomaticBackupLog()
        {
            // Built on a background task because constructing an XmlSerializer for this type is
            // slow; the Serializer getter waits for it.
            SerializerConstructTask = Task.Factory.StartNew(() => _Serializer = new XmlSerializer(typeof(AutomaticBackupLog)));
        }
        private static Task SerializerConstructTask = null;
        private static XmlSerializer _Serializer = null;
        public static XmlSerializer Serializer
        {
            get
            {
                // Wait blocks until construction finishes; if construction threw, Wait throws
                // instead of returning null.
                if (!SerializerConstructTask.IsCompleted) // so this is technically unlikely / shouldn't really happen normally but if it does we'll wait instead :)
                    SerializerConstructTask.Wait();
                return _Serializer;
            }
        }

        /// <summary>
        /// Gets the path to the automatic backup log file
        /// </summary>
        public static string LogPath
        {
            get
            {
                return Path.Combine(CommonOperations.GetSetupFileDirectory(), "AutomaticBackup.log");
            }
        }

        #region properties
        /// <summary>
        /// Gets or sets the most recent backup path
        /// </summary>
        public string LastBackupPath { get; set; }
        /// <summary>
        /// Gets or sets the most recent backup file name
        /// </summary>
        public string LastBackupFileName { get; set; }
        /// <summary>
        /// Gets or sets the date/time of the most recent backup
        /// </summary>
        public DateTime? LastBackupDateTime { get; set; }

        /// <summary>
        /// Whether or not the last automatic backup attempt was cancelled due to having no returns to backup
        /// </summary>
        public bool LastBackupCancelledDueToEmpty { get; set; }

        /// <summary>
        /// Gets or sets the most recent successful backup path
        /// </summary>
        public string LastSuccessfulBackupPath { get; set; }
        /// <summary>
        /// Gets or sets the most recent successful backup file name
        /// </summary>
        public string LastSuccessfulBackupFileName { get; set; }
        /// <summary>
        /// Gets or sets the date/time of the most recent successful backup
        /// </summary>
        public DateTime? LastSuccessfulBackupDateTime { get; set; }

        /// <summary>
        /// Gets or sets the most recent backup attempt SFP upload result
        /// </summary>
        public SFP.UserAuthentication.ResultCode LastBackupSFPAuthenticationResult { get; set; } = SFP.UserAuthentication.ResultCode.Authenticated;
        /// <summary>
        /// Gets or sets whether the most recent backup attempt tried to send the backup file to SFP (we consider this as included in SentToSFP)
        /// </summary>
        public bool LastBackupSendToSFP { get; set; }
        /// <summary>
        /// Gets or sets whether the most recent successful backup attempt tried to send the backup file to SFP (we consider this as included in SentToSFP)
        /// </summary>
        public bool LastSuccessfulBackupSendToSFP { get; set; }

        /// <summary>
        /// Gets or sets the time of the most recent full backup
        /// </summary>
        public DateTime? LastFullBackupDateTime { get; set; }
        /// <summary>
        /// Gets or sets the path of the most recent full backup
        /// </summary>
        public string LastFullBackupPath { get; set; }
        /// <summary>
        /// Gets or sets whether the most recent full backup was sent to SFP
        /// </summary>
        public bool LastFullBackupSentToSFP { get; set; }

        /// <summary>
        /// Gets or sets the path for delta backups that have been generated since the most recent full backup (empty if there have not been any)
        /// </summary>
        public List<string> PreviousDeltaBackupPaths { get; set; } = new List<string>();
        #endregion

        /// <summary>
        /// Gets or sets information pertaining to whether information was able to reach the SFP
        /// (we set this independently of the overall error in case we were able to construct the SFP-zip successfully, but the backup failed to save where expected)
        /// (we do this so that if the backup failed for some other reason, we can notify the user of the failing SFP information at a further date, even if it's outside the scope of the general error)
        /// </summary>
        public string Error { get; set; }

        /// <summary>
        /// Gets or sets information about whether the most recent attempt to save to a user's SFP directory failed (null if this was not a target for the current backup)
        /// </summary>
        public string SFPError { get; set; }

        /// <summary>
        /// Gets or sets the stack trace of the last exception
        /// </summary>
        public string StackTrace { get; set; }

        /// <summary>
        /// Loads the log from disk
        /// </summary>
        /// <returns>The current state of the log as of the last execution of automatic backup or a new log if one is not on record</returns>
        public static AutomaticBackupLog Deserialize()
        {
            // A missing file yields a fresh log with default values, the same as a read failure.
            if (File.Exists(LogPath))
            {
                while (!Win32FileOperations.CanReadFile(LogPath)) ; // make sure we're not leaving any handle open for the log file

                try
                {
                    using (StreamReader sr = new StreamReader(LogPath))
                    {
                        // A root element of another type makes the cast give null, which is
                        // returned to the caller as is.
                        return Serializer.Deserialize(sr) as AutomaticBackupLog;
                    }
                }
                catch (Exception)
                {
                    // A deserialization or I/O failure only shows a message, and a default log is
                    // returned so callers can continue.
                    MessageBox.Show("An unexpected error occurred while attempting to load the automatic backup log; you may not have read access to the CF folder in the Ledgerfield installation that is currently being used or the file may be corrupt.\n\nAutomatic backup history will not be available until this issue is addressed.", "Error Loading Automatic Backup Log", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return new AutomaticBackupLog();
                }
            }
            return new AutomaticBackupLog();
        }

        /// <summary>
        /// Saves the log to disk
        /// </summary>
        public static void Serialize(AutomaticBackupLog log)
        {
            try
            {
                // StreamWriter overwrites the whole file, so each save replaces the previous log
                // rather than appending to it.
                using (StreamWriter sw = new StreamWriter(LogPath))
                {
                    Serializer.Serialize(sw, log);
                }
            }
            catch (Exception)
            {
                // A write failure is reported to the user rather than thrown, so callers cannot
                // tell that the save failed.
                MessageBox.Show("Make sure that the current user has write permissions to the CF folder in the Ledgerfield installation that is currently being used.\n\nAutomatic backups will not work as expected until this issue is resolved.", "Unable to Update Automatic Backup Log", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
    }
}

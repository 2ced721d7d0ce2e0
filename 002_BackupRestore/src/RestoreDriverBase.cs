/*
 * Gives restore drivers the shared plumbing: events for progress, finish and failure, raised
 * through protected helpers, plus a marker file asking automatic backup polling to pause while
 * files are rewritten. On error, the working directory is also reset before subscribers are
 * notified.
 */
using System;
using System.Threading.Tasks;
using System.IO;
using System.IO.Compression;
using DMI.Common;
using Data;
using DMI.Data;
using Support;
using DMI.API_Services;
using ApiServices;
using System.IO.Compression;

namespace BackupRestore {
    public abstract class RestoreDriverBase {
        public abstract int RestoreStepCount { get; }
        public abstract void PerformRestore();
        /// <summary>
        /// Creates an empty marker file in the current directory. The using block closes the handle
        /// at once, so the later delete is not blocked by this process.
        /// </summary>
        protected void SuspendWatcherPolling() {
            using(File.Create("suspend_automatic_backup_polling")) { }
        }
        protected void ResumeWatcherPolling() {
            // Fire-and-forget. A successful delete ends the loop because the file no longer
            // exists. Each failed delete waits one second, and the task gives up after five
            // failures, leaving the marker in place.
            Task.Factory.StartNew(() => {
                int count = 0;
                while(File.Exists("suspend_automatic_backup_polling") && count < 5) {
                    try {
                        File.Delete("suspend_automatic_backup_polling");
                    } catch(Exception) {
                        count++;
                        System.Threading.Thread.Sleep(1000);
                    }
                }
            });
        }
        public delegate void ReportRestoreProgressHandler(RestoreDriverBase driver, string progress);
        public event ReportRestoreProgressHandler ReportRestoreProgress;
        protected void InvokeReportRestoreProgress(string message) {
            if(ReportRestoreProgress != null)
                ReportRestoreProgress(this, message);
        }
        public delegate void ReportRestoreHandler(RestoreDriverBase driver);
        public event ReportRestoreHandler ReportRestoreFinished;
        protected void InvokeReportRestoreFinished() {
            if(ReportRestoreFinished != null)
                ReportRestoreFinished(this);
        }
        public delegate void ReportRestoreErrorHandler(RestoreDriverBase driver, Exception error);
        public event ReportRestoreErrorHandler ReportRestoreError;
        /// <summary>
        /// The error is recorded and the working directory reset before subscribers run, so
        /// handlers see the initial working directory.
        /// </summary>
        protected void OnRestoreError(Exception ex) {
            CommonOperations.RecordRestoreError(ex);
            Directory.SetCurrentDirectory(CommonProperties.InitialWorkingDirectory);
            if(ReportRestoreError != null)
                ReportRestoreError(this, ex);
        }
    }
}

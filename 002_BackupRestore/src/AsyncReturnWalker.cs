using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.IO;

namespace BackupRestore
{
    /// <summary>
    /// Class that asynchronously walks returns as they're restored and updates their last modified datetimes/folder structure as necessary to speed up the restore process
    /// </summary>
    public class AsyncReturnWalker
    {
        private Task UnderlyingTask = null;
        private IEnumerable<BackupReturn> ReturnsToWalk = null;
        private bool KeepDirectoryModifiedTimes = true, KeepFileSourceInformation = false;

        /// <summary>
        /// Action to call periodically for testing in order to emulate a user cancellation
        /// </summary>
        private Action TestCancelAction = null;

        /// <summary>
        /// Returns are walked in parallel, and each BackupReturn is updated by exactly one
        /// iteration.
        /// </summary>
        public AsyncReturnWalker(IEnumerable<BackupReturn> returns, bool getFileMetaOnly, bool getFileContentInfo, Action testCancelAction = null)
        {
            ReturnsToWalk = returns;
            KeepDirectoryModifiedTimes = getFileMetaOnly;
            KeepFileSourceInformation = getFileContentInfo;
            TestCancelAction = testCancelAction;
        }

        public void Start()
        {
            // Start must be called before WaitForFinish or IsRunning, since both dereference
            // UnderlyingTask.
            UnderlyingTask = Task.Factory.StartNew(WalkReturns);
        }

        private void WalkReturns()
        {
            List<BackupReturn> ThingsThatNeedSourceInformation = new List<BackupReturn>();
            // Each iteration writes only to its own taxReturn and local lists, so no locking is
            // needed between returns.
            Parallel.ForEach(ReturnsToWalk, taxReturn =>
            {
                // If the user cancelled our operation, don't bother with the rest of this, we just want to close out as quickly as possible so we don't leave the user waiting
                TestCancelAction?.Invoke();

                // Loop through and tabulate all of the files in the return's data folder
                string data_belritec3_folder = Path.Combine(CommonOperations.GetCurrentDataDirectory(), taxReturn.Folder.ToString(), taxReturn.HashedId);
                List<SimpleFileEntry> contained_folder_structure = new List<SimpleFileEntry>();
                // Starts at DateTime.MinValue; an empty folder leaves LastModifiedDate at that
                // value.
                DateTime last_modified_date_found = new DateTime();

                DirectoryInfo data_belritec3_folder_info = new DirectoryInfo(data_belritec3_folder);

                // File entries always contain the last modified date and go first in the ordering
                foreach (var file in data_belritec3_folder_info.EnumerateFiles("*", SearchOption.AllDirectories))
                {
                    // Files are added before directories, so in ReturnFolderContent every file
                    // entry precedes every directory entry.
                    contained_folder_structure.Add(new SimpleFileEntry() { Source = file.FullName, LastModifiedAt = file.LastWriteTime });
                    if (file.LastWriteTime > last_modified_date_found)
                        last_modified_date_found = file.LastWriteTime;
                }

                // Directory entries may or may not contain the last modified date and go after all of the file entries
                if (KeepDirectoryModifiedTimes && !KeepFileSourceInformation) // This is the better of the "two paths", so we'll check this first
                {
                    foreach (var directory in data_belritec3_folder_info.EnumerateDirectories("*", SearchOption.AllDirectories))
                    {
                        if (directory.LastWriteTime > last_modified_date_found)
                            last_modified_date_found = directory.LastWriteTime;
                    }
                }
                else if (!KeepDirectoryModifiedTimes && KeepFileSourceInformation)
                {
                    // Directory entries here carry only the path; LastModifiedAt stays at its
                    // default value.
                    foreach (var directory in Directory.EnumerateDirectories(data_belritec3_folder, "*", SearchOption.AllDirectories))
                    {
                        contained_folder_structure.Add(new SimpleFileEntry() { Source = directory }); // The last modified date is not applicable to these entries
                    }
                }
                else if (KeepDirectoryModifiedTimes && KeepFileSourceInformation)
                {
                    foreach (var directory in data_belritec3_folder_info.EnumerateDirectories("*", SearchOption.AllDirectories))
                    {
                        contained_folder_structure.Add(new SimpleFileEntry() { Source = directory.FullName, LastModifiedAt = directory.LastWriteTime });
                        if (directory.LastWriteTime > last_modified_date_found)
                            last_modified_date_found = directory.LastWriteTime;
                    }
                }

                taxReturn.LastModifiedDate = last_modified_date_found;
                // ReturnFolderContent is replaced only when source information is kept; otherwise
                // the return keeps its previous list.
                if (KeepFileSourceInformation)
                    taxReturn.ReturnFolderContent = contained_folder_structure;
            });

            // Raised on the background thread only after every return is processed; if an
            // iteration throws, Parallel.ForEach throws and this is never raised.
            ReportProcessingDone?.Invoke();
        }
        public delegate void NoArgHandler();
        public event NoArgHandler ReportProcessingDone;

        public void WaitForFinish()
        {
            UnderlyingTask.Wait();
        }

        public bool IsRunning { get { return !UnderlyingTask.IsCompleted; } }
    }
}

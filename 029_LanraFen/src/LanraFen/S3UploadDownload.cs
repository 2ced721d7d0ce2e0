/*
 * Each download request becomes one progress-grid row holding its S3 key, file name and local
 * path. The whole list goes to S3Utilities.DownLoadFilePB in one call. Each row's Result is then
 * checked, and completed files can be opened.
 */
using ObroLin;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;

namespace LanraFen
{
    class S3UploadDownload
    {

        /// <summary>
        /// Uses the caller's S3Utilities when one is passed, otherwise creates a new one. With
        /// bShowFile true, each file whose row reports Complete is opened afterwards.
        /// </summary>
        public static string DownloadFileS3(List<DownLoadModel> FileListSend, S3Utilities s3 = null, bool bShowFile = false)
        {
            var result = "";
            if (s3 == null)
                s3 = new S3Utilities();
            List<GridProgressData> FilesForPB = new List<GridProgressData>();
            int IDRow = 0;
            foreach (var item in FileListSend)
            {
                // The grid shows only the last segment of the local path, so C:\dl\a.pdf is shown
                // as a.pdf.
                string fileName = Path.GetFileName(item.StoreLocation);
                int whichDataRow = 0; // In case we have multiple rows for the same file (e.g. as we do when we have to attach an Audit Trail)
                int Seconds = 0;
                GridProgressData gpdProg = new GridProgressData();
                gpdProg.S3Key = item.S3DownloadKey;
                gpdProg.FileName = fileName;
                gpdProg.FilePath = item.StoreLocation;
                gpdProg.SizeInBytes = Seconds;
                FilesForPB.Add(gpdProg);
                IDRow += 1;
            }
            

            // Create PB
            if (FilesForPB.Count > 0)
            {
                // Runs only for a non-empty list, so an empty input makes no download call and
                // returns an empty string.
                s3.DownLoadFilePB(FilesForPB, false);

                // All PB rows are Completed!!!
                foreach ( var item in FilesForPB)
                {
                    switch (item.Result)
                    {
                        case TransmissionResultState.Complete:
                            if (bShowFile)
                            {
                                string filePath = item.FilePath;
                                // Process.Start with a file path opens the file with its
                                // associated program, using the StoreLocation path copied into the
                                // row.
                                Process.Start(filePath);
                            }
                            break;
                        case TransmissionResultState.Cancel:
                            
                            break;
                        case TransmissionResultState.Failed:
                            
                            break;
                        default:
                            
                            break;
                    }
                }
            }
            return result;
            
        }

        /// <summary>
        /// StoreLocation is the local file path, and S3DownloadKey is the key copied into the grid
        /// row.
        /// </summary>
        public class DownLoadModel
        {
            public string StoreLocation { get; set; }

            public string S3DownloadKey { get; set; }
        }
       
    }
}

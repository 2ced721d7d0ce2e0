using System;

namespace ObroLin
{
    /// <summary>
    /// One row of the S3Progress window: the file, its key, and the outcome written back by the
    /// window once the transfer ends.
    /// </summary>
    public class GridProgressData
    {
        public string S3Key { get; set; }
        public string FileName { get; set; }
        public string FilePath { get; set; }
        public long SizeInBytes { get; set; }
        public TransmissionResultState Result { get; set; }
        public Exception Exception { get; set; }
    }

    /// <summary>
    /// One file of a headless transfer (S3Utilities.UploadFiles/DownloadFiles).
    /// </summary>
    public class UploadDownloadFileInfo
    {
        public string S3Key { get; set; }
        public string FilePath { get; set; }
        public TransmissionResultState Result { get; set; }
        public Exception Exception { get; set; }
    }

    /// <summary>
    /// One key for S3Utilities.DeleteFiles, with its outcome.
    /// </summary>
    public class DeleteFileInfo
    {
        public string S3Key { get; set; }
        public TransmissionResultState Result { get; set; }
        public Exception Exception { get; set; }
    }
}

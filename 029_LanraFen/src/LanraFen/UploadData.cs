using System.Collections.Generic;

namespace LanraFen
{
    /// <summary>
    /// The outcome of one upload batch (FrmFiles.UploadFileS3): the server's reply, the files sent,
    /// the folder they went to, and Status, the number of files stored or -1 when none was.
    /// </summary>
    public class UploadData
    {
        public UploadData(string successMessage, string uploadedTo, long status)
        {
            Success = successMessage;
            UploadedTo = uploadedTo;
            Status = status;
        }

        public string Success { get; set; }
        public string UploadedTo { get; }
        public long Status { get; set; }
        public List<string> FilesUploaded { get; } = new List<string>();
        /// <summary>File name and reason, for each file that failed.</summary>
        public List<KeyValuePair<string, string>> FilesExceptionList { get; } = new List<KeyValuePair<string, string>>();
    }
}

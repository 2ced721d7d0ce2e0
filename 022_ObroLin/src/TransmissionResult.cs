namespace ObroLin
{
    /// <summary>
    /// Result of a single-file transfer through the progress window
    /// (S3Utilities.UploadFilePB/DownloadFilePB with a path and a key). Nothing reads a member
    /// of it yet.
    /// </summary>
    public class TransmissionResult
    {
    }
}

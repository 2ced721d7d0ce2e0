using Amazon.S3;
using Amazon.S3.Transfer;

namespace BackupRestore
{
    /// <summary>
    /// Class representing a communication error with the SFP
    /// </summary>
    public class SFPException : AmazonS3Exception
	{
		/// <summary>
		/// Derives from AmazonS3Exception so existing S3 error handling also catches portal
		/// failures; Code and Driver are fixed once constructed.
		/// </summary>
		public SFPException(string message, BackupDriver driver, SFP.UserAuthentication.ResultCode code) : base(message)
		{
			Driver = driver;
			Code = code;
		}

        /// <summary>
        /// Gets or sets the status code of the result
        /// </summary>
		public SFP.UserAuthentication.ResultCode Code { get; private set; }

		/// <summary>
		/// Gets or sets the source driver to the exception
		/// </summary>
		public BackupDriver Driver { get; private set; }
    }
}

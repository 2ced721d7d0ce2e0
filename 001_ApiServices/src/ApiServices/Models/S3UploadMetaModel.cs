/*
 * Describes a file to upload: its path, name, size in a long and a return message, plus a flag to
 * skip the upload email and optional email text.
 */
using System.Web;

namespace ApiServices.Models
{
    public class S3UploadMetaModel
    {
        public S3UploadMetaModel()
        {
        }

        public S3UploadMetaModel(string pathIn, string filenameIn, long filesizeIn, string returnmessageIn)
        {
            path = pathIn;
            filename = filenameIn;
            filesize = filesizeIn;
            returnmessage = returnmessageIn;
        }

        /// <summary>
        /// With exactly four arguments, C# picks the four-parameter constructor, not this one, so
        /// DontSendUploadEmail stays false and emailtext stays null. The defaults apply only with a
        /// fifth argument: (p, f, 10, m, false) sets emailtext to "".
        /// </summary>
        public S3UploadMetaModel(string pathIn, string filenameIn, long filesizeIn, string returnmessageIn, 
            bool dontsenduploademail = true, string emailtextIn = "")
        {
            path = pathIn;
            filename = filenameIn;
            filesize = filesizeIn;
            returnmessage = returnmessageIn;
            DontSendUploadEmail = dontsenduploademail;
            emailtext = emailtextIn;
        }

        public string path { get; set; }

        public string filename { get; set; }

        public long filesize { get; set; }

        public string returnmessage { get; set; }

        public bool DontSendUploadEmail { get; set; }
        public string emailtext { get; set; }
    }
}

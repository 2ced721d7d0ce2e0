/*
 * Describes a file to download: path, name, size, return message and a meta id. Unlike the upload
 * model, filesize is a string here, so no numeric conversion happens.
 */
using System.Web;

namespace ApiServices.Models
{
    public class S3DownloadMetaModel
    {
        public S3DownloadMetaModel()
        {
        }

        public S3DownloadMetaModel(string pathIn, string filenameIn, string filesizeIn, string returnmessageIn, int metaidIn)
        {
            this.path = pathIn;
            this.filename = filenameIn;
            this.filesize = filesizeIn;
            this.returnmessage = returnmessageIn;
            this.metaid = metaidIn;
        }

        public string path { get; set; }

        public string filename { get; set; }

        public string filesize { get; set; }

        public string returnmessage { get; set; }
        
        public int metaid { get; set; }
    }
}

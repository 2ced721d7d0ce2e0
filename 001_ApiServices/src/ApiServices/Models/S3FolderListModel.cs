/*
 * Names one folder and its S3 key, filled through the setters.
 */
using System.Web;

namespace ApiServices.Models
{
    public class S3FolderListModel
    {
        public string FolderName { get; set; }
        public string FolderS3Key { get; set; }

    }
}

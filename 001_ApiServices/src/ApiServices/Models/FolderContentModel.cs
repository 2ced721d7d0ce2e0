/*
 * Describes one file or folder entry: its name, type, location, size text, upload, download and
 * expire dates, owner ids and S3 key. It is built empty and filled by setters, or built from a
 * dictionary row that supplies only four of these.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace ApiServices.Models
{
    public class FolderContentModel
    {
        public string Name { get; set; }
        public string Type { get; set; }
        public string FilePathLocation { get; set; }
        public DateTime? UploadDate { get; set; } = null;

        /// <summary>
        /// Assigning null stores null.
        /// </summary>
        public string Size {
            get => _size;
            set => _size = value?.ToString();
        }

        public DateTime? DownloadDate { get; set; } = null;
        public DateTime? ExpireDate { get; set; } = null;
        public int? UserLoginID { get; set; } = null;
        public string S3Key { get; set; }
        public string LoginID { get; set; }
        private string _size;

        /// <summary>
        /// All four keys must be present, or the indexer throws. Name, Type and S3Key must hold
        /// strings or null. Convert.ToDateTime turns a null UploadDate into DateTime.MinValue, so
        /// UploadDate is never null here.
        /// </summary>
        public FolderContentModel(Dictionary<string, object> dict)
        {
            this.Name = (string) dict["Name"];
            this.Type = (string) dict["Type"];
            this.UploadDate = Convert.ToDateTime(dict["UploadDate"]);
            this.S3Key = (string) dict["S3Key"];
        }

        public FolderContentModel()
        {
        }
    }
}

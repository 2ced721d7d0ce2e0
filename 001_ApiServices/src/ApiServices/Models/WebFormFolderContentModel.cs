/*
 * Has the same members as FolderContentModel plus IsMultiPage, DisplayName and DontDisplay. It has
 * no constructor of its own, so every member, including the null-keeping Size, is set one by one.
 */
using System;
using System.Web;

namespace ApiServices.Models
{
    public class WebFormFolderContentModel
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
    
        public bool IsMultiPage { get; set; }
        public string DisplayName { get; set; }
        public bool DontDisplay { get; set; }
        private string _size;
    }
}

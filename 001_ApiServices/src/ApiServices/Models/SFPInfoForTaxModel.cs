/*
 * Collects a portal's domain, client and from-preparer paths, size limit and usage figures,
 * storage location, and S3 bucket, credentials and paths. PortalTotalSize is kept as text while
 * the other size figures are longs.
 */
using System.Web;

namespace ApiServices.Models
{
    public class SFPInfoForTaxModel
    {
        public string DomainName { get; set; }
        public string ClientPath { get; set; }
        public string FromPreparerFolder { get; set;}

        public long MaxFileSize { get; set; }
        public long PortalRemaining { get; set; }
        public string PortalTotalSize { get; set; }
        public long PortalUsed { get; set; }

        public string StorageLocation { get; set; }
    
        public string S3Bucket { get; set; }
        public string S3TempCredentials { get; set; }
        public string S3ClientPath { get; set; }
        public string S3PublicPath { get; set; }
        public string S3PrivatePath { get; set; }

    }
}

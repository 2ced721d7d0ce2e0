/*
 * Holds a policy string and an S3 signature string.
 */
using System.Web;

namespace ApiServices.Models
{
    public class PolicySignatureModel
    {
        public string policy { get; set; }
        public string s3signature { get; set; }
    }
}

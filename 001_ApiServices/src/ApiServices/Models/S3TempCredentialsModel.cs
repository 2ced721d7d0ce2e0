/*
 * Bundles a temporary-credentials string, a bucket name and an access key id as plain strings.
 * Build it empty, or pass all three.
 */
using System.Web;

namespace ApiServices.Models
{
    public class S3TempCredentialsModel
    {
        public string s3TempCredentials { get; set; }
        public string s3bucket { get; set; }
        public string awsaccesskeyid { get; set; }

        public S3TempCredentialsModel()
        {
        }

        public S3TempCredentialsModel(string s3tempcredentials, string s3bucketIn, string awsaccesskeyidIn)
        {
            this.s3TempCredentials = s3tempcredentials;
            s3bucket = s3bucketIn;
            awsaccesskeyid = awsaccesskeyidIn;
        }
    }
}

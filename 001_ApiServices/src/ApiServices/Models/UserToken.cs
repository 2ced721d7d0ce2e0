namespace ApiServices.Models
{
    /// <summary>
    /// Pairs a user name with a service token string.
    /// </summary>
    public class UserToken
    {
        public string UserName { get; set; }
        public string token { get; set; }
        /// <summary>The S3 access key id of the signed-in user (the documents manager hands it to the portal pane).</summary>
        public string AccessKeyId { get; set; }
        
        public UserToken(string username, string tokenIn)
        {
            this.UserName = username;
            this.token = tokenIn;
        }
    }
}

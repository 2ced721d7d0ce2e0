namespace ApiServices.Models
{
    /// <summary>
    /// Pairs a user name with a service token string.
    /// </summary>
    public class UserToken
    {
        public string UserName { get; set; }
        public string token { get; set; }
        
        public UserToken(string username, string tokenIn)
        {
            this.UserName = username;
            this.token = tokenIn;
        }
    }
}

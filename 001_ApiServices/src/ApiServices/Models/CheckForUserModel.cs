namespace ApiServices.Models
{
    /// <summary>
    /// Looks a client up by portal name; the answer carries the client's user ID, or -1 when no
    /// client has that portal.
    /// </summary>
    public class CheckForUserModel
    {
        public string ClientPortalName { get; set; }
        public int UserID { get; set; } = -1;
    }
}

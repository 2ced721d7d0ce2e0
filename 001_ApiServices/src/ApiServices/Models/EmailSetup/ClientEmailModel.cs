namespace ApiServices.Models.EmailSetup
{
    /// <summary>
    /// The body of the portal's e-mail requests: who gets it (e-mail, login, portal) and the
    /// HTML or message text to send.
    /// </summary>
    public class ClientEmailModel
    {
        public string Email { get; set; }
        public string Login { get; set; }
        public string ClientPortalName { get; set; }
        public string Html { get; set; }
        public bool IsNewClient { get; set; }
    }
}

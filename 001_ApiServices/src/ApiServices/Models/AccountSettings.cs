namespace ApiServices.Models
{
    /// <summary>
    /// The firm's portal settings the desktop panes show: firm name, logo path, portal (domain)
    /// name and whether the organizer e-mail is offered.
    /// </summary>
    public class AccountSettings
    {
        public string FirmName { get; set; }
        public string LogoPath { get; set; }
        public string PortalName { get; set; }
        public bool chkShowOrganizer { get; set; }
    }
}

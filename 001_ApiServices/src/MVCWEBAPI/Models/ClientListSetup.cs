/*
 * Plain data row for one client: portal name, optional size, contact and login details, access and
 * connect-user flags, and a site value.
 */
namespace MVCWEBAPI.Models
{
    public class ClientListSetup
    {
        public string ClientPortalName { get; set; }
        public int? Size { get; set; }
        public string email { get; set; }
        public bool Accessed { get; set; }
        public int ID { get; set; }
        public string First { get; set; }
        public string Last { get; set; }
        public string LoginID { get; set; }
        public string Pwd { get; set; }
        public bool IsConnectUser { get; set; }
        public string SFPSite { get; set; }
    }
}

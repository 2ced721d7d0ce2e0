/*
 * Plain data record for one portal client, holding identity, contact and login fields.
 */
namespace SFP
{
    public class PortalClient
    {
        public int ID { get; set; }
        public string first { get; set; }
        public string last { get; set; }
        public string email { get; set; }
        public string last4 { get; set; }
        public string encrytedSSN { get; set; }
        public string login { get; set; }
        public string portalName { get; set; }

        /// <summary>
        /// Copies each argument straight to its matching property with no checks, so null or empty
        /// values are stored as given.
        /// </summary>
        public PortalClient(int id, string First, string Last, string Email, string Last4, string EncrytedSSN, string Login, string PortalName)
        {
            ID = id;
            first = First;
            last = Last;
            email = Email;
            last4 = Last4;
            encrytedSSN = EncrytedSSN;
            login = Login;
            portalName = PortalName;
        }

        /// <summary>
        /// Leaves ID at 0 and every string null, for callers that fill the properties afterwards.
        /// </summary>
        public PortalClient() { }
    }
}

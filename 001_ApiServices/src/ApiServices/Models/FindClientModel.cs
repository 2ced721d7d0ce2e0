/*
 * Pairs a firm id with a client portal name, both set by its only constructor.
 */
using System.Web;

namespace ApiServices.Models
{
    public class FindClientModel
    {
        public int FirmId { get; set; }
        public string ClientPortalName { get; set; }

        public FindClientModel(int firmid, string clientportalname)
        {
            FirmId = firmid;
            ClientPortalName = clientportalname;
        }

    }
}

/*
 * Carries the editable fields of one client portal account as plain properties with no logic. Only
 * a parameterless constructor exists, so callers set each property one at a time.
 */
using System.Web;

namespace ApiServices.Models
{
    public class EditClientPortalModel
    {
        public int FirmId { get; set; }
        public int ID { get; set; }
        public string ClientPortalName { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string TaxPayerID { get; set; }
        public string Email { get; set; }
        public string UserName { get; set; }
        public string EncryptedSSN { get; set; }
        /// <summary>
        /// These two send settings are ints, not bools, so any integer passes through unchecked.
        /// </summary>
        public int EmailSendNewAccount { get; set; }
        public int EmailSendNewOrganizer { get; set; }
        public string ExistingPortalName { get; set; }
        public string ExistingLogin { get; set; }
        public string BusinessEntity { get; set; }
        public string LoginID { get; set; }
        public bool IsConnectUser { get; set; }

        public EditClientPortalModel() { }
    }
}

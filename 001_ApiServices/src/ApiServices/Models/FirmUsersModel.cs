/*
 * Carries one firm user's login record: login id, password value with its salt, name and email
 * fields, SSNLast4 and EncryptedSSN. It has only a parameterless constructor, so every field is
 * set afterwards.
 */
namespace ApiServices.Models
{
    public class FirmUsersModel
    {
        public int ID { get; set; }
        public string LoginID { get; set; }
        public string Pwd { get; set; }
        public string PwdSalt { get; set; }
        public string Email { get; set; }
        public int FirmID { get; set; }
        public string CreatedBy { get; set; }
        public string First { get; set; }
        public string Last { get; set; }
        public string MI { get; set; }
        public string SSNLast4 { get; set; }
        public string ClientPortalName { get; set; }
        public string EncryptedSSN { get; set; }

        public FirmUsersModel()
        {
        }
    }
}

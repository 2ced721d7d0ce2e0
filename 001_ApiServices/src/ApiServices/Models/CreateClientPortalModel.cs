namespace ApiServices.Models
{
    /// <summary>
    /// A request to create a client portal, returned with the portal name the server gave it,
    /// CreateStatus and ErrorText ("Portal created" or "This portal exists: ...").
    /// EmailSendNewAccount is -1 for no e-mail, otherwise an ApiOperations.EmailLinkType value.
    /// </summary>
    public class CreateClientPortalModel
    {
        public int FirmId { get; set; }
        public string ClientPortalName { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string TaxPayerID { get; set; }
        public string Email { get; set; }
        public string UserName { get; set; }
        public string EncryptedSSN { get; set; }
        public int EmailSendNewAccount { get; set; }
        public bool IsConnectUser { get; set; }
        public string ErrorText { get; set; }
        public ClientCreateStatus CreateStatus { get; set; }

        public CreateClientPortalModel() { }

        public CreateClientPortalModel(int firmId, string clientPortalName, string firstName, string lastName, string taxPayerID,
            string email, string userName, string encryptedSSN, int emailSendNewAccount, bool isConnectUser)
        {
            FirmId = firmId;
            ClientPortalName = clientPortalName;
            FirstName = firstName;
            LastName = lastName;
            TaxPayerID = taxPayerID;
            Email = email;
            UserName = userName;
            EncryptedSSN = encryptedSSN;
            EmailSendNewAccount = emailSendNewAccount;
            IsConnectUser = isConnectUser;
        }
    }
}

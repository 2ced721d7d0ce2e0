/*
 * ClientCreate holds the identity of a client that should be created or edited in the portal, and
 * ClientCreateXML builds a list of them from an XML string of Client elements. After parsing, a
 * caller runs CreateClient or UpdateClient on each entry, and the outcome is recorded in
 * clientCreated, clientUpdated, errors and errorMsg rather than thrown. Both API methods first
 * configure the base call from Globals, and on success both reload the portal client list through
 * Utility.CallGetPortalClients.
 */
using ApiServices;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace SFP
{
    /// <summary>
    /// Used to check client existence and create new client in client portal if
    /// 1.  defined criteria were not met
    /// 
    /// When coming from organizer must have: first, last, email, last4 of SSN, encrypted SSN
    /// </summary>
    public class ClientCreate : IClientInfo
    {
        public ClientCreate() { }

        public string first { get; set; }
        public string last { get; set; }
        public string email { get; set; }
        public string last4 { get; set; }
        public string encryptedSSN { get; set; }
        public string linkSSN { get; set; }
        public bool processed { get; set; }
        public bool clientCreated { get; set; }
        public bool clientUpdated { get; set; }
        /// <summary>
        /// Uses the same format as Client.clientPortalName, for example "Lee, Ann (1234)", so a
        /// name built here matches one built there.
        /// </summary>
        public string clientPortalName
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(first) && !string.IsNullOrWhiteSpace(last))
                    return last.Trim() + ", " + first.Trim() + " (" + last4 + ")";
                else if (!string.IsNullOrWhiteSpace(first) && string.IsNullOrWhiteSpace(last))
                    return first.Trim() + " (" + last4 + ")";
                else
                    return last.Trim() + " (" + last4 + ")";
            }
        }
        public string ddmDocumentPath { get; set; }
        public string aliasClientPortalName { get; set; }
        public bool errors { get; set; }
        public string errorMsg { get; set; }

        /// <summary>
        /// Posts an edit whose fields all come from pClient; unlike Client.UpdateClient it does not
        /// set model.UserName. On success it sets clientUpdated to true and leaves clientCreated
        /// unchanged.
        /// </summary>
        public void UpdateClient(PortalClient pClient)
        {
            try
            {
                System.IntPtr acctPtr = System.IntPtr.Zero;
                ApiOperations.SetBaseApiCall(acctPtr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(),
                        Globals.Instance.UserName, Globals.Instance.Preparer);

                ApiServices.Models.EditClientPortalModel model = new ApiServices.Models.EditClientPortalModel();
                model.ID = pClient.ID;
                model.LoginID = pClient.login;
                model.Email = pClient.email;
                model.FirstName = pClient.first;
                model.LastName = pClient.last;
                model.TaxPayerID = pClient.last4;
                model.ClientPortalName = pClient.portalName;
                model.EncryptedSSN = pClient.encrytedSSN;

                model.ExistingLogin = pClient.login;
                model.ExistingPortalName = pClient.portalName;

                ApiOperations.ClientEditStatus status = ApiOperations.PostClient(model, "edit", "", "y");
                // A status not handled below leaves errors and errorMsg untouched.
                switch (status)
                {
                    case ApiOperations.ClientEditStatus.Success:
                        clientUpdated = true;
                        Utility.CallGetPortalClients();
                        break;
                    case ApiOperations.ClientEditStatus.ExceptionThrown:
                        errors = true;
                        errorMsg = "Client update failed";
                        break;
                    case ApiOperations.ClientEditStatus.PortalExists:
                        errors = true;
                        errorMsg = "Portal exists";
                        break;
                    case ApiOperations.ClientEditStatus.LoginExists:
                        errors = true;
                        errorMsg = "Login exista";
                        break;
                    case ApiOperations.ClientEditStatus.NoFirmMatchFound:
                        errors = true;
                        errorMsg = "No Firm match.";
                        break;
                }
            }
            catch (System.Exception e)
            {
                errors = true;
                errorMsg = e.Message;
            }
        }
        /// <summary>
        /// Always sends client code 0 and false as the last constructor argument, even when email
        /// is empty, unlike Client.CreateClient.
        /// </summary>
        public void CreateClient()
        {
            try {
                System.IntPtr acctPtr = System.IntPtr.Zero;
                ApiOperations.SetBaseApiCall(acctPtr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(),
                        Globals.Instance.UserName, Globals.Instance.Preparer);
                int client = 0;
                
                ApiServices.Models.CreateClientPortalModel model = new ApiServices.Models.CreateClientPortalModel(0, clientPortalName, first, last, last4, email, "", encryptedSSN, client, false);
                ApiServices.Models.CreateClientPortalModel clientCreate = ApiOperations.CreateSFPClientPortalName(model);
                // Lowercasing makes the check ignore case. Only "portal created" counts as
                // success; "this portal exists" gets a fixed message, and any other reply appends
                // the PortalXML error text.
                if (clientCreate.ErrorText.ToLower().Contains("portal created"))
                {
                    clientCreated = true;
                    Utility.CallGetPortalClients();
                }
                else if (clientCreate.ErrorText.ToLower().Contains("this portal exists"))
                {
                    errors = true;
                    errorMsg = "An SFP client with this name already exists.";
                }
                else
                {
                    errors = true;
                    errorMsg += SFP.PortalXML.Instance.ErrorMessage();
                }
            }
            catch (System.Exception e)
            {
                errors = true;
                // Appends the exception text, so messages from earlier calls on the same object
                // are kept.
                errorMsg += e.Message;
            }
        }
    }
    /// <summary>
    /// Wraps one parsed XDocument. Parsing happens once in the constructor, and GetClientCreateList
    /// can then be called any number of times.
    /// </summary>
    public class ClientCreateXML
    {
        XDocument _xdoc = new XDocument();
        /// <summary>
        /// Invalid XML makes the constructor throw a plain Exception that carries only the parser's
        /// message.
        /// </summary>
        public ClientCreateXML(string xml)
        {
            try
            {
                using (System.IO.StringReader reader = new System.IO.StringReader(xml))
                {
                    _xdoc = XDocument.Load(reader);
                    reader.Dispose();
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }
        #region functions
        /// <summary>
        /// Each Client element anywhere in the document becomes one ClientCreate with every status
        /// flag cleared. A document with no Client elements gives an empty list.
        /// </summary>
        public List<ClientCreate> GetClientCreateList()
        {
            List<ClientCreate> clients = new List<ClientCreate>();
            try
            {
                clients = (from xTag in _xdoc.Descendants("Client")
                           select new ClientCreate()
                           {
                               // The attributes read are first, last, email, last4 and encryptSSN,
                               // and a Client element missing any of them makes the whole call
                               // throw. linkSSN is left null.
                               first = xTag.Attribute("first").Value,
                               last = xTag.Attribute("last").Value,
                               email = xTag.Attribute("email").Value,
                               last4 = xTag.Attribute("last4").Value,
                               encryptedSSN = xTag.Attribute("encryptSSN").Value,
                               processed = false,
                               clientCreated = false,
                               clientUpdated = false,
                               errors = false,
                               errorMsg = null
                           }).ToList();
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
            return clients;
        }
        #endregion
    }
}

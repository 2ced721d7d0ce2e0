/*
 * ClientFinder matches a local client record (IClientInfo) to one PortalClient in
 * CurrentPortalData.Instance.clientList. It first looks for a .ddmpsp file in the client's
 * document folder, whose name then serves as the portal name to match. With no such file it
 * matches by SSN, then falls back to name-based criteria. It stores the folder it checked in
 * ddmDocumentPath and reports duplicates through the record's errors and errorMsg. DDMPreparer is
 * a plain holder for a preparer's name, login, password and account number.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace SFP
{
    /// <summary>
    /// Finds an SFP client base upon defined criteria in ddmpsp file (if not defined, finds base upon setting)
    /// </summary>
    public static class ClientFinder
    {
        /// <summary>
        /// Returns null when nothing matches, when more than one record matches, or when the name
        /// search throws. Only duplicates are flagged in errors.
        /// </summary>
        public static PortalClient FindClient(bool useLinkedSSN, IClientInfo clientInfo)
        {
            PortalClient client = null;
            string aliasName = null;
            string path = null;
            if (Globals.Instance.UseDDMArchiveCabinet)
            {
                // Example: last "Lee", first "Ann", last4 "1234" gives
                // DDMClientsArchivePath\\L\\Lee, Ann (1234). With neither name set the path is
                // empty and the directory check below fails.
                if (!string.IsNullOrEmpty(clientInfo.last))
                    path = Path.Combine(Globals.Instance.DDMClientsArchivePath, clientInfo.last.Substring(0, 1), clientInfo.last + (!string.IsNullOrEmpty(clientInfo.first) ? ", " + clientInfo.first : string.Empty) + 
                        " (" + clientInfo.last4 + ")");
                else if (!string.IsNullOrEmpty(clientInfo.first))
                    path = Path.Combine(Globals.Instance.DDMClientsArchivePath, clientInfo.first.Substring(0, 1), clientInfo.first + " (" + clientInfo.last4 + ")");
                else
                    path = "";
            }
            else
                path = System.IO.Path.Combine(Globals.Instance.DTFolderPath, clientInfo.last4.Substring(3), clientInfo.encryptedSSN, "Documents");
            clientInfo.ddmDocumentPath = path;
            // Only the first .ddmpsp file the enumeration returns is used; its name without the
            // extension becomes the alias.
            if (Directory.Exists(path))
            {
                // now get preparer file
                foreach (string psp in Directory.EnumerateFiles(path, "*.ddmpsp"))
                {
                    aliasName = Path.GetFileNameWithoutExtension(psp);
                    break;
                }
            }
            if (string.IsNullOrEmpty(aliasName))
            {
                string SSN = "";
                if (useLinkedSSN)
                    SSN = string.IsNullOrEmpty(clientInfo.linkSSN) ? clientInfo.encryptedSSN : clientInfo.linkSSN;
                else
                    SSN = clientInfo.encryptedSSN;
                // With useLinkedSSN, a non-empty linkSSN replaces encryptedSSN as the value
                // matched against the portal records.
                IEnumerable<PortalClient> clients = CurrentPortalData.Instance.clientList.Where(n => n.encrytedSSN.Equals(SSN));
                if (clients.Count() == 1)
                    client = clients.First();
                else if (clients.Count() > 1)
                {
                    clientInfo.errors = true;
                    clientInfo.errorMsg += "Duplicate SFP client found.";
                }
                else
                {
                    // This note is added to errorMsg without setting errors.
                    if (!string.IsNullOrEmpty(clientInfo.linkSSN) & useLinkedSSN)
                        clientInfo.errorMsg += "Could not find linked SFP client.  Sending organizer to primary SFP client.";
                    string upperCaseFirst = clientInfo.first.ToUpper();
                    string upperCaseLast = clientInfo.last.ToUpper();
                    string upperEmail = clientInfo.email.ToUpper();
                    // Both criteria compare first and last names ignoring case and consider only
                    // portal records with no encrypted SSN. The non-NameLast4 setting also
                    // requires the email to match ignoring case.
                    if (Globals.Instance.Criteria == MatchCriteria.NameLast4)
                        clients = CurrentPortalData.Instance.clientList.Where(n => n.first.ToUpper().Equals(upperCaseFirst) && n.last.ToUpper().Equals(upperCaseLast) && n.last4.Equals(clientInfo.last4)
                             && string.IsNullOrEmpty(n.encrytedSSN));
                    else
                        clients = CurrentPortalData.Instance.clientList.Where(n => n.first.ToUpper().Equals(upperCaseFirst) && n.last.ToUpper().Equals(upperCaseLast) && n.last4.ToUpper().Equals(clientInfo.last4)
                            && n.email.ToUpper().Equals(upperEmail) && string.IsNullOrEmpty(n.encrytedSSN));
                    try
                    {
                        if (clients.Count() == 1)
                            client = clients.First();
                        else if (clients.Count() > 1)
                        {
                            clientInfo.errors = true;
                            clientInfo.errorMsg += "Duplicate SFP client found.";
                        }
                    }
                    catch (Exception)
                    {
                        return client;
                    }
                }
            }
            else
            {
                clientInfo.aliasClientPortalName = aliasName;
                // The alias is compared to portal names exactly, with case.
                IEnumerable<PortalClient> clients = CurrentPortalData.Instance.clientList.Where(n => n.portalName.Equals(clientInfo.aliasClientPortalName));
                if (clients.Count() == 1)
                    client = clients.First();
                else if (clients.Count() > 1)
                {
                    clientInfo.errors = true;
                    clientInfo.errorMsg += "Duplicate SFP client found.";
                }
            }
            return client;
        }
    }
    /// <summary>
    /// Holds one preparer's details. The parameterless constructor leaves every field at its
    /// default.
    /// </summary>
    public class DDMPreparer
    {
        public string name { get; set; }
        public string login { get; set; }
        public string pwd { get; set; }
        public int acctnum { get; set; }
        public DDMPreparer(string Name, string Login, string PWD, int AcctNum)
        {
            name = Name;
            login = Login;
            pwd = PWD;
            acctnum = AcctNum;
        }
        public DDMPreparer()
        { }
    }
}

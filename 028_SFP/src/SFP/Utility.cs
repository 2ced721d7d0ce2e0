/*
 * Calls the portal API and S3 storage for the batch. It checks whether an account has a portal,
 * loads firm users into CurrentPortalData, lists client folders under the S3 client path, and
 * turns an encoded SSN into a nine-digit string. The API methods first configure ApiOperations
 * with the URL, account number, user name and preparer held in Globals. The S3 methods build an
 * S3Utilities client from the credentials and bucket in CurrentPortalData. Failures in the API and
 * S3 methods are rethrown as a new Exception whose message starts with "Error connecting to
 * SecureFilePro:".
 */
using ApiServices;
using ApiServices.Models;
using ObroLin;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SFP
{
    public class Utility
    {
        /// <summary>
        /// Returns the text after the last delimiter. If the delimiter is absent, LastIndexOf gives
        /// -1, so the whole path is returned. Any exception, such as one from a null path, is
        /// swallowed and returns "".
        /// </summary>
        public static string FileName(string path, string delimter)
        {
            string file = "";
            try
            {
                file = path.Substring(path.LastIndexOf(delimter) + 1);
            }
            catch
            {

            }
            return file;
        }

        public static bool AccountHasPortal()
        {
            string errString = "";
            try
            {
                IntPtr ptr = IntPtr.Zero;
                ApiOperations.SetBaseApiCall(ptr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(), Globals.Instance.UserName, Globals.Instance.Preparer);

                // The account number is sent as text, both when setting up the call and in the
                // lookup.
                var response = ApiOperations.FindSFPFirm(Globals.Instance.AcctNum.ToString());

                // Only the exact string "False" means no portal. Any other reply, including
                // "false" or null, counts as having one.
                if (response == "False")
                {
                    return false;
                }
                else
                {
                    return true;
                }

            }
            catch (Exception ex)
            {
                // errString is empty here, so the text after the prefix is ex.Message. The
                // original exception is not kept as InnerException.
                throw new Exception("Error connecting to SecureFilePro: " + (errString.Length > 0 ? errString : ex.Message));
            }

        }

        /// <summary>
        /// Fetches the firm's users and maps each one to a PortalClient, then stores the whole list
        /// in CurrentPortalData.
        /// </summary>
        public static void CallGetPortalClients()
        {
            string errString = "";

            try
            {
                //get list of clients
                IntPtr ptr = IntPtr.Zero;
                ApiOperations.SetBaseApiCall(ptr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(), Globals.Instance.UserName, Globals.Instance.Preparer);

                List<PortalClient> clientList = new List<PortalClient>();

                List<FirmUsersModel> firmUserList = ApiOperations.GetFirmUsers();

                foreach (var item in firmUserList)
                {
                    PortalClient c = new PortalClient();
                    {
                        c.ID = item.ID;
                        c.login = item.LoginID;
                        c.email = item.Email;
                        c.first = item.First;
                        c.last = item.Last;
                        c.last4 = item.SSNLast4;

                        // Null portal names and encrypted SSNs are replaced with "" on the source
                        // item as well, so every PortalClient gets non-null strings for both.
                        if (item.ClientPortalName == null)
                        {
                            item.ClientPortalName = "";
                        }

                        c.portalName = item.ClientPortalName;

                        if (item.EncryptedSSN == null)
                        {
                            item.EncryptedSSN = "";
                        }
                        c.encrytedSSN = item.EncryptedSSN;

                    }

                    clientList.Add(c);
                }

                // The shared list is replaced only after every user has been mapped, so a failure
                // part way through leaves the previous list in place.
                CurrentPortalData.Instance.clientList = clientList;

            }
            catch (Exception ex)
            {
                throw new Exception("Error connecting to SecureFilePro: " + (errString.Length > 0 ? errString : ex.Message));
            }
        }

        /// <summary>
        /// Lists the folders directly under S3ClientPath when that prefix exists, and turns each
        /// key into a name relative to the client path with backslashes.
        /// </summary>
        public static void CallGetPortalClientsS3()
        {
            string errString = "";

            List<String> clientList = new List<string>();

            try
            {
                char[] delim = { '/', '\\' };

                S3Utilities s3 = null;
                s3 = new S3Utilities(CurrentPortalData.Instance.S3TempCredentials, CurrentPortalData.Instance.S3Bucket);

                // Trailing slashes and backslashes are trimmed before one "/" is added, so
                // "Clients//" and "Clients\" both become "Clients/".
                string PrefixPath = CurrentPortalData.Instance.S3ClientPath.TrimEnd(delim) + "/";
                if (s3.DoesS3KeyExist(PrefixPath))
                {
                    List<S3Utilities.S3FolderList> subFolders = s3.GetS3FolderList(CurrentPortalData.Instance.DomainName, PrefixPath);

                    foreach (S3Utilities.S3FolderList folder in subFolders)
                    {
                        string clientName = folder.FolderS3Key.Replace(CurrentPortalData.Instance.S3ClientPath, "");
                        clientName = clientName.Replace("/", "\\");
                        clientList.Add(clientName);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Error connecting to SecureFilePro: " + (errString.Length > 0 ? errString : ex.Message));
            }
        }

        public static void GetClientFolders(string ClientPortalName)
        {
        }

        /// <summary>
        /// Returns the folders one level below a client's prefix, each relative to S3ClientPath and
        /// using backslashes. Returns an empty list when the prefix does not exist.
        /// </summary>
        public static List<String> GetClientFoldersS3(string ClientPortalName)
        {
            string errString = "";

            List<String> clientFolders = new List<string>();

            try
            {
                char[] delim = { '/', '\\' };

                S3Utilities s3 = null;
                s3 = new S3Utilities(CurrentPortalData.Instance.S3TempCredentials, CurrentPortalData.Instance.S3Bucket);

                // For example, S3ClientPath "Clients/" and ClientPortalName "client1\" give the
                // prefix "Clients/client1/". A null ClientPortalName throws, and the exception is
                // wrapped like any other failure.
                string PrefixPath = CurrentPortalData.Instance.S3ClientPath.TrimEnd(delim) + "/" + ClientPortalName.TrimEnd(delim) + "/";
                if (s3.DoesS3KeyExist(PrefixPath))
                {
                    //No longer searching recursively on client folders.
                    List<S3Utilities.S3FolderList> subFolders = s3.GetS3FolderListFromPrefix(CurrentPortalData.Instance.DomainName, PrefixPath, false);

                    foreach (S3Utilities.S3FolderList folder in subFolders)
                    {
                        // Replace removes every occurrence of the untrimmed S3ClientPath, not only
                        // the leading one. With "Clients/", the key "Clients/client1/Docs/"
                        // becomes "client1/Docs/" and then "client1\Docs\".
                        string location = folder.FolderS3Key.Replace(CurrentPortalData.Instance.S3ClientPath, "");
                        location = location.Replace("/", "\\");
                        clientFolders.Add(location);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Error connecting to SecureFilePro: " + (errString.Length > 0 ? errString : ex.Message));
            }

            return clientFolders;
        }



        /// <summary>
        /// Reverses the characters, parses the result as base 16, subtracts 235 and pads to nine
        /// digits. Example: "B11" reverses to "11B", which is 283; 283 - 235 = 48, giving
        /// "000000048". Non-hex input throws FormatException, and a result below zero keeps its
        /// minus sign.
        /// </summary>
        public static string DecryptSSN(string encryptedSSN)
        {
            //for some reason need to reverse string
            var characters = encryptedSSN.Reverse();

            string ssn = (Convert.ToInt32(new string(characters.ToArray()), 16) - 235).ToString("000000000");
          
            return ssn;
        }
    }
}

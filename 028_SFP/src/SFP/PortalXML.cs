/*
 * Holds one shared parsed XML reply from the portal and answers questions about it: login result,
 * domain, storage and S3 settings, portal size and usage, return code, error text, client list and
 * client folders. LoadXML replaces the document, and every accessor afterwards queries whatever
 * was loaded last. Callers must therefore load a reply before reading it, and all callers see the
 * same document through Instance. Single-element accessors use SingleOrDefault: they return an
 * empty string, 0 or false when the element is absent, and throw when it appears more than once or
 * lacks the attribute read. The two-argument Authentication asks the web API instead and does not
 * touch the document.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.IO;
using SFP.classes;

namespace SFP
{
    public class PortalXML
    {
        /// <summary>
        /// Created once per process. The empty static constructor keeps the type from being marked
        /// beforefieldinit, so this field is initialized when the class is first used, and the
        /// private constructor blocks any other instance.
        /// </summary>
        private static readonly PortalXML instance = new PortalXML();
        private XDocument _xdoc = new XDocument();

        static PortalXML()
        {
        }

        private PortalXML()
        {
        }

        public static PortalXML Instance
        {
            get
            {
                return instance;
            }
        }

        /// <summary>
        /// Replaces the previous document only when parsing succeeds; malformed input leaves the
        /// old document in place and throws with the parser's message.
        /// </summary>
        public void LoadXML(string xml)
        {
            try
            {
                using (StringReader strReader = new StringReader(xml))
                {
                    _xdoc = XDocument.Load(strReader);
                    strReader.Dispose();
                }
            }
            catch (Exception e)
            {
                // Rethrown as a plain Exception with the same message, so callers cannot catch by
                // the original exception type; every accessor below does the same.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Derives the result from the Login element. No Login element gives WebServiceUnavailable,
        /// and PassFail exactly "True" (case-sensitive) gives Authenticated. Any other value gives
        /// Failed when ValidAccount finds a real domain, or BadAccount when it does not. Example:
        /// PassFail="False" with Domain Name="/NONE/" yields BadAccount.
        /// </summary>
        public AuthenCode Authentication()
        {
            AuthenCode authenticated = AuthenCode.WebServiceUnavailable;
            XElement node;

            try
            {
                node = _xdoc.Descendants("Login").Select(a => a).SingleOrDefault();
                if (node != null)
                {
                    if (node.Attribute("PassFail").Value.Equals("True"))
                        authenticated = AuthenCode.Authenticated;
                    else
                    {
                        if (ValidAccount())
                            authenticated = AuthenCode.Failed;
                                else
                            authenticated = AuthenCode.BadAccount;
                    }
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return authenticated;
        }

        /// <summary>
        /// Authenticates through the API rather than the loaded document, first setting the base
        /// call from Globals (URL, account number, preparer) together with the given user name.
        /// </summary>
        public AuthenCode Authentication(string username, string password)
        {
            var authenticated = AuthenCode.WebServiceUnavailable;
            var errorCode = "";


            try
            {
                IntPtr vcHandle = IntPtr.Zero;
                ApiServices.ApiOperations.SetBaseApiCall(vcHandle, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(), username, Globals.Instance.Preparer);
                var loginUser = ApiServices.ApiOperations.AuthenticateUser(username, password, out errorCode);

                // A null user means failure, and errorCode picks the category: "451" maps to
                // WebServiceUnavailable, "403" and "404" map to BadAccount, and any other code,
                // including an empty one, maps to Failed.
                if (loginUser is null)
                {
                    var reason = "";
                    if (errorCode == "451")
                    {
                        reason = "Document Manager is unable to connect to the web server service at this time.";
                        authenticated = AuthenCode.WebServiceUnavailable;
                    }
                    else if (errorCode == "403")
                    {
                        reason = "Please use a valid preparer login for this firm.";
                        authenticated = AuthenCode.BadAccount;
                    }
                    else if (errorCode == "404")
                    {
                        reason = "Account not found for this account number.";
                        authenticated = AuthenCode.BadAccount;
                    }
                    else
                    {
                        authenticated = AuthenCode.Failed;
                    }
                    
                }
                else
                {
                    authenticated = AuthenCode.Authenticated;
                }
            }
            catch (Exception e)
            {
                // Exceptions from the API calls are rethrown with their message, so a returned
                // WebServiceUnavailable here comes only from error code "451".
                throw new Exception(e.Message);
            }

            return authenticated;
        }

        /// <summary>
        /// True only when a Domain element exists and its Name is anything other than "/NONE/";
        /// with no Domain element it returns false.
        /// </summary>
        public bool ValidAccount()
        {
            bool business = false;
            XElement node;

            try
            {
                node = _xdoc.Descendants("Domain").Select(a => a).SingleOrDefault();
                if (node != null)
                {
                    if (!node.Attribute("Name").Value.Equals("/NONE/"))
                        business = true;
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return business;
        }

        /// <summary>
        /// Returns the raw Domain Name, including "/NONE/", and an empty string when there is no
        /// Domain element.
        /// </summary>
        public string DomainName()
        {
            string name = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("Domain").Select(a => a).SingleOrDefault();
                if (node != null)
                    name = node.Attribute("Name").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return name;
        }

        /// <summary>
        /// Storage, Bucket and Credentials are each read from their element's Name attribute, while
        /// the three S3 folder accessors below read a Path attribute instead.
        /// </summary>
        public string StorageLocation()
        {
            string location = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("Storage").Select(a => a).SingleOrDefault();
                if (node != null)
                    location = node.Attribute("Name").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return location;
        }

        public string S3Bucket()
        {
            string name = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("Bucket").Select(a => a).SingleOrDefault();
                if (node != null)
                    name = node.Attribute("Name").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return name;
        }


        public string S3TempCredentials()
        {
            string name = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("Credentials").Select(a => a).SingleOrDefault();
                if (node != null)
                    name = node.Attribute("Name").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return name;
        }

        /// <summary>
        /// Each folder accessor reads Path from its own element: S3PublicFolder, S3PrivateFolder or
        /// S3ClientFolder.
        /// </summary>
        public string S3PublicPath()
        {
            string path = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("S3PublicFolder").Select(a => a).SingleOrDefault();
                if (node != null)
                    path = node.Attribute("Path").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return path;
        }

        public string S3PrivatePath()
        {
            string path = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("S3PrivateFolder").Select(a => a).SingleOrDefault();
                if (node != null)
                    path = node.Attribute("Path").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return path;
        }

        public string S3ClientPath()
        {
            string path = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("S3ClientFolder").Select(a => a).SingleOrDefault();
                if (node != null)
                    path = node.Attribute("Path").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return path;
        }


        /// <summary>
        /// Returns display text rather than a number: Total="500" becomes "500 Mb", and no
        /// PortalSize element gives an empty string.
        /// </summary>
        public string PortalSize()
        {
            string size = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("PortalSize").Select(a => a).SingleOrDefault();
                if (node != null)
                    size = node.Attribute("Total").Value + " Mb";
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return size;
        }

        /// <summary>
        /// Unlike PortalSize, this returns bytes: Used="2048" gives 2048 * 1024 = 2097152. A
        /// non-numeric value makes Convert.ToInt64 throw.
        /// </summary>
        public long PortalUsed()
        {
            long used = 0;
            XElement node;

            try
            {
                node = _xdoc.Descendants("PortalUsed").Select(a => a).SingleOrDefault();
                // file size in xml is kb convert to bytes
                if (node != null)
                    used = (Convert.ToInt64(node.Attribute("Used").Value) * 1024); 
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return used;
        }

        /// <summary>
        /// Remaining="10" gives 10240 bytes; a missing PortalRemaining element gives 0.
        /// </summary>
        public long PortalRemaining()
        {
            long remaining = 0;
            XElement node;

            try
            {
                node = _xdoc.Descendants("PortalRemaining").Select(a => a).SingleOrDefault();
                if (node != null)
                    remaining = (Convert.ToInt64(node.Attribute("Remaining").Value) * 1024);  // file size in xml is kb convert to bytes
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return remaining;
        }

        /// <summary>
        /// The element and its attribute are both named MaxFileSize; MaxFileSize="5120" gives
        /// 5242880 bytes.
        /// </summary>
        public long MaximumFileSize()
        {
            long maxFile = 0;
            XElement node;

            try
            {
                node = _xdoc.Descendants("MaxFileSize").Select(a => a).SingleOrDefault();
                // file size in xml is kb convert to bytes
                if (node != null)
                    maxFile = (1024 * Convert.ToInt64(node.Attribute("MaxFileSize").Value));
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return maxFile;
        }

        /// <summary>
        /// Reads the Return element's text content rather than an attribute, so text inside any
        /// child elements is included as well.
        /// </summary>
        public string ReturnCode()
        {
            string code = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("Return").Select(a => a).SingleOrDefault();
                if (node != null)
                    code = node.Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return code;
        }

        /// <summary>
        /// Looks for an element named ERROR in upper case; XML names are case-sensitive, so an
        /// element named Error would not match.
        /// </summary>
        public string ErrorMessage()
        {
            string message = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("ERROR").Select(a => a).SingleOrDefault();
                if (node != null)
                    message = node.Attribute("Message").Value;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return message;
        }

        /// <summary>
        /// ClientPath and FromPreparerFolder read the same ClientInfoList element, taking its Path
        /// and ToFolder attributes respectively.
        /// </summary>
        public string ClientPath()
        {
            string filepath = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("ClientInfoList").Select(a => a).SingleOrDefault();
                if (node != null)
                    filepath = node.Attribute("Path").Value;

            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return filepath;
        }

        public string FromPreparerFolder()
        {
            string folder = "";
            XElement node;

            try
            {
                node = _xdoc.Descendants("ClientInfoList").Select(a => a).SingleOrDefault();
                if (node != null)
                    folder = node.Attribute("ToFolder").Value;

            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return folder;
        }

        /// <summary>
        /// Maps every Client element to a PortalClient; any missing attribute or a non-numeric ID
        /// fails the whole ToList before assignment. With bThrowException false, that failure is
        /// swallowed and an empty list is returned, never a partial one. For example, three clients
        /// where one lacks Email yield no clients at all.
        /// </summary>
        public List<PortalClient> GetClientList(bool bThrowException)
        {
            List<PortalClient> Clientlists = new List<PortalClient>();

            try
            {
                Clientlists = _xdoc.Descendants("Client").Select(a => new PortalClient
                {
                    ID = Convert.ToInt32(a.Attribute("ID").Value),
                    first = a.Attribute("First").Value,
                    last = a.Attribute("Last").Value,
                    email = a.Attribute("Email").Value,
                    last4 = a.Attribute("Last4").Value,
                    encrytedSSN = a.Attribute("EncryptedSSN").Value,
                    login = a.Attribute("Login").Value,
                    portalName = a.Attribute("Portal").Value
                }).ToList();
            }
            catch (Exception e)
            {
                if (bThrowException)
                    throw new Exception(e.Message);
            }

            return Clientlists;
        }

        public List<string> ClientUploadFolders()
        {
            return ClientFolders("UploadFolder");
        }

        public List<string> ClientDownloadFolders()
        {
            return ClientFolders("DownloadFolder");
        }

        /// <summary>
        /// Collects the Path of every element of the given name at any depth. An empty list means
        /// there are no such elements, and a single element without Path throws.
        /// </summary>
        private List<string> ClientFolders(string foldertype)
        {
            List<string> Folders = new List<string>();

            try
            {
                Folders = _xdoc.Descendants(foldertype).Select(a => a.Attribute("Path").Value).ToList();
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return Folders;
        }
    }
}

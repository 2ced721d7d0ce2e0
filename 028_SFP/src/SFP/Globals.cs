/*
 * Holds process-wide settings and batch state in one lazily created instance, and loads the input
 * XML files that drive an upload or client-create run. The constructor derives the report and
 * organizer paths from the install folder found by CurrentAppPath, builds the preparer list, and
 * picks the API base URL from application settings. ValidateUploadFileInput or
 * ValidateClientCreateInput must succeed before the client lists they fill are read. The upload
 * path parses the organizer file through FileUploadXML and, when that file names a signable-form
 * metadata file, checks the metadata and the first client's first PDF. SaveUnproccessedToFile
 * writes the clients still unprocessed back to the default organizer file, which is the file
 * upload validation falls back to when the given input is missing.
 */
using ApiServices;
using ApiServices.Models;
using ApiServices.ResponseMessages;
using SFP.classes;
using SignableFormsCommon.Models;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Security.Principal;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using SFP.Properties;
using SFP.classes;
using ObroLin;

namespace SFP
{
    public sealed class Globals
    {
        /// <summary>
        /// An explicit static constructor keeps the type from being marked beforefieldinit, so
        /// instance is built at the first touch of a static member such as Instance rather than at
        /// an earlier, unspecified time.
        /// </summary>
        static Globals() { }

        private int acctnum = 0;
        private BatchType batchtype;
        private string username = string.Empty;
        private string password = string.Empty;
        private string xmlPath = string.Empty;
        private string apiurl = string.Empty;
        private string reportsPath = string.Empty;
        private DDMPreparerXML ddmpreparerXML;
        public string DDMLoginsXML = string.Empty;
        private string preparer = string.Empty;
        private string defaultOrganizerXML = string.Empty;
        private bool createPortalAlways = true;
        private MatchCriteria matchCriteria = MatchCriteria.NameLast4;

        public const string FileKey = "CHANGEME";

        /// <summary>
        /// Runs once, through the instance initializer. reportsPath must be set before
        /// defaultOrganizerXML, which is built from it. An exception thrown here surfaces as a
        /// TypeInitializationException on every later access to Instance.
        /// </summary>
        private Globals()
        {
            this.reportsPath = this.CurrentAppPath() + @"REPORTS\";
            this.DDMLoginsXML = this.CurrentAppPath() + @"DDM\SCODES.DAT";
            this.defaultOrganizerXML = this.reportsPath + @"OrganizerXML.xml";
            this.ddmpreparerXML = new DDMPreparerXML(this.DDMLoginsXML);

            bool isProduction = Settings.Default.IsProduction;
            bool isDebug = Settings.Default.Debug;

            // IsProduction wins over Debug: production gives the prod URL whatever Debug says;
            // IsProduction false with Debug false gives the dev URL; IsProduction false with Debug
            // true gives the localhost URL.
            if (isProduction)
                this.ApiUrl = Settings.Default.SFPApiProdBaseUrl;
            else if (!isProduction && !isDebug)
                this.ApiUrl = Settings.Default.SFPApiDevBaseUrl;
            else if (!isProduction && isDebug)
                this.ApiUrl = Settings.Default.SFPApiDevLocalHostBaseUrl;

        }

        private static readonly Globals instance = new Globals();

        private string _OutputReport = string.Empty;

        public static Globals Instance {
            get {
                return instance;
            }
        }

        public string ApiUrl {
            get {
                return this.apiurl;
            }
            set {
                this.apiurl = value;
            }
        }
        public BatchType batchType {
            get {
                return this.batchtype;
            }
            set {
                this.batchtype = value;
            }
        }

        public int AcctNum {
            get {
                return this.acctnum;
            }
            set {
                this.acctnum = value;
            }
        }

        public string UserName {
            get {
                return this.username;
            }
            set {
                this.username = value;
            }
        }

        public string Password {
            get {
                return this.password;
            }

            set {
                this.password = value;
            }
        }
        public string XmlPath {
            get {
                return this.xmlPath;
            }
            set {
                this.xmlPath = value;
            }
        }
        /// <summary>
        /// fileUploadList stays null until ValidateUploadFileInput parses a file, and
        /// createClientList stays null until ValidateClientCreateInput does.
        /// </summary>
        public GlobalsLite apiGlobals { get; set; }
        /// <summary>
        /// Set only by ValidateUploadFileInput, which replaces it on each successful parse.
        /// </summary>
        public FileUploadXML FileUploadXmlObject { get; private set; }

        public List<Client> fileUploadList { get; set; }
        public List<ClientCreate> createClientList { get; set; }

        public DDMPreparerXML DDMPreparers {
            get {
                return this.ddmpreparerXML;
            }
        }

        public string Preparer {
            get {
                return this.preparer;
            }
            set {
                this.preparer = value;
            }
        }

        public string ReportsPath {
            get {
                return this.reportsPath;
            }
        }

        public string DefaultOrganizerXML {
            get {
                return this.defaultOrganizerXML;
            }
        }

        public MatchCriteria Criteria {
            get {
                return this.matchCriteria;
            }
            set {
                this.matchCriteria = value;
            }
        }

        public bool CreatePortal {
            get {
                return this.createPortalAlways;
            }
            set {
                this.createPortalAlways = value;
            }
        }

        public string OutputReportPath {
            get {
                return this._OutputReport;
            }
            set {
                this._OutputReport = value;
            }
        }

        public bool UseDDMArchiveCabinet { get; set; }

        public string DDMClientsArchivePath { get; set; }

        public string DTFolderPath { get; set; }

        public string CurrentAppPath()
        {
            try
            {
                // The "BELRITEC" search is case-insensitive; the returned path is the install folder
                // (BELRITECyy) with its own casing, up to and including the separator after it.
                string workingDirectory = System.AppDomain.CurrentDomain.BaseDirectory;
                string delimeter = @"BELRITEC";
                int at = workingDirectory.ToUpper().IndexOf(delimeter);

                // For a base directory of C:\Apps\Belritec21\bin\, the match is at index 8, the
                // next separator is at 18, and Substring(0, 19) gives C:\Apps\Belritec21\. If no
                // separator follows the match, IndexOfAny returns -1 and the result is an empty
                // string.
                if (at >= 0)
                    return workingDirectory.Substring(0, workingDirectory.IndexOfAny(new[] { '\\', '/' }, at) + 1);

                // When the base directory holds no "BELRITEC" segment, this fixed folder is used even
                // if it does not exist.
                return @"c:\BELRITEC12\";
            }
            catch (Exception ex) {
                throw new Exception("CurrentAppPath() exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns Success only when an organizer file is found, parses, and (if it asks for a
        /// signable-form upload) passes ValidateSignableDocument. Any exception, including a
        /// missing required attribute, ends as InputXMLInvalid; XML syntax errors also show a
        /// message box with the offending line.
        /// </summary>
        public ExitCode ValidateUploadFileInput(string inputXML)
        {
            ExitCode ec = ExitCode.InputXMLFileDoesNotExist;

            try
            {
                
                // A missing inputXML is not fatal: the default organizer file left by
                // SaveUnproccessedToFile is used instead, which lets an interrupted batch resume.
                if (File.Exists(inputXML))
                {
                    XmlPath = inputXML;
                    ec = ExitCode.Success;
                }
                else if (File.Exists(this.DefaultOrganizerXML))
                {
                    XmlPath = DefaultOrganizerXML;
                    ec = ExitCode.Success;
                }
                else
                    ec = ExitCode.InputXMLFileDoesNotExist;

                // Preparer and fileUploadList are replaced here, before the signable check, so
                // they hold the parsed values even if that check later fails.
                if (ec == ExitCode.Success)
                {
                    string inputXmlStr = File.ReadAllText(XmlPath);
                    FileUploadXmlObject = new FileUploadXML(inputXmlStr);
                    this.fileUploadList = FileUploadXmlObject.FileUploadList;
                    this.Preparer = FileUploadXmlObject.PreparerName;

                    if (FileUploadXmlObject.DoSignableFormUpload)
                    {
                        string metadataPath = FileUploadXmlObject.SignableDocumentMetadataXMLPath;
                        // The null-conditional chain yields null when there are no clients or the
                        // first client has no files. File.Exists(null) returns false, so
                        // ValidateSignableDocument then returns InputXMLFileDoesNotExist and the
                        // First() calls below are never reached.
                        string pdfPath = fileUploadList.FirstOrDefault()?.files.FirstOrDefault()?.filePath;

                        // ValidateSignableDocument sets XmlPath to the metadata path once that
                        // file exists, so after this call XmlPath no longer names the organizer
                        // file.
                        ec = ValidateSignableDocument(metadataPath, pdfPath);

                        if (ec == ExitCode.Success)
                        {
                            // Add metadata xml file to upload list
                            var metadataXmlFile = Path.ChangeExtension(this.fileUploadList.First().files.First().filePath, ".meta.xml");
                            // The inserted entry is named from the PDF path, not from
                            // metadataPath. For example, C:\x\form.pdf becomes C:\x\form.meta.xml.
                            // Index 0 puts it first in the first client's file list.
                            this.fileUploadList
                                .First().files.Insert(0, new ClientFile()
                                {
                                    filePath = metadataXmlFile
                                });
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // XmlException comes from XDocument.Load inside FileUploadXML. At that point
                // XmlPath still names the organizer file, because the signable check, which would
                // change it, runs only after parsing and catches its own exceptions.
                if (ex is XmlException)
                {
                    XmlException xec = ex as XmlException;
                    // XmlException.LineNumber is 1-based, hence the minus one. A line number of 0
                    // (an empty file) or past the last line shows no data.
                    string dataWithError = File.ReadAllLines(XmlPath).ElementAtOrDefault(xec.LineNumber - 1)?.Trim();
                    SFP.classes.Logger.Instance.Log("Error Loading Input XML: " + ex.Message + " - " + dataWithError + " - " + ex.StackTrace.Replace("\n", "").Replace("\r", ""));
                    MessageBox.Show("Invalid data:\n" + dataWithError + "\n\nThe upload cannot continue.", "Invalid Data Detected", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                else
                    SFP.classes.Logger.Instance.Log("Error Validating Input XML: " + ex.Message + " - " + ex.StackTrace.Replace("\n", "").Replace("\r", ""));

                // Every caught exception maps to the same code, so callers cannot tell an I/O
                // error from bad XML by the result alone.
                ec = ExitCode.InputXMLInvalid;
            }

            return ec;
        }

        /// <summary>
        /// Starts at Success, and each check can only move the code away from it: a missing
        /// metadata file or PDF gives InputXMLFileDoesNotExist, and a metadata file that
        /// deserializes to null, or any exception, gives InputXMLInvalid.
        /// </summary>
        private ExitCode ValidateSignableDocument(string inputXml, string uploadPdfPath)
        {
            ExitCode ec = ExitCode.Success;

            try
            {
                if (File.Exists(inputXml))
                {
                    XmlPath = inputXml;
                    ec = ExitCode.Success;
                }
                else
                    ec = ExitCode.InputXMLFileDoesNotExist;

                if (ec == ExitCode.Success)
                {
                    var bytes = File.ReadAllBytes(inputXml);

                    // ASCII decoding turns each byte above 0x7F into '?', so a UTF-8 byte order
                    // mark (EF BB BF) reads as "???" and is dropped. Any file whose first three
                    // bytes are all non-ASCII, or are literally "???", is trimmed the same way.
                    var byteOrderMarkUtf8 = Encoding.ASCII.GetString(bytes.Take(3).ToArray());
                    if (byteOrderMarkUtf8.StartsWith("???"))
                        bytes = bytes.Skip(3).ToArray();

                    // Deserialization works on the raw bytes, so the mark is removed here rather
                    // than by a text reader.
                    SignableFormMetadata metadata = SignableFormMetadata.Deserialize(bytes);

                    if (metadata == null)
                        ec = ExitCode.InputXMLInvalid;
                }

                if (ec == ExitCode.Success)
                {
                    // Checked only after the metadata is valid, so a bad metadata file is reported
                    // as invalid even when the PDF is also missing.
                    if (!File.Exists(uploadPdfPath))
                        ec = ExitCode.InputXMLFileDoesNotExist;
                }
            }
            catch (Exception ex) {
                if (ex is XmlException)
                {
                    XmlException xec = ex as XmlException;
                    string dataWithError = File.ReadAllLines(inputXml).ElementAtOrDefault(xec.LineNumber - 1)?.Trim();
                    SFP.classes.Logger.Instance.Log("Error Loading Input XML: " + ex.Message + " - " + dataWithError + " - " + ex.StackTrace.Replace("\n", "").Replace("\r", ""));
                    MessageBox.Show("Invalid data:\n" + dataWithError + "\n\nThe upload cannot continue.", "Invalid Data Detected", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                else
                    SFP.classes.Logger.Instance.Log("Error Validating Input XML: " + ex.Message + " - " + ex.StackTrace.Replace("\n", "").Replace("\r", ""));

                ec = ExitCode.InputXMLInvalid;
            }

            return ec;
        }

        /// <summary>
        /// Same flow as ValidateUploadFileInput, but with no fallback file and no signable-form
        /// step. On success, createClientList holds the parsed clients.
        /// </summary>
        public ExitCode ValidateClientCreateInput(string inputXML)
        {
            ExitCode ec = ExitCode.InputXMLFileDoesNotExist;

            try
            {
                if (File.Exists(inputXML))
                {
                    XmlPath = inputXML;
                    ec = ExitCode.Success;
                }
                else
                    ec = ExitCode.InputXMLFileDoesNotExist;

                if (ec == ExitCode.Success)
                {
                    string inputXmlStr = File.ReadAllText(XmlPath);
                    ClientCreateXML ccXml = new ClientCreateXML(inputXmlStr);
                    this.createClientList = ccXml.GetClientCreateList();
                }
            }
            catch (Exception ex)
            {
                if (ex is XmlException)
                {
                    XmlException xec = ex as XmlException;
                    string dataWithError = File.ReadAllLines(inputXML).ElementAtOrDefault(xec.LineNumber - 1)?.Trim();
                    SFP.classes.Logger.Instance.Log("Error Loading Input XML: " + ex.Message + " - " + dataWithError + " - " + ex.StackTrace.Replace("\n", "").Replace("\r", ""));
                    MessageBox.Show("Invalid data:\n" + dataWithError + "\n\nThe upload cannot continue.", "Invalid Data Detected", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                else
                    SFP.classes.Logger.Instance.Log("Error Validating Input XML: " + ex.Message + " - " + ex.StackTrace.Replace("\n", "").Replace("\r", ""));

                ec = ExitCode.InputXMLInvalid;
            }

            return ec;
        }

        /////////////////////////////////////////////////////////////////////////////////////////////////////////////
        ///recreated default organizerxml file containing only unprocessed client files
        /////////////////////////////////////////////////////////////////////////////////////////////////////////////
        public void SaveUnproccessedToFile()
        {
            // Requires fileUploadList to have been filled by ValidateUploadFileInput. Instance is
            // this same object, because the class has a single instance.
            var unproc = Instance.fileUploadList.AsQueryable().Where(u => u.processed.Equals(false));

            if (unproc.Count() > 0)
            {
                // Each unprocessed client is written again even if all of its files were uploaded,
                // in which case its files element is empty. The element and attribute names mirror
                // what FileUploadXML reads. No SignableDocumentMetadataXMLPath element is written,
                // so reloading this file sets DoSignableFormUpload to false.
                var xml = new XElement("FileUpload",
                                new XElement("Preparer", Globals.Instance.Preparer),
                                            new XElement("Clients",
                                           from d in unproc
                                           select new XElement("Client",
                                                new XAttribute("first", d.first),
                                                new XAttribute("last", d.last),
                                                new XAttribute("email", d.email),
                                                new XAttribute("last4", d.last4),
                                                new XAttribute("encryptSSN", d.encryptedSSN),
                                                new XAttribute("linkSSN", d.linkSSN),
                                                new XElement("files", from f in d.files.Where(f=>!(f.uploaded)) select new XElement("File", new XAttribute("path", f.filePath)))
                                           )
                                       )
                                  );
                // Overwrites the default organizer file, the one ValidateUploadFileInput falls
                // back to.
                xml.Save(Globals.Instance.DefaultOrganizerXML);
            }
            else
            {
                // When every client is processed, the resume file is removed so that a later run
                // without input finds nothing to redo.
                if (File.Exists(Globals.Instance.DefaultOrganizerXML))
                    File.Delete(Globals.Instance.DefaultOrganizerXML);
            }
        }
    }




    /// <summary>
    /// Parses organizer XML text into the preparer name, the client list, and an optional
    /// signable-form metadata path, all fixed after construction.
    /// </summary>
    public class FileUploadXML
    {
        public FileUploadXML(string xml)
        {
            XDocument xDoc = null;

            using (StringReader sr = new StringReader(xml))
            {
                // Malformed text makes XDocument.Load throw an XmlException whose line number the
                // validators use to show the bad line.
                xDoc = XDocument.Load(sr);
            }
            
            LoadData(xDoc);
        }

        private void LoadData(XDocument xDoc)
        {

            // Descendants searches the whole document, so the first Preparer element at any depth
            // is used; if there is none, PreparerName is null.
            PreparerName = xDoc.Descendants("Preparer").FirstOrDefault()?.Value;

            // XElement.Attribute returns null for a missing attribute, so a Client without any of
            // the six attributes, or a File without a path, throws a NullReferenceException. Every
            // client starts with its progress flags cleared and its files marked not uploaded.
            FileUploadList = xDoc.Descendants("Client").Select(a => new Client()
            {
                first = a.Attribute("first").Value,
                last = a.Attribute("last").Value,
                email = a.Attribute("email").Value,
                last4 = a.Attribute("last4").Value,
                encryptedSSN = a.Attribute("encryptSSN").Value,
                linkSSN = a.Attribute("linkSSN").Value,

                files = a.Descendants("File").Select(f => new ClientFile()
                {
                    filePath = f.Attribute("path").Value,
                    FileSize = 0,
                    uploaded = false
                }).ToList(),

                //props for keeping batch process progress
                processed = false,
                clientCreated = false,
                clientUpdated = false,
                errors = false,
                errorMsg = null

            }).ToList();

            // An absent element or path attribute leaves the property null.
            SignableDocumentMetadataXMLPath = xDoc
                .Descendants("SignableDocumentMetadataXMLPath")
                .FirstOrDefault()
                ?.Attribute("path")?.Value;


        }

        public string PreparerName { get; private set; }
        public List<Client> FileUploadList { get; private set; }
        public string SignableDocumentMetadataXMLPath { get; private set; }
        /// <summary>
        /// True only for a non-empty path, so an element with an empty path attribute does not
        /// trigger the signable-form checks.
        /// </summary>
        public bool DoSignableFormUpload => !string.IsNullOrEmpty(SignableDocumentMetadataXMLPath);
    }

}

/*
 * Runs the tax program's batch jobs end to end through the shared Install fixture. Each test
 * writes its input XML and files into the fixture's Data folder, then calls Run with a map from
 * window title to the input commands that answer that window, an optional portal URL and the
 * program's arguments. It asserts the exit code, then checks the outcome through ApiOperations,
 * through S3 object keys under "firms" plus the portal folder path, and through the HTML and XML
 * reports the run leaves behind. The signable-document tests start their own node portal server on
 * a free loopback port, pass its URL to both SignIn and Run, and kill the process afterwards.
 */
using ApiServices;
using ApiServices.Models;
using ObroLin;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using Xunit;

namespace SFP.Tests
{
    /// <summary>Each batch job run from the command line the tax program uses, on XML made here.</summary>
    public class JobTests : IClassFixture<Install>
    {
        /// <summary>
        /// One Install instance is shared by every test in this class through IClassFixture. Its
        /// Data and Reports folders, config file and tax setup therefore carry over from test to
        /// test, which is why ExitCodesOfTheErrorPaths puts the tax setup back in a finally block.
        /// </summary>
        private readonly Install install;
        /// <summary>
        /// The empty dialog map, passed when a run is expected to open no window that needs an
        /// answer; none of the shown code ever adds to it.
        /// </summary>
        private static readonly Dictionary<string, string[]> NoDialogs = new Dictionary<string, string[]>();

        public JobTests(Install install) => this.install = install;

        /// <summary>
        /// Builds the portal's client folder path; for portal "L, F (1111)" it returns
        /// "/demofirm/Users/Clients/L, F (1111)/". Callers append a subfolder such as "Documents
        /// from Preparer/".
        /// </summary>
        private static string ClientFolder(string portal) => "/demofirm/Users/Clients/" + portal + "/";

        /// <summary>
        /// Returns a new S3 helper for the "securefilepro" bucket on every call. Tests form object
        /// keys by prefixing "firms" to the same paths they pass to GetFolderList.
        /// </summary>
        private static S3Utilities S3() => new S3Utilities("S3RVER||||S3RVER||||session", "securefilepro");

        [Fact]
        public void OrganizerBatchCreatesTheMissingClientUploadsAndKeepsWhatIsLeftForTheNextRun()
        {
            Install.SignIn("ORGPREP");
            string last = Install.Unique("Org");
            // The PDF is 3000 zero bytes and is written to disk so the run can upload it. The "-2"
            // path on the next line is never written, so that file cannot be uploaded.
            string file = install.WriteFile(last + ".pdf", new byte[3000]);
            string missing = install.Data + "\\" + last + "-2.pdf";
            string xml = install.WriteXml(last + ".xml", "<FileUpload><Preparer>ORGPREP</Preparer><Clients>" +
                Install.ClientXml("Ann", last, "ann@client.example", "1111", Install.EncryptSSN(Install.NewSSN()), file, missing) + "</Clients></FileUpload>");

            // The run still exits with 0 even though one of the client's two files is absent.
            Assert.Equal(0, install.Run(NoDialogs, null, "1", Install.Passphrase, "x", xml));

            // Portal names take the form "last, first (last4)", built from the same values that
            // ClientXml put into the batch.
            string portal = last + ", Ann (1111)";
            string folder = ClientFolder(portal) + "Documents from Preparer/";
            Assert.Contains(ApiOperations.GetFolderList(folder), f => f.Name == last + ".pdf");
            // A non-empty key list shows the bytes reached storage, not only the folder listing.
            Assert.NotEmpty(S3().GetS3KeyList("firms" + folder + last + ".pdf"));
            XDocument resume = XDocument.Load(Path.Combine(install.Reports, "OrganizerXML.xml"));
            // The resume file OrganizerXML.xml must list exactly the missing path as a File path
            // attribute. The uploaded file must not appear there, so a later run picks up only
            // what is left.
            Assert.Equal(new[] { missing }, resume.Descendants("File").Select(f => f.Attribute("path").Value));
            Assert.Contains("SFP Clients Created</h2>", File.ReadAllText(Path.Combine(install.Reports, "OrganizerRPT.htm")));
        }

        [Fact]
        public void FileUploadFindsOneClientCreatesTheOtherInTheDialogsAndReportsWhereEachWent()
        {
            Install.SignIn("UPPREP");
            string found = Install.Unique("Found"), created = Install.Unique("New");
            string foundPortal = found + ", Bea (2222)", createdPortal = created + ", Cy (3333)";
            // The same encrypted SSN goes into both the pre-created portal and the batch XML, so
            // that the run can find this client rather than create it.
            string foundSSN = Install.EncryptSSN(Install.NewSSN());
            // Only the first client exists before the run; the second one has to be created
            // through the "Create SFP Client" dialog.
            ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(0, foundPortal, "Bea", found, "2222", "bea@client.example", "", foundSSN, -1, false));
            string xml = install.WriteXml(found + ".xml", "<FileUpload><Preparer>UPPREP</Preparer><Clients>" +
                Install.ClientXml("Bea", found, "bea@client.example", "2222", foundSSN, install.WriteFile(found + ".pdf", new byte[2000])) +
                Install.ClientXml("Cy", created, "cy@client.example", "3333", Install.EncryptSSN(Install.NewSSN()), install.WriteFile(created + ".pdf", new byte[1000])) +
                "</Clients></FileUpload>");
            // The report path is passed to Run as the last argument; the run writes its HTML
            // report there.
            string report = Path.Combine(install.Data, found + ".htm");
            // Both dialogs are answered with Install.Enter, which takes whatever each dialog
            // offers by default.
            var dialogs = new Dictionary<string, string[]> { ["Select SFP Folder"] = Install.Enter, ["Create SFP Client"] = Install.Enter };

            Assert.Equal(0, install.Run(dialogs, null, "3", Install.Passphrase, "x", xml, report));

            Assert.Contains(ApiOperations.GetFolderList(ClientFolder(foundPortal) + "Documents from Preparer/"), f => f.Name == found + ".pdf");
            Assert.Contains(ApiOperations.GetFolderList(ClientFolder(createdPortal) + "Documents from Preparer/"), f => f.Name == created + ".pdf");
            string text = File.ReadAllText(report);
            Assert.Contains("<td>" + foundPortal + "</td>", text);
            // Newlines are normalised to "\r\n" so the check holds whatever Environment.NewLine
            // is. The created portal's cell must directly follow a Boolean cell reading "yes".
            Assert.Contains(" class='Boolean'>yes</td>\r\n<td>" + createdPortal + "</td>", text.Replace(Environment.NewLine, "\r\n"));
        }

        [Fact]
        public void ClientCreateBatchSignsInThroughTheLoginDialogAndCreatesTheClient()
        {
            string last = Install.Unique("Cc");
            string xml = install.WriteXml(last + ".xml", "<ClientCreate><Clients>" +
                $"<Client first=\"Dee\" last=\"{last}\" email=\"dee@client.example\" last4=\"4444\" encryptSSN=\"{Install.EncryptSSN(Install.NewSSN())}\" />" +
                "</Clients></ClientCreate>");
            // No SignIn happens before this run, so the program signs in through its login window:
            // it types a user name, presses Tab, types a password and presses Return, with a 30
            // delay on each typed string.
            var dialogs = new Dictionary<string, string[]>
            {
                ["SecureFilePro Login"] = new[] { "type --delay 30 preparer1", "key Tab", "type --delay 30 Secret#1", "key Return" }
            };

            Assert.Equal(0, install.Run(dialogs, null, "2", Install.Passphrase, "x", xml));

            // Signing in here only serves the test's own ApiOperations checks below.
            Install.SignIn("CCPREP");
            Assert.Contains(ApiOperations.GetFirmUsers(), u => u.ClientPortalName == last + ", Dee (4444)");
            Assert.Contains("<td class=\"Name\">" + last + "</td>", File.ReadAllText(Path.Combine(install.Reports, "ClientCreateRPT.htm")));
        }

        [Fact]
        public void ClientCreateBatchUpdatesAFoundClientWithoutReportingItCreated()
        {
            string last = Install.Unique("Cu");
            string ssn = Install.EncryptSSN(Install.NewSSN());
            Install.SignIn("CCPREP");
            // The client is created beforehand with an empty encrypted SSN; the batch entry for it
            // carries an SSN.
            ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(0, last + ", Fay (5151)", "Fay", last, "5151", "fay@client.example", "", "", -1, false));
            string xml = install.WriteXml(last + ".xml", "<ClientCreate><Clients>" +
                $"<Client first=\"Fay\" last=\"{last}\" email=\"fay@client.example\" last4=\"5151\" encryptSSN=\"{ssn}\" />" +
                "</Clients></ClientCreate>");
            var dialogs = new Dictionary<string, string[]>
            {
                ["SecureFilePro Login"] = new[] { "type --delay 30 preparer1", "key Tab", "type --delay 30 Secret#1", "key Return" }
            };

            Assert.Equal(0, install.Run(dialogs, null, "2", Install.Passphrase, "x", xml));

            // The last name must not appear anywhere in the report, so a client that is found and
            // updated is not listed among those created.
            Assert.DoesNotContain(last, File.ReadAllText(Path.Combine(install.Reports, "ClientCreateRPT.htm")));
        }

        [Fact]
        public void ExitCodesOfTheErrorPaths()
        {
            var errorDialog = new Dictionary<string, string[]> { ["SecureFilePro Error"] = Install.Enter };
            // A batch with an empty Clients element isolates the exit code to the setup step under
            // test.
            string xml = install.WriteXml("none.xml", "<FileUpload><Preparer>ERRPREP</Preparer><Clients /></FileUpload>");
            try
            {
                // The steps run in order and each one changes the fixture for the next. A wrong
                // passphrase gives 1, job argument "7" gives 99, tax setup "99999" gives 10, and a
                // deleted config file gives 5.
                Assert.Equal(1, install.Run(errorDialog, null, "1", "wrong", "x", xml));
                Assert.Equal(99, install.Run(errorDialog, null, "7", Install.Passphrase, "x", xml));
                install.WriteTaxSetup("99999");
                Assert.Equal(10, install.Run(errorDialog, null, "1", Install.Passphrase, "x", xml));
                File.Delete(install.ConfigFile);
                Assert.Equal(5, install.Run(errorDialog, null, "1", Install.Passphrase, "x", xml));
            }
            finally
            {
                // Only the tax setup value is put back here; the config file removed at the last
                // step is not rewritten by this test.
                install.WriteTaxSetup("12345");
            }
        }

        [Fact]
        public void AnEmptyUploadFileEndsAsInvalidInput()
        {
            // A zero-length input file must end with the InputXMLInvalid code after the "Invalid
            // Data Detected" window is answered.
            string xml = install.WriteXml("empty.xml", "");
            var invalidData = new Dictionary<string, string[]> { ["Invalid Data Detected"] = Install.Enter };
            Assert.Equal((int)ExitCode.InputXMLInvalid, install.Run(invalidData, null, "1", Install.Passphrase, "x", xml));
        }

        /// <summary>
        /// Runs against a portal stand-in of its own whose firm has Sign Forms switched on and one
        /// eSign token bought: the first document goes through, the second finds the name taken and
        /// no token left, so its upload is taken back.
        /// </summary>
        [Fact]
        public void SignableDocumentIsUploadedWithItsSignatureFieldsUntilTheTokensRunOut()
        {
            using (Process api = StartSignFormsPortal("seed.json", out string url))
            {
                try
                {
                    // Passing the local server's URL makes the sign-in go to that server instead
                    // of the default portal.
                    Install.SignIn("SIGNPREP", url);
                    string ssn = Install.EncryptSSN(555665555);
                    string portal = "Signer, Eve (5555)";
                    ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(0, portal, "Eve", "Signer", "5555", "eve@client.example", "", ssn, -1, true));
                    // The client's ID is looked up so the notification check below can be matched
                    // to this client.
                    int clientId = ApiOperations.GetFirmUsers().Single(u => u.ClientPortalName == portal).ID;
                    string folder = ClientFolder(portal) + "AFF/SignableDocuments/";
                    string name = Install.Unique("Form");
                    var dialogs = new Dictionary<string, string[]> { ["File Already Exist"] = Install.Enter, ["Insufficient eSign Tokens"] = Install.Enter };

                    // The first run uses the one available eSign token, so neither of the mapped
                    // dialogs should block it.
                    Assert.Equal(0, install.Run(dialogs, url, SignableUpload(name, ssn)));

                    Assert.Contains(ApiOperations.GetFolderList(folder), f => f.Name == name + ".pdf");
                    // The firm's notification list must hold a type 2 notification for this
                    // client.
                    Assert.Contains(ApiOperations.GetNotifications("firm", "", false).NotificationList, n => n.UserID == clientId && n.NotificationType == 2);
                    // Single asserts that exactly one metadata object was stored beside the PDF.
                    string meta = S3().GetS3KeyList("firms" + folder + name + ".meta.xml").Single();
                    string metaText = new StreamReader(S3().GetAmazonS3Client("S3RVER||||S3RVER||||session").GetObject("securefilepro", meta).ResponseStream).ReadToEnd();
                    // The Title comes from the signature field name "Taxpayer=1" in the PDF that
                    // SignableUpload builds. The SSN is stored in clear, while the batch carried
                    // it encrypted.
                    Assert.Contains("<Title>Taxpayer=1</Title>", metaText);
                    Assert.Contains("<SSN>555665555</SSN>", metaText);

                    // The same name again hits "File Already Exist", and the run ends with 99
                    // because no token is left.
                    Assert.Equal(99, install.Run(dialogs, url, SignableUpload(name, ssn)));

                    // The renamed " (2).pdf" object still exists in storage, yet it is missing
                    // from the folder listing, so the upload was taken back only on the portal
                    // side.
                    Assert.NotEmpty(S3().GetS3KeyList("firms" + folder + name + " (2).pdf"));
                    Assert.DoesNotContain(ApiOperations.GetFolderList(folder), f => f.Name == name + " (2).pdf");
                }
                finally
                {
                    // Kill runs in finally so that a failed assertion does not leave the node
                    // process running. Disposing the Process object on its own would not stop it.
                    api.Kill();
                }
            }
        }

        /// <summary>A PDF named with an upper-case extension gets its metadata file beside it, not written over it.</summary>
        [Fact]
        public void SignableDocumentWithAnUpperCaseExtensionIsUploadedWithItsMetadata()
        {
            using (Process api = StartSignFormsPortal("seed-upper.json", out string url))
            {
                try
                {
                    Install.SignIn("SIGNPREP", url);
                    string ssn = Install.EncryptSSN(555665555);
                    ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(0, "Signer, Eve (5555)", "Eve", "Signer", "5555", "eve@client.example", "", ssn, -1, true));
                    string folder = ClientFolder("Signer, Eve (5555)") + "AFF/SignableDocuments/";
                    string name = Install.Unique("Form");

                    // A separate seed file and a new name mean there is no name clash and the
                    // token is unused, so no dialog is expected.
                    Assert.Equal(0, install.Run(NoDialogs, url, SignableUpload(name, ssn, ".PDF")));

                    // The portal keeps the upper-case ".PDF" extension, while the metadata key
                    // below uses ".meta.xml".
                    Assert.Contains(ApiOperations.GetFolderList(folder), f => f.Name == name + ".PDF");
                    Assert.NotEmpty(S3().GetS3KeyList("firms" + folder + name + ".meta.xml"));
                    // The local source PDF must still begin with the PDF header after the run.
                    Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(install.Data, name + ".PDF")));
                }
                finally
                {
                    api.Kill();
                }
            }
        }

        /// <summary>A portal stand-in of its own whose firm has Sign Forms switched on and one eSign token bought.</summary>
        private Process StartSignFormsPortal(string seedName, out string url)
        {
            // Binding to port 0 lets the OS choose a free loopback port. The listener is stopped
            // straight away so the node server can bind that same port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            // The server scripts are found five directory levels above the test assembly's folder.
            string stubs = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(JobTests).Assembly.Location), "../../../../../stubs/SfpPortal"));
            string seed = Path.Combine(install.Data, seedName);
            // The seed is copied with Sign Forms turned on and one eSign token. The text
            // replacements only take effect when seed.json contains these exact strings with this
            // spacing.
            File.WriteAllText(seed, File.ReadAllText(Path.Combine(stubs, "seed.json"))
                .Replace("\"Signforms\": false", "\"Signforms\": true").Replace("\"ESignTokens\": 0", "\"ESignTokens\": 1"));
            // Standard output is redirected so that the following ReadLine can wait on the server.
            var start = new ProcessStartInfo("node", "\"" + Path.Combine(stubs, "server.js") + "\"") { UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["SFP_API_PORT"] = port.ToString();
            start.EnvironmentVariables["SFP_API_SEED"] = seed;
            Process api = Process.Start(start);
            // Blocks until the server prints its first line, which is taken to mean it is
            // listening.
            api.StandardOutput.ReadLine();
            url = "http://127.0.0.1:" + port + "/api/";
            return api;
        }

        /// <summary>A one-page PDF with one signature field, its metadata XML and the upload XML naming both.</summary>
        private string[] SignableUpload(string name, string encryptedSSN, string extension = ".pdf")
        {
            // Four PDF objects: the catalog with an AcroForm listing field 4, the page tree, one
            // letter-size page, and a signature widget named "Taxpayer=1" on that page.
            string[] objects =
            {
                "<< /Type /Catalog /Pages 2 0 R /AcroForm << /Fields [4 0 R] /SigFlags 1 >> >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Annots [4 0 R] >>",
                "<< /Type /Annot /Subtype /Widget /FT /Sig /T (Taxpayer=1) /Rect [100 92 300 142] /F 4 /P 3 0 R >>"
            };
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objects.Length; i++)
            {
                // Each object's offset is recorded before the object is appended. Because the text
                // is ASCII, character counts equal byte offsets; the header "%PDF-1.4\n" is 9
                // characters, so object 1 starts at offset 9.
                offsets.Add(pdf.Length);
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objects[i]).Append("\nendobj\n");
            }
            // This is the byte position where the xref table begins, which startxref must point
            // to.
            int xref = pdf.Length;
            // "0 5" covers the free entry 0 and the four objects; Size 5 in the trailer must match
            // this.
            pdf.Append("xref\n0 5\n0000000000 65535 f \n");
            foreach (int offset in offsets)
                pdf.Append(offset.ToString("0000000000")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size 5 /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            string pdfPath = install.WriteFile(name + extension, Encoding.ASCII.GetBytes(pdf.ToString()));

            // The metadata supplies the signer's details and the encrypted SSN; the test later
            // expects the SSN stored in clear.
            string metadata = install.WriteXml(name + ".xml", "<SignableFormMetadata Name=\"" + name + "\"><PageCount>0</PageCount><SigningEntities><SigningEntity>" +
                "<FirstName>Eve</FirstName><LastName>Signer</LastName><Address>1 Main St</Address><City>Town</City><State>NY</State><Zip>10001</Zip>" +
                "<DOB>1980-01-01T00:00:00</DOB><encryptSSN>" + encryptedSSN + "</encryptSSN></SigningEntity></SigningEntities></SignableFormMetadata>");
            // The upload XML points to the metadata file through SignableDocumentMetadataXMLPath
            // and names the PDF as the client's file.
            string xml = install.WriteXml(name + "-upload.xml", "<FileUpload><Preparer>SIGNPREP</Preparer><SignableDocumentMetadataXMLPath path=\"" + metadata + "\" /><Clients>" +
                Install.ClientXml("Eve", "Signer", "eve@client.example", "5555", encryptedSSN, pdfPath) + "</Clients></FileUpload>");
            // These are the program arguments in the same shape as the FileUpload test's: "3", the
            // passphrase, "x", the batch XML and the report path.
            return new[] { "3", Install.Passphrase, "x", xml, Path.Combine(install.Data, name + ".htm") };
        }
    }
}

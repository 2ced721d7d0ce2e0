/*
 * Static helpers that run signable-document tasks against the remote API: a firm feature check,
 * picking non-clashing upload names in the client's S3 portal folders, debiting tokens, upload
 * notifications and client emails. The static constructor picks the base URL once from the
 * production and debug settings. Each public method first calls Login.Execute and goes on only
 * when it returns ExitCode.Success. It then sets the API base URL before the ApiServices call. Two
 * of them also save the session token into settings first.
 */
using ObroLin;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SFP.classes
{
    public class WebApi
    {
        static string ApiUrl;

        /// <summary>
        /// Settings map to URLs as follows: production uses the prod URL, non-production without
        /// debug uses the dev URL, and non-production with debug uses the localhost URL. Every
        /// combination is covered.
        /// </summary>
        static WebApi()
        {
            bool production = Properties.Settings.Default.IsProduction;
            bool debug = Properties.Settings.Default.Debug;
            if (production)
                ApiUrl = Properties.Settings.Default.SFPApiProdBaseUrl;
            else
                if (!production && !debug)
                    ApiUrl = Properties.Settings.Default.SFPApiDevBaseUrl;
            else
                if (!production & debug)
                ApiUrl = Properties.Settings.Default.SFPApiDevLocalHostBaseUrl;
        }

        /// <summary>
        /// The feature lookup uses the logged-in user's firm ID from the globals. The method
        /// returns the Signforms flag on success, or false if login does not succeed.
        /// </summary>
        public static bool DoeseFirmAllowSignableDocumentUploads(string firmId)
        {
            Globals gl = Globals.Instance;
            string resp = "";

            IntPtr iError = IntPtr.Zero;
            ExitCode exitCode = Login.Execute();
            if (exitCode == ExitCode.Success)
            {
                // Stores the current session token in user settings and persists it before the API
                // call.
                Properties.Settings.Default.token = Globals.Instance.apiGlobals.oUserToken.token;
                Properties.Settings.Default.Save();

                ApiServices.ApiOperations.SetBaseURL(ApiUrl, iError);
                return ApiServices.ApiOperations.GetConnectFeatures(Globals.Instance.apiGlobals.LoggedInUserFirmID.ToString()).Signforms;
            }
            return false;
        }

        private static ApiServices.Models.GlobalsLite ValidateToken()
        {
            ApiServices.Models.GlobalsLite apiGlobals = null;


            IntPtr iError = IntPtr.Zero;

            apiGlobals = ApiServices.ApiOperations.ValidateUserToken(Globals.Instance.Preparer, Globals.Instance.AcctNum.ToString(), Globals.Instance.ApiUrl, iError);

            return apiGlobals;
        }

        /// <summary>
        /// When token validation yields nothing, shows the Login dialog modally and returns
        /// whatever exit code it leaves in _exit. Otherwise it caches the validated globals and
        /// reports Success.
        /// </summary>
        private static ExitCode ValidateLogin()
        {
            ApiServices.Models.GlobalsLite apiGlobals = ValidateToken();
            if (apiGlobals == null)
            {
                using (var l = new Login())
                {
                    l.ShowDialog();

                    return l._exit;
                }
            }
            else
            {
                Globals.Instance.apiGlobals = apiGlobals;
            }

            return ExitCode.Success;
        }

        /// <summary>
        /// Chooses the next free numbered name for an upload. It returns null if login fails. It
        /// returns a pair of nulls when no key matches the plain names, meaning the names can be
        /// used as they are. Otherwise it returns a "(n).pdf" and "(n).meta.xml" pair.
        /// </summary>
        public static Tuple<string, string> DetermineSignableDocumentKeyOverrides(string clientPath, string pdfFilename, string metaFilename)
        {
            Globals gl = Globals.Instance;
            string errorMsg = null;

            IntPtr iError = IntPtr.Zero;
            ExitCode exitCode = Login.Execute();
            if (exitCode == ExitCode.Success)
            {
                Properties.Settings.Default.token = Globals.Instance.apiGlobals.oUserToken.token;
                Properties.Settings.Default.Save();

                ApiServices.ApiOperations.SetBaseURL(ApiUrl, iError);

                // The client folder is the part of clientPath before the first backslash. A path
                // without a backslash makes IndexOf return -1, and Substring then throws.
                string sPortalPath = "firms/" + CurrentPortalData.Instance.DomainName + "/Users/Clients/" + clientPath.Substring(0, clientPath.IndexOf('\\')) + "/";

                ApiServices.ApiOperations.SetBaseURL(ApiUrl, iError);
                ApiServices.Models.S3TempCredentialsModel model = ApiServices.ApiOperations.GetTempCredentials(sPortalPath, gl.UserName);
                S3Utilities s3 = new S3Utilities(model.s3TempCredentials, CurrentPortalData.Instance.S3Bucket);

                List<string> listAdminPdf = s3.GetS3KeyList(sPortalPath + "Documents from Preparer/" + pdfFilename);
                List<string> listDistributedPdf = s3.GetS3KeyList(sPortalPath + "AFF/SignableDocuments/" + pdfFilename);
                List<string> listDistributedMeta = s3.GetS3KeyList(sPortalPath + "AFF/SignableDocuments/" + metaFilename);
                // All three lookups empty means nothing clashes, so the caller keeps the original
                // names.
                if (!listAdminPdf.Any() && !listDistributedPdf.Any() && !listDistributedMeta.Any())
                    return new Tuple<string,string>(null, null);

                // Cuts at the first dot, so "a.b.pdf" gives "a". A name with no dot makes
                // Substring throw.
                string fileNameNoExtension = pdfFilename.Substring(0, pdfFilename.IndexOf('.'));
                // Starts at 1, so a file that exists only unnumbered ("Form.pdf") yields "Form
                // (2).pdf".
                int highestCount = 1;

                if (listAdminPdf.Any())
                {
                    // Keeps only names shaped like "<base> (n).pdf" from the preparer folder and
                    // takes the highest n.
                    List<string> FileNames = s3.GetS3KeyList(sPortalPath + "Documents from Preparer/" + fileNameNoExtension).Select(k => k.Substring(k.LastIndexOf('/') + 1)).Where(k => k.StartsWith(fileNameNoExtension + " (") && k.EndsWith(").pdf")).ToList();
                    foreach (var o in FileNames)
                    {
                        // For "Form (3).pdf", the text after the last '(' is "3).pdf", trimmed to
                        // "3" before the last ')'. Text that does not parse as an integer is
                        // ignored.
                        string count = o.Substring(o.LastIndexOf('(') + 1);
                        count = count.Substring(0, count.LastIndexOf(')'));
                        int iCount = 0;
                        if (int.TryParse(count, out iCount) && iCount > highestCount)
                            highestCount = iCount;
                    }
                }

                if (listDistributedPdf.Any())
                {
                    List<string> FileNames = s3.GetS3KeyList(sPortalPath + "AFF/SignableDocuments/" + fileNameNoExtension).Select(k => k.Substring(k.LastIndexOf('/') + 1)).Where(k => k.StartsWith(fileNameNoExtension + " (") && k.EndsWith(").pdf")).ToList();
                    foreach (var o in FileNames)
                    {
                        string count = o.Substring(o.LastIndexOf('(') + 1);
                        count = count.Substring(0, count.LastIndexOf(')'));
                        int iCount = 0;
                        if (int.TryParse(count, out iCount) && iCount > highestCount)
                            highestCount = iCount;
                    }
                }

                if (listDistributedMeta.Any())
                {
                    // Same scan over the meta files, so the PDF and meta names share one counter.
                    List<string> FileNames = s3.GetS3KeyList(sPortalPath + "AFF/SignableDocuments/" + fileNameNoExtension).Select(k => k.Substring(k.LastIndexOf('/') + 1)).Where(k => k.StartsWith(fileNameNoExtension + " (") && k.EndsWith(").meta.xml")).ToList();
                    foreach (var o in FileNames)
                    {
                        string count = o.Substring(o.LastIndexOf('(') + 1);
                        count = count.Substring(0, count.LastIndexOf(')'));
                        int iCount = 0;
                        if (int.TryParse(count, out iCount) && iCount > highestCount)
                            highestCount = iCount;
                    }
                }

                // Example: if "Form (3).pdf" exists and the other numbered names are lower,
                // highestCount is 3 and the result is ("Form (4).pdf", "Form (4).meta.xml").
                return new Tuple<string, string>(String.Format("{0} ({1}).pdf", fileNameNoExtension, highestCount + 1), String.Format("{0} ({1}).meta.xml", fileNameNoExtension, highestCount + 1));
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Has three outcomes: "EROMISSING" when the setup lacks an account or PIN, the API's
        /// result on a debit, or an empty string when login fails.
        /// </summary>
        public static string DebitSignableFormsToken(uint debitAmount)
        {
            Globals gl = Globals.Instance;
            string errorMsg = null;

            IntPtr iError = IntPtr.Zero;
            ExitCode exitCode = Login.Execute();
            if (exitCode == ExitCode.Success)
            {
                // Reads the tax setup from ..\CF\config.<last two of tax year>, with ..\FT as the
                // other folder. Both paths are resolved against the executable's directory.
                TaxSetup oDM = new TaxSetup(System.IO.Path.GetFullPath(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), @"..\CF", "config." + YearProperties.LastTwoOfTaxYear)), YearProperties.TaxYear, System.IO.Path.GetFullPath(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), @"..\FT")), TaxSetup.WhoCalled.eCLIENT);
                oDM.ReadTaxSetupFile(false);

                if (String.IsNullOrEmpty(oDM.oSU.AccountNumber) || String.IsNullOrEmpty(oDM.oSU.EROPW))
                {
                    errorMsg = "EROMISSING";
                    return errorMsg;
                }

                string acct = oDM.oSU.AccountNumber;
                string pin = oDM.oSU.EROPW;
                string year = YearProperties.TaxYear;

                ApiServices.ApiOperations.SetBaseURL(ApiUrl, iError);
                return ApiServices.ApiOperations.DebitSignableFormsToken(acct, pin, debitAmount, year);
            }
            return String.Empty;
        }

        /// <summary>
        /// If login does not succeed, nothing is posted and the caller is not told.
        /// </summary>
        public static void PushSignatureDocumentUploadNotification(int clientId)
        {
            Globals gl = Globals.Instance;
            string errorMsg = null;

            IntPtr iError = IntPtr.Zero;
            ExitCode exitCode = Login.Execute();
            if (exitCode == ExitCode.Success)
            {
                ApiServices.ApiOperations.SetBaseURL(ApiUrl, iError);
                ApiServices.ApiOperations.PostSignatureDocumentUploadNotification(clientId);
            }
        }

        public static void SendSignatureUploadEmail(PortalClient pClient, bool isNewClient, string documentName)
        {
            Globals gl = Globals.Instance;
            string errorMsg = null;

            IntPtr iError = IntPtr.Zero;
            ExitCode exitCode = Login.Execute();
            if (exitCode == ExitCode.Success)
            {
                ApiServices.ApiOperations.SetBaseURL(ApiUrl, iError);
                // The body starts with a bold HTML label, so the email content is treated as
                // markup. Nothing is sent when login fails.
                ApiServices.ApiOperations.SendEmailToClient(pClient.email, "<b>Document Name:</b> " + documentName, pClient.login, pClient.portalName, isNewClient);
            }
        }
    }
}

/*
 * Resolves the account number used for SFP work and builds an authenticated session object from
 * it. SFPAccountNumberWrapper loads a DDM number from the ACCT line of DMSSetup.ini and a Belritec
 * number from CommonOperations in its static constructor. UpdateSavedAccountNumber writes the DDM
 * number back to that file. UserAuthentication is created only through CheckUserToken or
 * AuthenticateUser. Both validate a cached token, with AuthenticateUser falling back to a username
 * and password, then fill the session from ApiOperations calls: domain, temporary S3 credentials,
 * remaining portal storage and bucket name. Both return null when no login could be established.
 */
using ApiServices;
using ApiServices.Models;
using BackupRestore.Properties;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;

namespace BackupRestore.SFP
{
    /// <summary>
    /// Global class for storing, setting, and removing the Account Number globally
    /// </summary>
    public static class SFPAccountNumberWrapper
    {
        /// <summary>
        /// Runs once, on first use of any member, so both numbers reflect the setup file and
        /// CommonOperations as they stood then; later edits to the file are not reread.
        /// </summary>
        static SFPAccountNumberWrapper()
        {
            string setupFile = Path.Combine(CommonOperations.GetSetupFileDirectory(), "DMSSetup.ini");
            if (File.Exists(setupFile))
            {
                // Only the first line starting with ACCT is used, and everything after the first
                // '=' becomes the number, e.g. "ACCT=12345" gives "12345"; a line with no '='
                // makes IndexOf return -1, so the whole line is kept.
                string acctString = File.ReadAllLines(setupFile).FirstOrDefault(s => s.StartsWith("ACCT"));
                if (acctString != null)
                    DDMAccountNumber = acctString.Substring(acctString.IndexOf('=') + 1);
            }

            BelritecAccountNumber = CommonOperations.GetSFPAccountNumber();
            // Blank or whitespace-only values become null so that the ?? fallback in AccountNumber
            // skips them.
            if (string.IsNullOrWhiteSpace(BelritecAccountNumber))
                BelritecAccountNumber = null;
        }

        /// <summary>
        /// If we found a DDM account number, and overwrote it with a cursory search, we must update it.
        /// </summary>
        public static void UpdateSavedAccountNumber()
        {
            // Nothing is written unless a DDM number is set, so an absent value never alters the
            // file's ACCT line.
            if (string.IsNullOrEmpty(DDMAccountNumber))
                return;

            var setupFile = Path.Combine(CommonOperations.GetSetupFileDirectory(), "DMSSetup.ini");
            var newAcct = "ACCT=" + DDMAccountNumber;

            bool found = false;
            IList<string> newData = new List<string>();
            if (File.Exists(setupFile))
            {
                newData = File.ReadAllLines(setupFile).ToList();
                // Replaces only the first ACCT line, matching how the static constructor reads it.
                for (var x = 0; x < newData.Count; x++)
                {
                    if (newData[x].StartsWith("ACCT"))
                    {
                        newData[x] = newAcct;
                        found = true;
                        break;
                    }
                }
            }
            // With no ACCT line, the entry goes directly under the exact section header line; if
            // that header is absent it is appended together with the entry, so a missing file ends
            // up holding just those two lines.
            if (!found)
            {
                int uplIndex = -1;
                for (var x = 0; x < newData.Count; x++)
                {
                    if (newData[x] == @"[Belritec Document Manager]")
                    {
                        uplIndex = x;
                        break;
                    }
                }
                if (uplIndex > -1)
                    newData.Insert(uplIndex + 1, newAcct);
                else
                {
                    newData.Add(@"[Belritec Document Manager]");
                    newData.Add(newAcct);
                }
            }
            // The whole file is rewritten from the edited list of lines.
            File.WriteAllLines(setupFile, newData.ToArray());
        }

        /// <summary>
        /// Gets the currently set user account number
        /// </summary>
        public static string AccountNumber => DDMAccountNumber ?? BelritecAccountNumber;
        public static string DDMAccountNumber { get; set; }
        public static string BelritecAccountNumber { get; private set; }

        /// <summary>
        /// Empty counts as absent here, but AccountNumber uses ?? and would still return an empty
        /// DDM value ahead of the Belritec one.
        /// </summary>
        public static bool HasDDMAccountNumber => !string.IsNullOrEmpty(DDMAccountNumber);
    }

    /// <summary>
    /// Global class for storing, setting, and removing the authenticated user
    /// </summary>
    public class UserAuthentication
    {
        /// <summary>
        /// Aliases share the underlying values, so AUTHORIZED equals Authenticated (1),
        /// NO_COMPLETE_CREDENTIALS equals Failed (-1), and both space names equal InsufficientSpace
        /// (-5).
        /// </summary>
        public enum ResultCode
        {
            Authenticated = 1,
            Failed = -1,
            InsufficientSpace = -5,
            InsufficientSpaceOnAccount = InsufficientSpace,
            AUTHORIZED = Authenticated,
            NO_COMPLETE_CREDENTIALS = Failed,
            NOT_ENOUGH_SPACE = InsufficientSpace
        }

        /// <summary>
        /// Private, so instances come only from the two factory methods; OR-ing in TLS 1.2 keeps
        /// whatever protocols were already enabled.
        /// </summary>
        private UserAuthentication() { ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12; }

        public ApiOperations ApiOperations { get; private set; }

        public string DomainName { get; private set; }

        public string S3TempCredentials { get; private set; }
        public int PortalRemainingKB { get; private set; }
        public string BucketName { get; private set; }
        public string AccountNumber { get; set; }

        private static string ApiUrl = null;
        /// <summary>
        /// Picks the API endpoint once from settings: debug takes priority over production, and any
        /// other configuration uses the dev URL.
        /// </summary>
        static UserAuthentication()
        {
            ApiUrl = null;
            if (Settings.Default.IsDebug)
                ApiUrl = Settings.Default.LocalAPIUrl;
            else if (Settings.Default.IsProduction)
                ApiUrl = Settings.Default.LiveAPIUrl;
            else
                ApiUrl = Settings.Default.DevAPIUrl;
            ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;
        }

        public static UserAuthentication CheckUserToken(string belritecUsername, string accountNumber)
        {
            // Only the cached token is tried here; a null result returns null without attempting a
            // credential login.
            var glb = ApiOperations.ValidateUserToken(belritecUsername, accountNumber, ApiUrl, IntPtr.Zero);
            if (glb != null)
            {
                var apiOperations = new ApiOperations(ApiUrl, accountNumber, glb.LoggedInUserUserName, belritecUsername);
                var userAuth = new UserAuthentication();
                userAuth.ApiOperations = apiOperations;
                userAuth.DomainName = glb.LoggedInUserDomainName;
                // Credentials are requested for the firm's Recovery prefix built from the
                // logged-in domain, e.g. domain acme gives firms/acme/Recovery/.
                var temp = apiOperations.GetTwelveHourTempCredentials("firms/" + glb.LoggedInUserDomainName + "/Recovery/", glb.LoggedInUserUserName);

                userAuth.S3TempCredentials = temp.s3TempCredentials;
                userAuth.PortalRemainingKB = apiOperations.GetFirmStorageInfo().RemainingKB;
                userAuth.BucketName = apiOperations.GetS3BucketName();
                userAuth.AccountNumber = accountNumber;
                // Quote characters are stripped from the returned bucket name, so a value of
                // my-bucket wrapped in double quotes becomes my-bucket.
                userAuth.BucketName = userAuth.BucketName.Replace("\"", "");
               
                return userAuth;
            }
            return null;
        }

        public static UserAuthentication AuthenticateUser(string belritecUsername, string accountNumber, string username, string password)
        {
            var glb = ApiOperations.ValidateUserToken(belritecUsername, accountNumber, ApiUrl);
            string message = null;

            if (glb == null) // No cached token available. Try using username and password.
            {
                var handle = IntPtr.Zero;
                // The base API call must be configured before AuthenticateUser is called, and the
                // Belritec username is passed for both user arguments.
                ApiOperations.SetBaseApiCall(handle, ApiUrl, accountNumber, belritecUsername, belritecUsername);
                glb = ApiOperations.AuthenticateUser(username, password, out message);
            }

            if (glb != null)
            {
                // From here the session is built the same way as in CheckUserToken, whichever path
                // produced the login.
                var apiOperations = new ApiOperations(ApiUrl, accountNumber, glb.LoggedInUserUserName, belritecUsername);

                var userAuth = new UserAuthentication
                {
                    ApiOperations = apiOperations,
                    DomainName = glb.LoggedInUserDomainName,
                    S3TempCredentials = apiOperations.GetTwelveHourTempCredentials("firms/" + glb.LoggedInUserDomainName + "/Recovery/", glb.LoggedInUserUserName).s3TempCredentials,
                    PortalRemainingKB = apiOperations.GetFirmStorageInfo().RemainingKB,
                    BucketName = apiOperations.GetS3BucketName(),
                    AccountNumber = accountNumber
                };
                userAuth.BucketName = userAuth.BucketName.Replace("\"", "");
                return userAuth;
            }
            return null;
        }
    }
}

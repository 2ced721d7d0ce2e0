/*
 * Holds the session state for the secure file portal, such as the firm account, login status,
 * selected client name and ERO credentials, and drives which docked panel the main form shows.
 * ConnectCheckFirmAndLogin must run first, because it sets the firm and login flags. ConnectSet
 * and ConnectSetRefresh return early while either flag is false. Once both are set, they ask the
 * server for the client's portal name and then either rebuild the main screen with its tabs or
 * show the not-found panel. Every API call is preceded by ApiOperations.SetBaseApiCall, which
 * supplies the base URL, account, user name and preparer to the calls that follow. The Show
 * methods reset the dock panel, show a new DockContent as a document and keep a reference to it.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data.OleDb;
using System.Security.Cryptography;
using System.Configuration;
using CalneLix;
using ApiServices;
using ApiServices.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    public class Connect
    {
        public string ClientPortalName { get; set; }
        public string CurrentClientPortalName { get; set; }
        public string AccountNumber { get; set; }
        public string EROPassWord { get; set; }
        public string EROAccountNumber { get; set; }
        /// <summary>The tax program's import folder, as the host passes it with the tree's client folder.</summary>
        public string DataImportPath { get; set; }
        public string BaseApiUrl { get; set; }
        /// <summary>
        /// Set true only in LoginSFPCheck, after the token validates and the test call connects.
        /// LoginSFPCheck and ShowSFPLoginPage both clear it before doing anything else.
        /// </summary>
        public bool bPortalLoginStatus { get; set; }
        /// <summary>
        /// Written only by DoesFirmHaveSFPAccount, from the firm lookup result.
        /// </summary>
        public bool bFirmHasSFPAccount { get; set; }
        /// <summary>
        /// Holds the raw firm lookup result whenever that result is not "False". It is passed to
        /// the LoginPage constructor.
        /// </summary>
        public string DomainName { get; set; }
        /// <summary>The session's S3 access key; the host (017) sets it before it asks for S3 credentials.</summary>
        public string AccessKey { get; set; }
        /// <summary>The portal user id of the selected client.</summary>
        public string unique_userid => ApplicationState.frmLanraFen?.oApiGlobals?.SelectedUserID.ToString() ?? "";
        public bool bIsWCand1040 { get; set; } = false;  // set by the caller to say this is a window of opportunity 1040.
        public string sSSNWC { get; set; } = "";  // holds the SSN of the returns we need to send to SFP.
        #region Forms
        /// <summary>
        /// Each Show method fills its matching property after it builds the panel, so other code
        /// can reach and close the panel.
        /// </summary>
        public SFPSignUp SfpSignUp { get; set; }
        public FrmLanraFen MainForm { get; set; }
        public SelectClientMessage SelectClientMessage { get; set; }
        public SFPCreateClient SFPCreateClient { get; set; }
        public SFPClientNotFound SFPClientNotFound { get; set; }
        public SFPSelectClient SFPSelectClient { get; set; }

        public SFPEditClient SFPEditClient { get; set; }
        public SFPSendNewFilesEmail SFPSendNewFilesEmail { get; set; }
        public LoginPage LoginPage { get; set; }
        #endregion
        public string DDMLoginsXML = string.Empty;
        /// <summary>
        /// Passed to every SetBaseApiCall and LoginPage in this class. Nothing here assigns it, so
        /// it stays empty unless a caller sets it.
        /// </summary>
        public string loggedInPreparer = string.Empty;
        #region Ctor
        /// <summary>
        /// Leaves MainForm null. Every method that reads MainForm.Handle needs it assigned first,
        /// for example by ConnectCheckFirmAndLogin.
        /// </summary>
        public Connect() { }
        public Connect(FrmLanraFen mainform)
        {
            MainForm = mainform;
        }

        /// <summary>
        /// Both the form and ApplicationState.frmLanraFen are set before the checks, because
        /// LoginSFPCheck writes the validated globals through ApplicationState.frmLanraFen.
        /// </summary>
        public bool ConnectCheckFirmAndLogin(FrmLanraFen mainform, string accountnumber, string clientportalname)
        {
            try
            {
                MainForm = mainform;
                ApplicationState.frmLanraFen = mainform;
                AccountNumber = accountnumber;
                ClientPortalName = clientportalname;

                // redraw the panel
                MainForm.ResetDockPanel(false);

                string sStatus = "";
                // Sets bFirmHasSFPAccount and DomainName as side effects. ConnectSet reads the
                // first, and the login page receives the second.
                bool bFirm = DoesFirmHaveSFPAccount(accountnumber, ref sStatus);
                // login to SFP server
                bPortalLoginStatus = LoginSFPCheck();

                // Runs after the login check, so the form gets the base URL once the session state
                // has been settled.
                ApplicationState.frmLanraFen.BaseApiUrl = ApplicationState.BaseApiUrl;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            // Returns true on every path, including after the catch has shown an error.
            return true; // ok
        }
        /// <summary>
        /// Records the client, account, import path, folder and ERO values first. Only when the
        /// firm has an account and the login succeeded does it go on to the server lookup. Every
        /// optional argument defaults to an empty string, so a caller that passes only the first
        /// three skips the ERO and folder updates.
        /// </summary>
        public bool ConnectSet(string clientportalname, FrmLanraFen mainform, string accountnumber, string DdmTreeSelectedClientFolder = "", string DdmTreeSelectedClientFolderPath = "", string DdmTreeSelectedPath = "",
            bool bsswcand1040 = false, string sssnwc = "", string eroaccountnumber = "", string EROPW = "", string dataImportPath = "")
        {
            try
            {
                ClientPortalName = clientportalname;
                CurrentClientPortalName = ClientPortalName;
                // Kept before the checks below: the sign-in opens this client again without its account, folders or credentials.
                if (!string.IsNullOrEmpty(dataImportPath)) DataImportPath = dataImportPath;
                AccountNumber = accountnumber;
                // ERO credentials for the IRS pin authentication
                if (DdmTreeSelectedClientFolder.Trim() != "" && DdmTreeSelectedClientFolderPath.Trim() != "")
                {
                    EROAccountNumber = eroaccountnumber;
                    EROPassWord = EROPW;
                }

                bIsWCand1040 = bsswcand1040;
                sSSNWC = sssnwc;

                // This test does not trim. A whitespace-only folder is still stored, even though
                // it did not pass the ERO check above, and the folder path is stored with it even
                // when empty.
                if (DdmTreeSelectedClientFolder != "")
                {
                    ApplicationState.DdmTreeSelectedClientFolder = DdmTreeSelectedClientFolder;
                    ApplicationState.DdmTreeSelectedClientFolderPath = DdmTreeSelectedClientFolderPath;
                }
                if (DdmTreeSelectedPath != "")
                {
                    ApplicationState.DDMTreeSelectedPath = DdmTreeSelectedPath;
                }

                // Both flags start false and are set only by ConnectCheckFirmAndLogin, so this
                // method does nothing more until that has run. A skipped call still returns true; false
                // comes only from the catch.
                if (bFirmHasSFPAccount == false) return true; // don't have one and no, fine, get out
                if (bPortalLoginStatus == false) return true;   // we are not logged in, not going to the SFP server will not continue

                // Assigned only after the flag checks, so a skipped call leaves the earlier form
                // in place.
                MainForm = mainform;
                ApplicationState.frmLanraFen = mainform;

                // The match is a case-insensitive test of the whole name, so only the client
                // already shown returns here without any server lookup.
                if (MainForm.GetClientName().ToLower() == clientportalname.ToLower())
                {
                    return true; // client already looked up and on
                }

                // oApiGlobals and its token are non-null here because bPortalLoginStatus is true
                // only after ValidateToken returned globals.
                ApiOperations.SetBaseApiCall(MainForm.Handle, ApplicationState.BaseApiUrl, AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, loggedInPreparer);

                // the firm id is used to detect the changed file folder for a given org
                int firmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;

                // A null or empty result means the server has no matching client. Otherwise the
                // server's name replaces the one passed in, and the panels and tabs below use it.
                string sNewClientPortalName = ApiOperations.FindSFPClientPortalName(firmID, clientportalname);
                if (!string.IsNullOrEmpty(sNewClientPortalName))
                {
                    clientportalname = sNewClientPortalName;
                    ClientPortalName = clientportalname;
                    CurrentClientPortalName = ClientPortalName;

                    // redraw the panel
                    MainForm.ResetDockPanel(false);

                    MainForm.TurnOffLoginPanel(true);

                    SFPClientNotFound = null; // kill sfpclientnotfound
                    // Rebuilds the main screen before the files, signatures and notification steps
                    // fill it for the found client.
                    BuildSFPScreen();

                    if (MainForm != null)
                    {
                        ApplicationState.frmLanraFen.BaseApiUrl = ApplicationState.BaseApiUrl;

                        // Its UserID is passed to FireNotifications once the files and signatures
                        // tabs have loaded for the same name.
                        CheckForUserModel checkforusermodel = ApplicationState.frmLanraFen.FindSelectedClient(clientportalname, "");

                        ApplicationState.frmLanraFen.ProcessFilesTab(clientportalname, "");
                        ApplicationState.frmLanraFen.ProcessSignaturesTab(clientportalname);
                        ApplicationState.frmLanraFen.FireNotifications(checkforusermodel.UserID.ToString()); // check for Messages and Ways To Sign

                    }
                }
                else
                {
                    // Either reuses the existing not-found panel or builds a new one, depending on
                    // whether SFPClientNotFound is still set.
                    ShowSFPClientNotFound();
                }
                return true; // ok
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                // This is the only path that returns false.
                return false;
            }
        }
        /// <summary>
        /// Runs the same lookup as ConnectSet, but without the check for a client already shown, so
        /// the current client is always fetched and redrawn again. The folder, ERO and import
        /// values are left untouched. AccountNumber is updated only after both flags pass.
        /// </summary>
        public bool ConnectSetRefresh(string clientportalname, FrmLanraFen mainform, string accountnumber)
        {
            try
            {

                ClientPortalName = clientportalname;
                CurrentClientPortalName = ClientPortalName;

                if (bFirmHasSFPAccount == false) return true;
                if (bPortalLoginStatus == false) return true;   // we are not logged in, not going to the SFP server will not continue

                AccountNumber = accountnumber;

                MainForm = mainform;
                ApplicationState.frmLanraFen = mainform;

                ApiOperations.SetBaseApiCall(MainForm.Handle, ApplicationState.BaseApiUrl, AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, loggedInPreparer);

                // the firm id is used to detect the changed file folder for a given org
                int firmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;

                string sNewClientPortalName = ApiOperations.FindSFPClientPortalName(firmID, clientportalname);
                if (!string.IsNullOrEmpty(sNewClientPortalName))
                {
                    clientportalname = sNewClientPortalName;
                    ClientPortalName = clientportalname;
                    CurrentClientPortalName = ClientPortalName;

                    // redraw the panel
                    MainForm.ResetDockPanel(false);

                    MainForm.TurnOffLoginPanel(true);

                    SFPClientNotFound = null; // kill sfpclientnotfound
                    BuildSFPScreen();

                    if (MainForm != null)
                    {
                        ApplicationState.frmLanraFen.BaseApiUrl = ApplicationState.BaseApiUrl;
                        CheckForUserModel checkforusermodel = ApplicationState.frmLanraFen.FindSelectedClient(clientportalname, "");

                        ApplicationState.frmLanraFen.ProcessFilesTab(clientportalname, "");

                        ApplicationState.frmLanraFen.ProcessSignaturesTab(clientportalname);
                        ApplicationState.frmLanraFen.FireNotifications(checkforusermodel.UserID.ToString()); // check for Messages and Ways To Sign

                    }
                }
                else
                {
                    ShowSFPClientNotFound();
                }

                return true; // ok
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return false;
            }
        }
        #endregion
        #region Builders

        /// <summary>
        /// Also reached through ShowSFPFrmLanraFen.
        /// </summary>
        private void BuildSFPScreen()
        {
            MainForm.LoadBehind(); // this effectively builds the main screen
        }
        #endregion
        #region Login

        /// <summary>
        /// Reads ApplicationState.BaseApiUrl on every call, so a later change to that value is
        /// picked up by the next request.
        /// </summary>
        public string GetBaseApiUrl()
        {
            string sBaseUrl = ApplicationState.BaseApiUrl;

            return sBaseUrl;
        }
        /// <summary>
        /// The parameter hides the property of the same name. The call passes an empty user name
        /// because it can run before any token exists. Exactly "False" clears DomainName and the
        /// flag and returns false. Any other result, null included, is stored as DomainName and
        /// sets the flag. For example, "False" leaves DomainName as "" and returns false. The raw
        /// result also goes back through sStatus.
        /// </summary>
        public bool DoesFirmHaveSFPAccount(string AccountNumber, ref string sStatus) // true:  false; in sStatus set domain
        {
            ApiOperations.SetBaseApiCall(MainForm.Handle, GetBaseApiUrl(), AccountNumber, "", loggedInPreparer); // token not needed or set for call
            string _sStatus = ApiOperations.FindSFPFirm(AccountNumber);

            sStatus = _sStatus;
            if (_sStatus == "False")
            {
                DomainName = "";
                bFirmHasSFPAccount = false;
                return false;
            }
            else
            {
                DomainName = sStatus;
                bFirmHasSFPAccount = true;
                return true;
            }
        }
        public bool LoginSFPCheck()
        {
            try
            {

                string sStatus = "";
                DoesFirmHaveSFPAccount(AccountNumber, ref sStatus);  // just for the domainname - needed below
                bPortalLoginStatus = false; // assume not logged in

                // This page is built without being shown. Its only use is to validate a stored
                // token, with the fresh domain from the lookup above.
                LoginPage loginpg = new LoginPage(AccountNumber, GetBaseApiUrl(), MainForm.Handle, loggedInPreparer, sStatus);
                // Requires ApplicationState.frmLanraFen to be set already. A null result means no
                // valid token.
                ApplicationState.frmLanraFen.oApiGlobals = loginpg.ValidateToken();


                if (ApplicationState.frmLanraFen.oApiGlobals != null)
                {
                    ApiOperations.SetBaseApiCall(MainForm.Handle, ApplicationState.BaseApiUrl, AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, loggedInPreparer);

                    // A live test call. The exact result "notconnected" returns false with
                    // bPortalLoginStatus still false, and in that case the form's own flag is not
                    // touched.
                    string sValidToken = ApiOperations.ValidateConnection("myportaltest");
                    if (sValidToken == "notconnected")
                    {
                        return false;
                    }
                    bPortalLoginStatus = true; // success! - is signed in
                    return true;
                }
                else if (MainForm != null)
                {
                    // Only the no-token case copies the false status onto the form.
                    MainForm.bPortalLoginStatus = false;
                }
                return false;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                // An exception shows its message and returns false, leaving bPortalLoginStatus at
                // the false set above.
                return false;
            }
        }

        /// <summary>
        /// The only difference bDontValidateScodes makes is the extra constructor argument passed
        /// to LoginPage. The page is shown into MainForm.DockPanel1, as in
        /// ShowSFPSelectClientMessage; the other panels use ApplicationState.DockPanel1.
        /// </summary>
        public void ShowSFPLoginPage(bool bDontValidateScodes = false, string message = "")
        {

            LoginPage loginpg = null;

            // redraw the panel
            MainForm.ResetDockPanel(false);

            MainForm.TurnOffLoginPanel(false);

            if (bDontValidateScodes)
            {
                loginpg = new LoginPage(AccountNumber, GetBaseApiUrl(), MainForm.Handle, loggedInPreparer, DomainName, bDontValidateScodes);

            }
            else
            {
                loginpg = new LoginPage(AccountNumber, GetBaseApiUrl(), MainForm.Handle, loggedInPreparer, DomainName);
            }

            loginpg.HideCaptionPin = true;
            loginpg.CloseButtonVisible = false;
            loginpg.HideMaxRestorePin = false;
            loginpg.HideMinRestorePin = false;
            loginpg.HideRestorePin = false;

            LoginPage = loginpg; // close it from outside - very useful

            loginpg.Show(MainForm.DockPanel1, DockState.Document);
            // Pane is read only after Show, because the content gets its pane when it is placed in
            // the dock panel.
            loginpg.Pane.Anchor = AnchorStyles.Right;
            loginpg.Pane.BorderStyle = BorderStyle.FixedSingle;
            if (message != "")
            {
                loginpg.SetMessageLabel(message);
            }

            // Showing the login page ends the signed-in state and blanks the client name on the
            // form.
            bPortalLoginStatus = false; // assume not logged in
            MainForm.SetClientName("");
        }

        /// <summary>
        /// Returns the API's answer unchanged. It does not call SetBaseApiCall, so it uses whatever
        /// settings the last call left in place.
        /// </summary>
        public bool DoesUserNameExist(string username)
        {
            bool bExists = false;
            bExists = ApiOperations.DoesUsernameExist(username);

            if (bExists)
            {
                bExists = true;
            }
            return bExists;
        }

        /// <summary>
        /// Null or empty parts become empty. Each part is trimmed and all spaces are removed, then
        /// the parts are joined, "&amp;" is stripped and the result is cut to 20 characters. For
        /// example, "Ab Cd" and "Ef &amp; Gh" give "AbCd" plus "Ef&amp;Gh", then "AbCdEfGh". A
        /// 25-character result keeps its first 20.
        /// </summary>
        public static string FormUserName(string First, string Last) // made static so it can be used anywhere can now be controlled in one place  for the name assignment
        {
            string sFirst = (string.IsNullOrEmpty(First) ? "" : First);
            string sLast = (string.IsNullOrEmpty(Last) ? "" : Last);
            string sUserName = sFirst.Trim().Replace(" ", "") + sLast.Trim().Replace(" ", "");

            //api doesnt like for the "  & " to be in there..so we replace it with nothing.
            sUserName = sUserName.Replace("&", "");
            // max 20 character count on userID attribute, anything more than 20 we will chop off 
            if (sUserName.Length > 20) sUserName = sUserName.Substring(0, 20);



            return sUserName;
        }

        /// <summary>
        /// Sends a create request built with the firm id and the given details. The main screen is
        /// then rebuilt, and the client selected, whatever status comes back. Exceptions are not
        /// shown to the user; they come back in the model as Failed with the message in ErrorText.
        /// </summary>
        public CreateClientPortalModel CreatePortal(
          string ClientPortalName, string FirstEntityName, string LastName, string LastFour, string Email, string PortalUserName,
          string EncryptedID, ApiOperations.EmailLinkType emailSend, bool IsConnectUser = false)
        {
            CreateClientPortalModel createclientportalmodel = new CreateClientPortalModel();

            try
            {
                bool bCreate = true;

                int firmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;

                ApiOperations.SetBaseApiCall(MainForm.Handle, ApplicationState.BaseApiUrl, AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, loggedInPreparer); 

                CreateClientPortalModel createModel = new CreateClientPortalModel(firmID, ClientPortalName, FirstEntityName, LastName, LastFour, Email, PortalUserName, EncryptedID, (int)emailSend, IsConnectUser);
                createclientportalmodel = ApiOperations.CreateSFPClientPortalName(createModel);

                // Messages appear only when ErrorText is non-empty. A Success status that still
                // has error text shows nothing. Duplicates shows the server text as it is, and any
                // other status adds a prefix.
                if (!string.IsNullOrEmpty(createclientportalmodel.ErrorText))
                {
                    if (createclientportalmodel.CreateStatus == ClientCreateStatus.Success)
                    {
                    }
                    else if (createclientportalmodel.CreateStatus == ClientCreateStatus.Duplicates) // dup portalname
                    {
                        MessageBox.Show(createclientportalmodel.ErrorText, "Client Create", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        MessageBox.Show("Error occured when creating client: " + createclientportalmodel.ErrorText, "Client Create", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                ShowSFPFrmLanraFen();

                // The lookup uses the name the server returned, while the tabs below use the
                // ClientPortalName parameter, which hides the property.
                CheckForUserModel checkforusermodel = ApplicationState.frmLanraFen.FindSelectedClient(createclientportalmodel.ClientPortalName, "");

                if (checkforusermodel != null)
                {
                    // Stores the selection in the globals that unique_userid reads.
                    ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName = checkforusermodel.ClientPortalName;
                    ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID = checkforusermodel.UserID;
                }

                if (ApplicationState.frmLanraFen != null)
                {
                    ApplicationState.frmLanraFen.BaseApiUrl = ApplicationState.BaseApiUrl;

                    ApplicationState.frmLanraFen.ProcessFilesTab(ClientPortalName, "");

                    ApplicationState.frmLanraFen.ProcessSignaturesTab(ClientPortalName);
                }
                return createclientportalmodel;
            }
            catch (Exception ex)
            {
                // The model may already hold server data when the exception occurs; only its
                // status and error text are overwritten.
                createclientportalmodel.CreateStatus = ClientCreateStatus.Failed;
                createclientportalmodel.ErrorText = "Create client error:" + ex.Message;
                return createclientportalmodel;

            }
        }
        #endregion

        #region  LanraFen forms
        public void ShowSFPFrmLanraFen()
        {
            BuildSFPScreen();
        }

        /// <summary>
        /// The panel is shown into ApplicationState.DockPanel1 and its reference is kept in
        /// SfpSignUp after it is shown.
        /// </summary>
        public void ShowSFPSignUp()
        {
            MainForm.ResetDockPanel(false);

            SFPSignUp sfpsignup = new SFPSignUp();
            sfpsignup.CloseButtonVisible = false;
            sfpsignup.HideCaptionPin = true;
            sfpsignup.HideMaxRestorePin = false;
            sfpsignup.HideMinRestorePin = false;
            sfpsignup.HideRestorePin = false;
            sfpsignup.Text = "Secure File Pro";
            sfpsignup.HideCaption = false;
            MainForm.TurnOffLoginPanel(false);
            sfpsignup.Show(ApplicationState.DockPanel1, DockState.Document);
            sfpsignup.Pane.Anchor = AnchorStyles.Right;
            sfpsignup.Pane.BorderStyle = BorderStyle.FixedSingle;

            SfpSignUp = sfpsignup; // close it from outside - very useful
            MainForm.SetClientName("");
        }
        /// <summary>
        /// An existing panel is shown again as it is, without resetting the dock panel or toggling
        /// the buttons. A new one is built only when the field is null, which is why ConnectSet
        /// clears it after a successful lookup, or when a dock panel reset has disposed it.
        /// </summary>
        public void ShowSFPClientNotFound()
        {
            if (SFPClientNotFound == null || SFPClientNotFound.IsDisposed)
            {
                SFPClientNotFound = new SFPClientNotFound();
                MainForm.TurnOffLoginPanel(true);
                MainForm.TurnOffChangeButton(false);

            }
            else
            {
                MainForm.SetClientName("");
                SFPClientNotFound.Show(ApplicationState.DockPanel1, DockState.Document);
                return;
            }

            // redraw the panel
            MainForm.ResetDockPanel(false);

            SFPClientNotFound.HideCaptionPin = true;
            SFPClientNotFound.CloseButtonVisible = false;
            SFPClientNotFound.HideMaxRestorePin = false;
            SFPClientNotFound.HideMinRestorePin = false;
            SFPClientNotFound.HideRestorePin = false;
            SFPClientNotFound.Text = "Secure File Pro";
            SFPClientNotFound.HideCaption = false;

            SFPClientNotFound.Show(ApplicationState.DockPanel1, DockState.Document);


            SFPClientNotFound.Pane.Anchor = AnchorStyles.Right;
            SFPClientNotFound.Pane.BorderStyle = BorderStyle.FixedSingle;
            MainForm.SetClientName("");
        }



        /// <summary>
        /// The panel is shown before the client list is fetched, so a null list leaves it open but
        /// empty. The API call needs the token that was set during login.
        /// </summary>
        public void ShowSFPSelectClient(bool bFromClient = false)
        {
            MainForm.ResetDockPanel(false);

            SFPSelectClient sfpSelectClient = new SFPSelectClient(ClientPortalName, bFromClient);
            sfpSelectClient.HideCaptionPin = true;
            sfpSelectClient.CloseButtonVisible = false;
            sfpSelectClient.HideMaxRestorePin = false;
            sfpSelectClient.HideMinRestorePin = false;
            sfpSelectClient.HideRestorePin = false;
            sfpSelectClient.Text = "Secure File Pro";
            sfpSelectClient.HideCaption = false;

            MainForm.TurnOffLoginPanel(true);
            MainForm.TurnOffChangeButton(false);

            sfpSelectClient.Show(ApplicationState.DockPanel1, DockState.Document);

            sfpSelectClient.Pane.Anchor = AnchorStyles.Right;
            sfpSelectClient.Pane.BorderStyle = BorderStyle.FixedSingle;
            SFPSelectClient = sfpSelectClient;
            ApiOperations.SetBaseApiCall(MainForm.Handle, ApplicationState.BaseApiUrl, AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, loggedInPreparer);

            List<S3FolderListModel> GetPortalsList = ApiOperations.GetClientList();

            if (GetPortalsList != null)
            {
                sfpSelectClient.LoadClientList(GetPortalsList, "");
            }
            MainForm.SetClientName("");
        }

        /// <summary>
        /// Unlike the select, create and sign-up panels, this one does not clear the client name on
        /// the form.
        /// </summary>
        public void ShowSFPEditClient(bool bFromClient = false)
        {
            MainForm.ResetDockPanel(false);

            SFPEditClient sfpEditClient = new SFPEditClient(ClientPortalName, bFromClient);
            sfpEditClient.HideCaptionPin = true;
            sfpEditClient.CloseButtonVisible = false;
            sfpEditClient.HideMaxRestorePin = false;
            sfpEditClient.HideMinRestorePin = false;
            sfpEditClient.HideRestorePin = false;
            sfpEditClient.Text = "Secure File Pro";
            sfpEditClient.HideCaption = false;
            MainForm.TurnOffLoginPanel(true);
            MainForm.TurnOffChangeButton(false);
            sfpEditClient.Show(ApplicationState.DockPanel1, DockState.Document);
            sfpEditClient.Pane.Anchor = AnchorStyles.Right;
            sfpEditClient.Pane.BorderStyle = BorderStyle.FixedSingle;
            SFPEditClient = sfpEditClient;
        }

        /// <summary>
        /// Like the edit panel, this leaves the form's client name as it is.
        /// </summary>
        public void ShowSFPSendNewFilesEmail(bool bFromClient = false)
        {
            MainForm.ResetDockPanel(false);

            SFPSendNewFilesEmail sfpSendNewFilesEmail = new SFPSendNewFilesEmail(ClientPortalName, bFromClient);
            sfpSendNewFilesEmail.HideCaptionPin = true;
            sfpSendNewFilesEmail.CloseButtonVisible = false;
            sfpSendNewFilesEmail.HideMaxRestorePin = false;
            sfpSendNewFilesEmail.HideMinRestorePin = false;
            sfpSendNewFilesEmail.HideRestorePin = false;
            sfpSendNewFilesEmail.Text = "Secure File Pro";
            sfpSendNewFilesEmail.HideCaption = false;
            MainForm.TurnOffLoginPanel(true);
            MainForm.TurnOffChangeButton(false);
            sfpSendNewFilesEmail.Show(ApplicationState.DockPanel1, DockState.Document);
            sfpSendNewFilesEmail.Pane.Anchor = AnchorStyles.Right;
            sfpSendNewFilesEmail.Pane.BorderStyle = BorderStyle.FixedSingle;
            SFPSendNewFilesEmail = sfpSendNewFilesEmail;


        }

        /// <summary>
        /// The panel is built with the current ClientPortalName.
        /// </summary>
        public void ShowSFPCreateClient()
        {
            MainForm.ResetDockPanel(false);

            SFPCreateClient sfpCreateClient = new SFPCreateClient(ClientPortalName);
            sfpCreateClient.HideCaptionPin = true;
            sfpCreateClient.CloseButtonVisible = false;
            sfpCreateClient.HideMaxRestorePin = false;
            sfpCreateClient.HideMinRestorePin = false;
            sfpCreateClient.HideRestorePin = false;
            sfpCreateClient.Text = "Secure File Pro";
            sfpCreateClient.HideCaption = false;
            MainForm.TurnOffLoginPanel(true);
            MainForm.TurnOffChangeButton(false);
            sfpCreateClient.Show(ApplicationState.DockPanel1, DockState.Document);
            sfpCreateClient.Pane.Anchor = AnchorStyles.Right;
            sfpCreateClient.Pane.BorderStyle = BorderStyle.FixedSingle;

            SFPCreateClient = sfpCreateClient; // close it from outside - very useful

            MainForm.SetClientName("");
        }

        public void ShowSFPSelectClientMessage() // this tells the CPA there is a selectclient to be made to get to a SFP client

        {
            // The not-found panel reference is dropped before the login check, so it is cleared
            // even when the method returns early.
            SFPClientNotFound = null; // get rid of clientnotfoundDockContent - as this was called from a clientsearch requiest which redirects to selectclient
            // Nothing is shown while the login status is false.
            if (bPortalLoginStatus == false) return; // not logged in


            //Hopefully the ClientPortalName is not null.. we will need it for the next screen.

            MainForm.ResetDockPanel(false);

            SelectClientMessage selectClientMessage = new SelectClientMessage();
            selectClientMessage.HideCaptionPin = true;
            selectClientMessage.CloseButtonVisible = false;
            selectClientMessage.HideMaxRestorePin = false;
            selectClientMessage.HideMinRestorePin = false;
            selectClientMessage.HideRestorePin = false;
            selectClientMessage.Text = "Secure File Pro";
            selectClientMessage.HideCaption = false;
            MainForm.TurnOffLoginPanel(true);
            MainForm.TurnOffChangeButton(false);

            selectClientMessage.Show(MainForm.DockPanel1, DockState.Document);
            // When no pane was assigned, the method returns before it stores the reference or
            // clears the client name.
            if (selectClientMessage.Pane == null) return;

            selectClientMessage.Pane.Anchor = AnchorStyles.Right;
            selectClientMessage.Pane.BorderStyle = BorderStyle.FixedSingle;

            SelectClientMessage = selectClientMessage;
            MainForm.SetClientName("");

        }

        #endregion
        #region generic methods and system wide variables


        /// <summary>
        /// The result is upper-cased. It keeps everything up to the key plus three characters: a
        /// two-character folder suffix and the backslash. With the key at index 12, the first 23
        /// characters are returned.
        /// </summary>
        public string CurrentAppPath()
        {
            try
            {
                var currentPath = AppDomain.CurrentDomain.BaseDirectory.ToUpper();
                var searchKey = "BELRITEC";

                if (currentPath.Contains(searchKey))
                    return currentPath.Substring(0, currentPath.IndexOf(searchKey) + 11); //add 11 for the length of the versioned folder name and the backslash
                else
                {
                    // The fallback is returned as written, without the upper-casing applied to a
                    // found path.
                    return "c:\\BELRITEC17\\";
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception that carries only the original
                // message.
                throw new Exception("CurrentAppPath() exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads the per-user settings file. There is no catch, so a missing section group, section
        /// or setting reaches the caller as an exception.
        /// </summary>
        public bool DragAndDrop()
        {
            ClientSettingsSection theSection = null;
            Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal);
            ConfigurationSectionGroup appSettings = config.GetSectionGroup("userSettings");
            theSection = (ClientSettingsSection)appSettings.Sections.Get("CyveVan.My.MySettings");
            SettingElement setting = theSection.Settings.Get("TurnDragDropOn");
            string sDDEnabled = setting.Value.ValueXml.InnerText;
            // Only the exact text "True" enables the feature. Any other stored text, including
            // "true", returns false.
            if (sDDEnabled == "True")
            {
                return true;
            }
            return false;

        }
        #endregion

    }
}

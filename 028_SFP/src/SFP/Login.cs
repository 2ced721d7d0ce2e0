/*
 * Gets a signed-in session before any portal work. Execute returns at once when Globals already
 * holds a session, then tries a saved token, and only after that shows the dialog. The token path
 * and the dialog's sign-in path both end in SignedIn, which stores the session and user name and
 * then loads the firm's portal data. The dialog reports its outcome through _exit, which starts as
 * UserCancelled, so closing the window without a choice counts as a cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using SFP.classes;

namespace SFP
{
    /// <summary>
    /// Signs the preparer in to the firm's SecureFilePro portal. A token saved by an earlier sign-in
    /// of this preparer and account is used first; otherwise the dialog asks for the login. On
    /// success Globals.apiGlobals, UserName and CurrentPortalData (storage, S3 access and the
    /// client list) are filled.
    /// </summary>
    public class Login : Form
    {
        public ExitCode _exit = ExitCode.UserCancelled;

        private Label lblPrompt;
        private Label lblUser;
        private Label lblPassword;
        private Label lblMessage;
        private TextBox txtUser;
        private TextBox txtPassword;
        private Button btnOK;
        private Button btnCancel;

        public Login()
        {
            InitializeComponent();
            DDMPreparer saved = Globals.Instance.DDMPreparers.LookupDDMPreparer(Globals.Instance.Preparer, Globals.Instance.AcctNum);
            // Prefills the login saved for this preparer and account, or the current user name
            // when none is saved.
            txtUser.Text = saved?.login ?? Globals.Instance.UserName;
        }

        /// <summary>
        /// Returns Success at once when this run is already signed in, so every web call can ask
        /// for it.
        /// </summary>
        public static ExitCode Execute()
        {
            if (Globals.Instance.apiGlobals != null)
                return ExitCode.Success;

            GlobalsLite apiGlobals = ApiOperations.ValidateUserToken(Globals.Instance.Preparer, Globals.Instance.AcctNum.ToString(), Globals.Instance.ApiUrl, IntPtr.Zero);
            // A null result means there is no usable token, so the dialog is shown; a non-null one
            // signs in without asking.
            if (apiGlobals != null)
                return SignedIn(apiGlobals);

            using (Login login = new Login())
            {
                // The button handlers set _exit before closing, and that value is returned; the
                // dialog's DialogResult is not used.
                login.ShowDialog();
                return login._exit;
            }
        }

        private static ExitCode SignedIn(GlobalsLite apiGlobals)
        {
            // The session is stored before the portal data loads, so Execute's early check passes
            // even if loading then throws.
            Globals.Instance.apiGlobals = apiGlobals;
            Globals.Instance.UserName = apiGlobals.LoggedInUserUserName;
            LoadPortalData(apiGlobals);
            return ExitCode.Success;
        }

        /// <summary>
        /// Storage sizes are kept in KB, the unit Client compares file sizes in.
        /// </summary>
        private static void LoadPortalData(GlobalsLite apiGlobals)
        {
            Globals gl = Globals.Instance;
            CurrentPortalData portal = CurrentPortalData.Instance;
            ApiOperations.SetBaseApiCall(IntPtr.Zero, gl.ApiUrl, gl.AcctNum.ToString(), gl.UserName, gl.Preparer);

            MVCWEBAPI.Models.FirmModel firm = ApiOperations.GetFirm(apiGlobals.LoggedInUserDomainName);
            FirmStorage storage = new ApiOperations(gl.ApiUrl, gl.AcctNum.ToString(), gl.UserName, gl.Preparer).GetFirmStorageInfo();
            // This is the S3 prefix for the firm's clients: domain "acme" gives
            // "firms/acme/Users/Clients/". Temporary credentials are requested for it, and it is
            // saved as S3ClientPath.
            string clientRoot = "firms/" + apiGlobals.LoggedInUserDomainName + "/Users/Clients/";
            S3TempCredentialsModel credentials = ApiOperations.GetTempCredentials(clientRoot, gl.UserName);
            // A null from any of the three calls stops the method before CurrentPortalData is
            // changed. btnOK_Click catches this exception, while Execute lets it reach its caller.
            if (firm == null || storage == null || credentials == null)
                throw new Exception("The portal settings of this firm could not be read.");

            portal.DomainName = apiGlobals.LoggedInUserDomainName;
            portal.StorageLocation = firm.StorageLocation ?? string.Empty;
            // The total is stored as text in MB, while used, remaining and maximum file size stay
            // as KB values.
            portal.PortalTotalSize = (storage.TotalKB / 1024).ToString() + " Mb";
            portal.PortalUsed = storage.UsedKB;
            portal.PortalRemaining = storage.RemainingKB;
            portal.MaxFileSize = storage.MaxFileSizeKB;
            portal.S3Bucket = credentials.s3bucket;
            portal.S3TempCredentials = credentials.s3TempCredentials;
            portal.S3ClientPath = clientRoot;
            portal.FromPreparerFolder = "\\Documents from Preparer";

            // The client list is filled only after the storage and S3 fields above are set.
            Utility.CallGetPortalClients();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            lblMessage.Text = string.Empty;
            try
            {
                // Only the user name is trimmed; the password is sent exactly as typed.
                switch (PortalXML.Instance.Authentication(txtUser.Text.Trim(), txtPassword.Text))
                {
                    case AuthenCode.Authenticated:
                        Globals.Instance.Password = txtPassword.Text;
                        // After authentication succeeds, the token is validated again to get the
                        // session that SignedIn stores.
                        GlobalsLite apiGlobals = ApiOperations.ValidateUserToken(Globals.Instance.Preparer, Globals.Instance.AcctNum.ToString(), Globals.Instance.ApiUrl, IntPtr.Zero);
                        _exit = SignedIn(apiGlobals);
                        Close();
                        break;
                    // A bad account or wrong credentials keeps the dialog open for another try.
                    // Only success, an unavailable service or an exception closes it.
                    case AuthenCode.BadAccount:
                        lblMessage.Text = "Please use a valid preparer login for account " + Globals.Instance.AcctNum.ToString() + ".";
                        break;
                    case AuthenCode.WebServiceUnavailable:
                        _exit = ExitCode.WebServiceUnavailable;
                        PortalError.Execute("Unable to connect to SecureFilePro at this time.", _exit);
                        Close();
                        break;
                    default:
                        lblMessage.Text = "The user name or password is not correct.";
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any failure, including the exception from LoadPortalData, is logged, shown with
                // the WebServiceUnavailable code, and ends the dialog with that code.
                Logger.Instance.Log("Login failed: " + ex.Message);
                _exit = ExitCode.WebServiceUnavailable;
                PortalError.Execute(ex.Message, _exit);
                Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            _exit = ExitCode.UserCancelled;
            Close();
        }

        private void InitializeComponent()
        {
            this.lblPrompt = new Label();
            this.lblUser = new Label();
            this.lblPassword = new Label();
            this.lblMessage = new Label();
            this.txtUser = new TextBox();
            this.txtPassword = new TextBox();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblPrompt.Location = new Point(12, 9);
            this.lblPrompt.Size = new Size(300, 20);
            this.lblPrompt.Text = "Sign in to SecureFilePro (account " + Globals.Instance.AcctNum.ToString() + ")";
            this.lblUser.Location = new Point(12, 40);
            this.lblUser.Size = new Size(80, 20);
            this.lblUser.Text = "User name:";
            this.txtUser.Location = new Point(100, 37);
            this.txtUser.Name = "txtUser";
            this.txtUser.Size = new Size(200, 20);
            this.txtUser.TabIndex = 0;
            this.lblPassword.Location = new Point(12, 68);
            this.lblPassword.Size = new Size(80, 20);
            this.lblPassword.Text = "Password:";
            this.txtPassword.Location = new Point(100, 65);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new Size(200, 20);
            this.txtPassword.TabIndex = 1;
            this.txtPassword.UseSystemPasswordChar = true;
            this.lblMessage.ForeColor = Color.DarkRed;
            this.lblMessage.Location = new Point(12, 94);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new Size(300, 30);
            this.btnOK.Location = new Point(144, 130);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "&Sign In";
            this.btnOK.Click += new EventHandler(btnOK_Click);
            this.btnCancel.Location = new Point(225, 130);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new EventHandler(btnCancel_Click);
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(320, 165);
            this.Controls.AddRange(new Control[] { lblPrompt, lblUser, txtUser, lblPassword, txtPassword, lblMessage, btnOK, btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Login";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "SecureFilePro Login";
            this.ResumeLayout(false);
        }
    }
}

using System;
using System.Drawing;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// The portal sign-in panel for the firm's account. ValidateToken checks the token saved for
    /// this preparer and account; Login signs in with a user name and password. Either way, on
    /// success sResult holds the signed-in user, and FrmLanraFen.BackFromSFPLogin takes over.
    /// Unless bDontValidateScodes is set, a saved token that the server still accepts signs in
    /// when the panel is first shown.
    /// </summary>
    public class LoginPage : DockContent
    {
        private readonly string accountNumber;
        private readonly string baseApiUrl;
        private readonly IntPtr mainHandle;
        private readonly string loggedInPreparer;
        private readonly string domainName;
        private readonly bool bDontValidateScodes;

        /// <summary>The signed-in user name; empty until a sign-in succeeds.</summary>
        public string sResult = "";

        private Label labelTitle, labelFirm, labelUser, labelPassword, labelMessage;
        private TextBox textBoxUser, textBoxPassword;
        private Button buttonLogin;

        public LoginPage(string AccountNumber, string BaseApiUrl, IntPtr MainHandle, string LoggedInPreparer, string DomainName)
            : this(AccountNumber, BaseApiUrl, MainHandle, LoggedInPreparer, DomainName, false)
        {
        }

        public LoginPage(string AccountNumber, string BaseApiUrl, IntPtr MainHandle, string LoggedInPreparer, string DomainName, bool DontValidateScodes)
        {
            InitializeComponent();
            accountNumber = AccountNumber;
            baseApiUrl = BaseApiUrl;
            mainHandle = MainHandle;
            loggedInPreparer = LoggedInPreparer;
            domainName = DomainName;
            bDontValidateScodes = DontValidateScodes;
            labelFirm.Text = "Account " + AccountNumber + (string.IsNullOrEmpty(DomainName) ? "" : "  (" + DomainName + ")");
        }

        /// <summary>The session of the saved token, or null when there is none or the server refuses it.</summary>
        public GlobalsLite ValidateToken()
        {
            GlobalsLite glb = ApiOperations.ValidateUserToken(loggedInPreparer, accountNumber, baseApiUrl, mainHandle);
            if (glb != null)
                sResult = glb.LoggedInUserUserName;
            return glb;
        }

        public void SetMessageLabel(string message)
        {
            labelMessage.Text = message;
        }

        /// <summary>
        /// Signs in. A wrong user or password keeps the panel with the reason; an account with no
        /// portal goes back with an empty sResult, which offers the sign-up page.
        /// </summary>
        public void Login(string userName, string password)
        {
            ApiOperations.SetBaseApiCall(mainHandle, baseApiUrl, accountNumber, userName, loggedInPreparer);
            GlobalsLite glb = ApiOperations.AuthenticateUser(userName, password, out string code);
            if (glb == null)
            {
                switch (code)
                {
                    case "404":
                        sResult = "";
                        ApplicationState.frmLanraFen.BackFromSFPLogin(null);
                        return;
                    case "401":
                        SetMessageLabel("The password is not correct.");
                        return;
                    case "403":
                        SetMessageLabel("Please use a valid preparer login for this firm.");
                        return;
                    default:
                        SetMessageLabel("The portal could not be reached (" + code + ").");
                        return;
                }
            }
            sResult = glb.LoggedInUserUserName;
            ApplicationState.frmLanraFen.BackFromSFPLogin(glb);
        }

        private void buttonLogin_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrWhiteSpace(textBoxUser.Text) || string.IsNullOrEmpty(textBoxPassword.Text))
            {
                SetMessageLabel("Enter your user name and password.");
                return;
            }
            Login(textBoxUser.Text.Trim(), textBoxPassword.Text);
        }

        private void LoginPage_Shown(object sender, EventArgs e)
        {
            if (!bDontValidateScodes && ValidateToken() is GlobalsLite glb)
                ApplicationState.frmLanraFen.BackFromSFPLogin(glb);
        }

        private void InitializeComponent()
        {
            labelTitle = new Label { Text = "Secure File Pro Login", Font = new Font("Microsoft Sans Serif", 14f, FontStyle.Bold), AutoSize = true, Location = new Point(40, 30) };
            labelFirm = new Label { AutoSize = true, Location = new Point(42, 64) };
            labelUser = new Label { Text = "User name", AutoSize = true, Location = new Point(42, 100) };
            textBoxUser = new TextBox { Name = "textBoxUser", Location = new Point(140, 97), Width = 220 };
            labelPassword = new Label { Text = "Password", AutoSize = true, Location = new Point(42, 132) };
            textBoxPassword = new TextBox { Name = "textBoxPassword", Location = new Point(140, 129), Width = 220, UseSystemPasswordChar = true };
            buttonLogin = new Button { Name = "buttonLogin", Text = "&Login", Location = new Point(285, 164), Width = 75 };
            buttonLogin.Click += buttonLogin_Click;
            labelMessage = new Label { Name = "labelMessage", ForeColor = Color.DarkRed, Location = new Point(42, 200), Size = new Size(500, 40) };
            Controls.AddRange(new Control[] { labelTitle, labelFirm, labelUser, textBoxUser, labelPassword, textBoxPassword, buttonLogin, labelMessage });
            AcceptButton = buttonLogin;
            BackColor = SystemColors.ControlLightLight;
            ClientSize = new Size(900, 500);
            Name = "LoginPage";
            Text = "Secure File Pro";
            Shown += LoginPage_Shown;
        }
    }
}

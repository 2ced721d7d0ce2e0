// Stand-in for 029's SFP pane as the host of 030's settings window and 021's Guest Exchange (see the
// .csproj): the members they read through dynamic (Handle, BaseApiUrl, oConnect, oApiGlobals, the client
// data folder settings, sSU70, frmCalneLix, Notify). Sign-in goes through ApiServices.ApiOperations.
using System;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;

namespace SfpPaneHost
{
    public class PaneHost : Form
    {
        public class ConnectState
        {
            public string AccountNumber { get; set; }
            public string loggedInPreparer { get; set; }
        }

        public PaneHost(string baseApiUrl, string accountNumber, string preparer)
        {
            BaseApiUrl = baseApiUrl;
            oConnect = new ConnectState { AccountNumber = accountNumber, loggedInPreparer = preparer };
            Text = "SFP";
        }

        public string BaseApiUrl { get; set; }
        public ConnectState oConnect { get; }
        public GlobalsLite oApiGlobals { get; private set; }
        public LoggedInUserModel LoggedInUser { get; private set; }

        /// <summary>The tax program's client data folder, its DDM folder list and which DDM is open.</summary>
        public string dataPath { get; set; } = "";
        public string DDMFLDRS { get; set; } = "";
        public string SelectedDDM { get; set; } = "ar";
        public string TaxYear { get; set; } = (DateTime.Now.Year - 1).ToString();
        /// <summary>The preparer's tax-program password (sent by the tax program as "su70").</summary>
        public string sSU70 { get; set; } = "";
        public object frmCalneLix { get; set; }
        public string LastNotice { get; private set; }

        /// <summary>Signs in; null when it worked, else the failure code.</summary>
        public string SignIn(string userName, string password)
        {
            ApiOperations.SetBaseApiCall(IntPtr.Zero, BaseApiUrl, oConnect.AccountNumber, "", oConnect.loggedInPreparer);
            oApiGlobals = ApiOperations.AuthenticateUser(userName, password, out string code);
            if (oApiGlobals == null) return code;
            LoggedInUser = new LoggedInUserModel
            {
                UserName = oApiGlobals.LoggedInUserUserName,
                DomainName = oApiGlobals.LoggedInUserDomainName,
                FirmID = oApiGlobals.LoggedInUserFirmID,
                AccountNumber = Convert.ToInt32(oConnect.AccountNumber)
            };
            return null;
        }

        public void Notify(string msg, int duration, object control)
        {
            LastNotice = msg;
        }
    }
}

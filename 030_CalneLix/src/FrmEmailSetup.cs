/*
 * A dockable settings panel for account email options. The constructor builds the controls, fixes
 * the heights of the layout rows and fills the combo boxes. LoadData must be called after that. It
 * reads identity and connection values from the host form through dynamic binding, points
 * ApiOperations at that host and fetches the account settings. It then maps those settings to the
 * screen and loads the local settings, the email notification settings and the default footer
 * text. bIsLoading is raised around both loading sequences and lowered when each one finishes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using ApiServices;
using ApiServices.Models;
using System.Drawing.Imaging;
using FileHelpers;
using MVCWEBAPI.Models;

namespace CalneLix
{
    public partial class FrmEmailSetup : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        /// <summary>
        /// Check and cross-mark images, taken from the project resources each time LoadData runs
        /// and null before the first call.
        /// </summary>
        private Bitmap imageCheck;
        private Bitmap imageXmark;

        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel SFPAccountSetupLayoutPanel;
        private System.Windows.Forms.Panel panelNameLogo;
        private System.Windows.Forms.Label lblTraditionalEmail;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panelFileExpirations;
        private System.Windows.Forms.Label lblClientFilesExpire;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Panel panelProgramOptions;
        private System.Windows.Forms.Label lblConnectEmail;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panelTextControl;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Label lblTextControlHeader;
        private System.Windows.Forms.Button btnSFPTraditional;
        private System.Windows.Forms.Button btnEditEmailFooter;
        private System.Windows.Forms.Button btnLanraFen;
        private System.Windows.Forms.Button btnGuestExchange;
        internal System.Windows.Forms.Panel Panel1;
        private System.Windows.Forms.Label MessageLabel;
        private MSDN.Html.Editor.HtmlEditorControl htmlEditorControl1;
        private System.Windows.Forms.Button bEditHTML;
        private System.Windows.Forms.Button bViewHtml;
        private System.Windows.Forms.Panel panelEmailNotifications;
        private System.Windows.Forms.TextBox txtCustomSentFrom;
        private System.Windows.Forms.Button btnCancelEmailNotifications;
        private System.Windows.Forms.Button btnSaveEmailNitifications;
        private System.Windows.Forms.Label label36;
        private System.Windows.Forms.Label label39;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.CheckBox cbSendEmailOnUploadDownload;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Panel panelEmailClientUploadDownloadNote;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.ComboBox cbLowStorageWarning;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.CheckBox chkBoxShowNotificationUpload;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.CheckBox chkBoxNotifyFirsttimeDownload;
        private System.Windows.Forms.Button btnResetDefaultWording;
        private System.Windows.Forms.CheckBox chkBoxUseLogoOnEmail;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.Panel panelFooter;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.ComboBox cbSFPTraditionalEmail;
        private System.Windows.Forms.ComboBox cbLanraFenEmail;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.RadioButton rdoCustomFromEmail;
        private System.Windows.Forms.RadioButton rdoUseDefaultEmail;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Panel panel8;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.CheckBox chkboxSelectPrepOnUpload;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Panel panel9;
        private System.Windows.Forms.RadioButton radioButtonUploadEmailNo;
        private System.Windows.Forms.RadioButton radioButtonUploadEmailYes;
        internal System.Windows.Forms.Button HelpBTN;

        /// <summary>
        /// Designer container for components that need disposing along with the form.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Null until LoadData receives a result from GetAccountSettings, which is why
        /// MapDataToScreen checks it before use.
        /// </summary>
        private AccountSettings oAccountSettings { get; set; }
        private AccountEmailSettingsDefault oAccountEmailSettingsDefault { get; set; }

        /// <summary>
        /// Host form typed as dynamic. This code reads its Handle, BaseApiUrl, oConnect and
        /// oApiGlobals members by name at run time.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        private CalneLix oCalneLix { get; set; }

        /// <summary>
        /// Both arguments are stored without checks. A null host form does not fail here; it fails
        /// later, when LoadData first dereferences it.
        /// </summary>
        public FrmEmailSetup(Object frmLanraFenIn, CalneLix oCalneLixIn)
        {
            InitializeComponent();

            frmLanraFen = frmLanraFenIn;
            
                oCalneLix = oCalneLixIn;

            #region Layout Panels
            // All six rows are switched to Absolute sizing, so the panel ignores the designer's
            // percentages. Rows 0, 1, 2 and 5 get 85, 100, 270 and 80 pixels, 535 in total. Rows 3
            // and 4 are set to zero height, which hides whatever they hold.
            SFPAccountSetupLayoutPanel.RowStyles[1].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[1].Height = 100;
            SFPAccountSetupLayoutPanel.RowStyles[0].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[0].Height = 85;
            SFPAccountSetupLayoutPanel.RowStyles[2].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[2].Height = 270;
            SFPAccountSetupLayoutPanel.RowStyles[5].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[5].Height = 80;
            SFPAccountSetupLayoutPanel.RowStyles[3].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[3].Height = 0;
            SFPAccountSetupLayoutPanel.RowStyles[4].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[4].Height = 0;
            #endregion

            // The flag stays true while the combos are filled and is reset right after LoadCombos
            // returns.
            bIsLoading = true;
            LoadCombos();
            bIsLoading = false;

        }

        /// <summary>
        /// In the code shown, these flags are raised only while the constructor or LoadData is
        /// filling the screen.
        /// </summary>
        private bool bIsLoading = false;
        private bool isExchangeSelected = false;
        /// <summary>
        /// The order of steps matters. The API base call has to be configured before
        /// GetAccountSettings runs, and MapDataToScreen needs the settings that call returns.
        /// </summary>
        public void LoadData()
        {
            // frmLanraFen is typed as object, so these members are looked up at run time. A
            // missing or misspelled member throws a RuntimeBinderException instead of failing the
            // build.
            string AccountNumber = ((dynamic)frmLanraFen).oApiGlobals.LoggedInUserDomainName;
            
            bIsLoading = true;

            imageCheck = Properties.Resources.Check;
            imageXmark = Properties.Resources.Xmarkox;

            // Hands ApiOperations the host window handle, base URL, connection account number,
            // token user name and logged-in preparer before this method makes any request.
            ApiOperations.SetBaseApiCall(((dynamic)frmLanraFen).Handle, ((dynamic)frmLanraFen).BaseApiUrl, ((dynamic)frmLanraFen).oConnect.AccountNumber, ((dynamic)frmLanraFen).oApiGlobals.oUserToken.UserName, ((dynamic)frmLanraFen).oConnect.loggedInPreparer);

            // The account lookup key is the logged-in user's domain name from oApiGlobals, not
            // oConnect.AccountNumber, which goes only to SetBaseApiCall.
            oAccountSettings = ApiOperations.GetAccountSettings(AccountNumber);

            MapDataToScreen();

            ReadLocalSettings("");

            // Load email notification setting
            AccountEmailNotificationSettings oAEStoUse = GetEmailNotificationSettings();

            // Requests the default text under the same header string that EmailTypesHeaders holds
            // at index 4.
            getDefaultText("Email Footer");

            bIsLoading = false;
        }

        /// <summary>
        /// Index 0 is a placeholder entry, so the real email type headers start at index 1. For
        /// example, index 1 is the new-client traditional instructions, index 4 is the footer, and
        /// the last index, 9, is the organizer instructions.
        /// </summary>
        private string[] EmailTypesHeaders = new string[] { "dummyoffsetheader", "New Client Instructions - Traditional",
                        "Existing Client Instructions - Traditional",  "Exchange Client Instructions", "Email Footer",
                        "Organizer Instructions - Traditional","New Client Instructions","Existing Client Instructions",
            "Profile Instructions","Organizer Instructions"};

        /// <summary>
        /// Integer-keyed string maps, one for traditional email and one for connect email. They
        /// start empty when the form is created.
        /// </summary>
        private Dictionary<int, string> dictTraditionalEmail = new Dictionary<int, string>();
        private Dictionary<int, string> dictConnectEmail = new Dictionary<int, string>();

        #region Load And Set Settings to Screen
        /// <summary>
        /// Does nothing when oAccountSettings is null. Otherwise it builds a logo address from the
        /// portal name and logo path.
        /// </summary>
        private void MapDataToScreen()
        {

            if (oAccountSettings != null)
            {
                string logoURL = "";
                // A base URL that contains "localhost:" or the development host name selects plain
                // http and the development subdomain. Any other base URL selects https and the
                // production domain. The result is the scheme, then the portal name, then the
                // host, then LogoPath. No separator is added before LogoPath, so the path must
                // supply its own leading slash. For example, portal name "demo" and path
                // "/logo.png" produce scheme, "demo", host and "/logo.png" joined in that order.
                if (((dynamic)frmLanraFen).BaseApiUrl.Contains("localhost:") || ((dynamic)frmLanraFen).BaseApiUrl.Contains("dev.portalhost"))
                {
                    logoURL = "http://" + oAccountSettings.PortalName + ".dev.portalhost.example"  + oAccountSettings.LogoPath;
                }
                else
                {
                    logoURL = "https://" + oAccountSettings.PortalName + ".portalhost.example"  + oAccountSettings.LogoPath;
                }
            }
        }
        #endregion

    }
}

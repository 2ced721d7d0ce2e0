/*
 * Runs the per-client actions for the selected client in a dockable pane: uploading and
 * downloading profile data, opening questionnaires, showing signature status, and sending a bill
 * request with an amount and memo. Each server action first calls ApiOperations.SetBaseApiCall
 * with values taken from the main form in ApplicationState, and most then read the firm's feature
 * flags before doing anything else. FrmConnectSetData refreshes the status labels by mapping
 * integer codes from the server to text through the two dictionaries, and the upload and download
 * handlers call it after their dialogs finish. The help icons and details buttons hand off to the
 * main form or to other panes held in ApplicationState.
 */
using ApiServices;
using ApiServices.Models;
using MVCWEBAPI.Models;
using LanraFen.Models;
using LanraFen.SupportingForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SignableFormsCommon.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    public partial class FrmConnect : DockContent
    {
        /// <summary>
        /// Payment status text mapped to the integer code kept on the server. FrmConnectSetData and
        /// the bill handler turn a code back into text by scanning the values, so each code must
        /// stay unique.
        /// </summary>
        public Dictionary<string, int> payStatusDict = new Dictionary<string, int>() { { "Not Sent", 0 }, { "Sent", 1 }, { "Paid", 2 }, { "Cancelled", 3 } };
        /// <summary>
        /// Profile status codes. "Verified" (2) replaces the server's FromTS value whenever the
        /// amount record reports DataVerified.
        /// </summary>
        public Dictionary<string, int> profileStatusDict = new Dictionary<string, int>() { { "Not Sent", 0 }, { "Sent", 1 }, { "Verified", 2 },{ "Downloaded", 3 }  };
        /// <summary>
        /// Set to true by FrmConnectSetData once a client with an ID above zero is selected. It is
        /// never reset in this class.
        /// </summary>
        public bool bLoaded = false;
        /// <summary>
        /// Re-entry guard for buttonEpayHistory_Click while it creates the settings pane.
        /// </summary>
        private bool bIamClicking = false;

        public FrmConnect()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Opens the questionnaire list modally. No status refresh follows.
        /// </summary>
        private void buttonShowList_Click(object sender, EventArgs e)
        {
            Form newForm = new FrmQuestionaire();
            newForm.ShowDialog();
        }

        /// <summary>
        /// Upload path: check the Profile feature, ask for the nine-character ID, check that it is
        /// numeric, then let FrmDemoCheck.LoadTaxData do the upload and report a status string.
        /// </summary>
        private void btnGenerateSend_Click(object sender, EventArgs e)
        {
            int nFirmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;
            ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
            // The feature flag is fetched from the server on every click, so a change to the
            // firm's settings applies on the next click.
            bool bProfile = ApiOperations.GetConnectFeatures(nFirmID.ToString()).Profile;
            if (!bProfile)
            {
                MessageBox.Show("Client Profile is disabled in SFP Connect. To enable Client Profile upload/download, click on the Settings icon in the upper right corner of the SecureFilePro pane and then click on the 'Connect Features' tab and check the box for Client Profile.", "Feature disabled", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else
            {
                FrmDemoCheck frmDemoCheck = new FrmDemoCheck();
                string strSSN = "";

                // Repeats until the input box returns exactly nine characters or is cancelled.
                // Only the length is checked here. For example, "12345678" shows the error and
                // asks again, while Cancel leaves the handler.
                while (true)
                {
                    InputBox ib = new InputBox("Confirm SSN", "SSN", "", 9, "OK", "Cancel");
                    var result = ib.ShowDialog();
                    if (result == DialogResult.Cancel)
                        return;
                    strSSN = ib.Value;
                    if (String.IsNullOrEmpty(strSSN) || strSSN.Length != 9)
                    {
                        MessageBox.Show("Enter the full nine digits of the ID number.", "Invalid ID number", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                        break;
                }

                // A value such as "12345678A" passes the length loop but stops here with a
                // warning, and no upload is made.
                if (!strSSN.IsNumeric())
                {
                    MessageBox.Show("You must enter numeric characters only", "SSN", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
                else
                {
                    // The base URL must be set before LoadTaxData runs.
                    frmDemoCheck.BaseApiUrl = ApplicationState.BaseApiUrl;
                    frmDemoCheck.LoadTaxData(strSSN);

                    // An empty status shows no message, but the labels are still refreshed below.
                    if (frmDemoCheck.Status.Trim() != "")
                    {
                        // A status containing "profile data was uploaded" in any case gets a
                        // two-second notification instead of a message box.
                        if (frmDemoCheck.Status.ToLower().Contains("profile data was uploaded"))
                        {
                           ApplicationState.frmLanraFen.Notify("Profile Uploaded",2000);
                        }
                        else
                            MessageBox.Show(frmDemoCheck.Status, "Upload Profile", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

                    }
                    // Refreshes the status labels so the profile status reflects the upload, then
                    // closes the helper form.
                    FrmConnectSetData();
                    frmDemoCheck.Close();


                  
                }

            }
            
        }

 

        /// <summary>
        /// Download path: check the Profile feature, ask for the ID, read the client's
        /// demographics, fall back to a stub record, confirm the prior-year and verification cases,
        /// then show FrmDemoCheck modally.
        /// </summary>
        private void buttonViewImport_Click(object sender, EventArgs e)
        {
            try
            {
                int nFirmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;
                ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                bool bProfile = ApiOperations.GetConnectFeatures(nFirmID.ToString()).Profile;
                if (!bProfile)
                {
                    MessageBox.Show("Client Profile is disabled in SFP Connect. To enable Client Profile upload/download, click on the Settings icon in the upper right corner of the SecureFilePro pane and then click on the 'Connect Features' tab and check the box for Client Profile.", "Feature disabled", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                string strSSN = "";

                while (true)
                {
                    InputBox ib = new InputBox("Confirm SSN", "SSN", "", 9, "OK", "Cancel");
                    var result = ib.ShowDialog();
                    if (result == DialogResult.Cancel)
                        return;
                    strSSN = ib.Value;
                    if (String.IsNullOrEmpty(strSSN) || strSSN.Length != 9)
                    {
                        MessageBox.Show("Enter the full nine digits of the ID number.", "Invalid ID number", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                        break;
                 }

                ReadDemographicsFromTxt rdft = new ReadDemographicsFromTxt();
                // strSSN is passed by ref, so the reader can rewrite it. The check below relies on
                // that rewritten value.
                Demographics demographics = rdft.GetCurrentDemographics(ref strSSN);

                if (strSSN.Contains("not 1040"))
                {
                    // The only button is OK, so the download ends once the warning is
                    // acknowledged.
                    if (MessageBox.Show("Downloads are for 1040 returns only.", "Download Profile", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning) == DialogResult.OK)
                    {
                        return;
                    }
                }
                //if no current year return found, demo will be null. we will still need a stub demo for 1040s
                if (demographics == null)
                {

                    Filer taxpayer = null;
                    Filer spouse = null;
                    List<Dependant> mydependants = null;
                    // Convert.ToDateTime uses the current culture, but "01/01/1900" reads the same
                    // with month-first or day-first order.
                    DateTime birthday = Convert.ToDateTime("01/01/1900");
                    // Stub taxpayer: ID fields of -1, empty names and the entered ID, so that
                    // FrmDemoCheck still has a record to work with.
                    taxpayer = new Filer(-1, -1, -1, "", "", "", "", strSSN, "", "", "", birthday);

                    Demographics demo = new Demographics(taxpayer, spouse, 0, "", "", "", "", false, false, false, 0.00M, 0, 0, "", mydependants);
                    //In order to download prior year data, we need a record to pass to the allowedit form. 
                    demographics = demo; 
                }
                if (demographics != null)
                {
                    //the demographics method will return "not 1040" if the ssn MINOR CODE is not equal to 1040
                    int nHasPY = 0;
                    // Returns the current-year flag and sets nHasPY through ref. Only nHasPY is
                    // tested, and a value of 1 asks whether to go on.
                    int nHasCY = FrmLanraFen.HASPYDATANOCYDATA(ref strSSN, ref nHasPY);
                    if (nHasPY == 1)
                    {
                        if (MessageBox.Show("There is a prior year return, but there is no current year return. Do you want to continue?", "No current year return found", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == DialogResult.No)
                        {
                            return;
                        }
                    }



                    bool bVerified = false;
                    List<DemoCheck> AllTabbedItems = null;
                    // The constructor fills bVerified and AllTabbedItems through ref. A null list
                    // means there is nothing to show, so the handler returns without opening the
                    // dialog.
                    FrmDemoCheck frmDemoCheck = new FrmDemoCheck(demographics, ref bVerified,strSSN,ref AllTabbedItems);
                    if (AllTabbedItems == null)
                    { 
                        return; 
                    
                    }

                    // If the taxpayer has not verified, answering No closes the form that was
                    // already built before returning.
                    if (!bVerified)
                    {
                        if (MessageBox.Show("The taxpayer has not verified their profile data by checking the 'Information is complete' box. Do you want to continue?", "Profile Download", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == DialogResult.No)
                        {
                            frmDemoCheck.Close();
                            return;
                        }
                    }

                    // Modal, so the label refresh runs only after the user closes the form.
                    frmDemoCheck.ShowDialog();
                    FrmConnectSetData();

                }


            }
            catch (Exception ex)
            {
                // Exceptions with an inner exception show both messages. Any other exception is
                // reported as the tax ID not being found.
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    string ex_msg = "The tax ID was not found.  Verify that a return with the ID exists in Belritec Tax.";
                    MessageBox.Show(ex_msg, "Upload Profile", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
            }

        }


        private void FrmConnect_Shown(object sender, EventArgs e)
        {
        }


        /// <summary>
        /// Refreshes the status labels for the selected client. Nothing happens unless
        /// SelectedUserID is above zero. Any exception is caught here, so a failed refresh leaves
        /// the labels as they were at that point.
        /// </summary>
        public void FrmConnectSetData()
        {
            try
            {
                if (ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID>0)
                {
                    this.bLoaded = true;
                    string strUserid = ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString();

                    if (strUserid != null)
                    {
                        int nFirmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;
                        ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                        // Request for the last bill sent to this firm and user. An empty action is
                        // sent.
                        MVCWEBAPI.Models.EpayGetModel epayget = new MVCWEBAPI.Models.EpayGetModel();
                        epayget.action = "";
                        epayget.FirmId = nFirmID;
                        epayget.UserID = Convert.ToInt32(strUserid);
                        MVCWEBAPI.Models.EpayScreenModel epaylast = ApiServices.ApiOperations.GetEpayHistoryLastBillSent(epayget);
                        ApiServices.Models.Amount amount = ApiServices.ApiOperations.GetAmount(strUserid);
                        // Resets the bill inputs on every refresh. Activation later puts the
                        // amount due back into the amount box.
                        textBoxAmount.Text = "0.00";
                        textBoxPayMemo.Text = "";
                        if (amount.DataVerified)
                        {
                            // Server FromTS 1 ("Sent") with DataVerified true becomes 2, so the
                            // label shows "Verified".
                            amount.FromTS = ApplicationState.frmConnect.profileStatusDict.GetValue<string, int>("Verified", 0);
                        }
                        // Reverse lookup by value: FromTS 3 gives "Downloaded". A code missing
                        // from the dictionary makes FirstOrDefault return null.
                        ProfileStatusLBL.Text = profileStatusDict.Where(kvp => kvp.Value == amount.FromTS).Select(kvp => kvp.Key).FirstOrDefault();
                        ChargeStatusLBL.Text = payStatusDict.Where(kvp => kvp.Value == amount.PayStatus).Select(kvp => kvp.Key).FirstOrDefault();
                    }
                    // Signature status comes from the signatures pane's form list. No forms gives
                    // "Not sent". If every signature on every form is committed or belongs to the
                    // preparer, it shows "Signed", and otherwise "Sent". By LINQ's All, a form
                    // with no signatures counts as signed.
                    if (ApplicationState.frmSignatures?.SignableForms != null)
                    {
                        IEnumerable<MVCWEBAPI.Models.SignableFormMetaAPI> formList = ApplicationState.frmSignatures.SignableForms;
                        if (!formList.Any())
                            SignStatusLBL.Text = "Not sent";
                        else if (formList.All(d => d.signableFormMetadata.Signatures.All(s => s.SignatureCommitted || s.IsPreparerSignature)))
                            SignStatusLBL.Text = "Signed";
                        else
                            SignStatusLBL.Text = "Sent";

                    }

                    // Updates the client name shown on the main form.
                    ApplicationState.frmLanraFen.SetClientName(ApplicationState.frmLanraFen.GetClientName());
                }

            }
            catch (Exception ex)
            {

            }

        }

        private void FrmConnect_DockStateChanged(object sender, EventArgs e)
        {
            DockContent dc = sender as DockContent;
            if (dc != null)
            {
                if (dc.DockState == DockState.Document)
                {
                    int n = 0;
                }
            }

        }

        private void FrmConnect_DockChanged(object sender, EventArgs e)
        {
            int n = 0;
        }

        /// <summary>
        /// Runs each time the pane is activated. It fetches the amount record and shows AmountDue
        /// formatted with "C2" in the current culture, for example 125.5 as "$125.50" under en-US.
        /// This overwrites the "0.00" set by FrmConnectSetData.
        /// </summary>
        private void FrmConnect_Activated(object sender, EventArgs e)
        {
            string strUserid = ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString();

            if (strUserid != null)
            {
                ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                ApiServices.Models.Amount amount = ApiServices.ApiOperations.GetAmount(strUserid);
                textBoxAmount.Text = amount.AmountDue.ToString("C2");
            }
        }



        private void label7_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Bill path: check the payment feature, validate the amount, validate the payment account,
        /// then post a history record and the updated amount.
        /// </summary>
        private void SendBTN_Click_1(object sender, EventArgs e)
        {
            int nFirmID = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;
            ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
            bool bPayment = ApiOperations.GetConnectFeatures(nFirmID.ToString()).Epay;
            if (!bPayment)
            {
                MessageBox.Show("Payment is disabled in SFP Connect. To enable Payment, click on the Features icon in the upper right corner of the SecureFilePro pane and check the box for Payment.", "Feature disabled", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (!string.IsNullOrEmpty(textBoxAmount.Text ))
            {
                double dAmount;
                // NumberStyles.Currency accepts the symbol and group separators that C2 formatting
                // adds, so "$1,250.00" parses. Text that fails to parse, or that equals 0 such as
                // "0.00", is rejected.
                if (!double.TryParse(textBoxAmount.Text, NumberStyles.Currency, CultureInfo.CurrentCulture, out dAmount) || dAmount == 0.00)
                {
                    MessageBox.Show("Amount is required to submit Payment request.", "Send Payment", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

            }
            else
            {
                MessageBox.Show("Amount is required to submit Payment request.", "Send Payment", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }


            //Belritec may not be set up with this account number.
            string txtDrAmountDue = "$" + textBoxAmount.Text;
            string strCredentials = ApplicationState.frmLanraFen.oConnect.EROPassWord;
            // Account credentials come from the main form's connection settings. DZ is set to 0
            // before validation.
            ApiServices.Models.Epay epaywrapper = new ApiServices.Models.Epay(nFirmID, ApplicationState.frmLanraFen.oConnect.EROAccountNumber, strCredentials, false, 0);
            epaywrapper.DZ = 0;
            string newvalue = ApiOperations.ValidateEpayAccount(epaywrapper);
            // The validation reply is matched case-insensitively in this order: "none", "invalid",
            // "error validating". Any other reply counts as a valid account and lets the bill
            // proceed.
            if (newvalue.ToLower().Contains("none"))
            {
                var msg = "Account number: " + epaywrapper.AccountNumber +" is not setup with e-Pay." + System.Environment.NewLine + "For more information go to: ";
                System.Windows.Forms.DialogResult d = ActionMessageBox.Show("e-Pay Account", msg, "http://epspayments.net/belritec.html", null);

            }
            else if (newvalue.ToLower().Contains("invalid"))
            {
                var msg = "Account number: " + epaywrapper.AccountNumber + " cannot be validated with e-Pay." + System.Environment.NewLine + "Go to Belritec Tax>Setup>ERO & Account Information and verify that this account number and e-file password are linked to an e-Pay account. " + System.Environment.NewLine + "For more information on setting up an e-Pay account, go to: ";
                System.Windows.Forms.DialogResult d = ActionMessageBox.Show("e-Pay Account - Invalid Account Number/e-File Password", msg, "http://epspayments.net/belritec.html", null);
            }
            else if (newvalue.ToLower().Contains("error validating"))
            {
                var msg = "Account number " + epaywrapper.AccountNumber  + " can not be validated with e-Pay." + System.Environment.NewLine  + "e-Pay validation could not be processed at this time. ";
                System.Windows.Forms.DialogResult d = ActionMessageBox.Show("e-Pay Account - Could not validate account", msg, "http://epspayments.net/belritec.html", null);
            }
            else
            {





                string strUserid = ApplicationState.frmLanraFen.oApiGlobals.SelectedUserID.ToString();

                ApiServices.Models.Amount amount = new ApiServices.Models.Amount()
                {
                    UserID = Convert.ToInt32(strUserid),
                };

                string strValue = textBoxAmount.Text;
                decimal value;
                // Parses the text again as a decimal for the stored amount and history. The result
                // is only written to the console.
                if (decimal.TryParse(strValue, NumberStyles.Currency, CultureInfo.CurrentCulture, out value))
                    Console.WriteLine(value);
                else
                    Console.WriteLine("Unable to parse '{0}'.", strValue);
                // Replaces the record built above with the server's current one, then overwrites
                // the amount due, sets the status to "Sent" (1) and sets the credentials.
                amount = ApiOperations.GetAmount(strUserid);
                amount.AmountDue = value;
                amount.PayStatus = ApplicationState.frmConnect.payStatusDict.GetValue<string, int>("Sent", 0);
                amount.EpayCredentials = epaywrapper.PassWord;

                // History entry: sent now, not yet paid, with the memo from the box, which the
                // designer limits to 50 characters.
                EpayScreenModel epayModel = new EpayScreenModel();

                epayModel.FirmId = nFirmID;
                epayModel.DatePaid = null;
                epayModel.DateSent = DateTime.Now;
                epayModel.AmountValue = value;
                epayModel.UserID = Convert.ToInt32(strUserid);
                epayModel.Names = "";
                epayModel.EPayStatusValue = ApplicationState.frmConnect.payStatusDict.GetValue<string, int>("Sent", 0);
                epayModel.Memo = textBoxPayMemo.Text;

                // History is posted before the amount record.
                EpayScreenModel epayresults = ApiServices.ApiOperations.PostEpayHistory(epayModel);

                var result = ApiServices.ApiOperations.PostAmount(amount, "y");
                // A non-negative result counts as success. The label then shows "Sent", and both
                // inputs are cleared, so the next bill needs a new amount before it passes the
                // check above.
                if (Convert.ToInt32(result) >= 0)
                {
                    ChargeStatusLBL.Text = payStatusDict.Where(kvp => kvp.Value == amount.PayStatus).Select(kvp => kvp.Key).FirstOrDefault();
                    ApplicationState.frmLanraFen.SetClientName(ApplicationState.frmLanraFen.GetClientName());
                    ApplicationState.frmLanraFen.Notify("Bill Request Sent",2000);
                    textBoxPayMemo.Text = "";
                    textBoxAmount.Text = "";

                }
            }
        }

        private void FrmConnect_Load(object sender, EventArgs e)
        {

        }

        private void SignatureDetailsBTN_Click(object sender, EventArgs e)
        {
            // Brings the signatures pane to the front.
            ApplicationState.frmSignatures.Activate();
        }


        /// <summary>
        /// Each help icon shows the main form's overlay for its own section, passing true.
        /// </summary>
        private void ProfileHLP_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.ShowOverlay(FrmLanraFen.HelpOverlay.Profile,true);

        }

        private void QuestionnaireHLP_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.ShowOverlay(FrmLanraFen.HelpOverlay.Questionnaire, true);
        }

        private void SignaturesHLP_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.ShowOverlay(FrmLanraFen.HelpOverlay.Signatures, true);
        }

        private void PaymentHLP_Click(object sender, EventArgs e)
        {
            ApplicationState.frmLanraFen.ShowOverlay(FrmLanraFen.HelpOverlay.Payment, true);
        }


        /// <summary>
        /// Filters keystrokes to digits, one decimal point and control keys. Control characters
        /// skip all three checks, so Backspace always works.
        /// </summary>
        private void textBoxAmount_KeyPress(object sender, KeyPressEventArgs e)
        {

            var textBox = sender as TextBox;
            string content = textBox.Text;
            string objname = textBox.Name;

            // For "12.34", Split gives ["12","34"]. With no point, the array has a single element.
            string[] strCurrency = content.Split('.');        // array of currency value $00.00
            int nCurPos = (sender as TextBoxBase).SelectionStart;    // caret position in textbox  
            if (!Char.IsControl(e.KeyChar)        // allows delete and backspace   
             && !Char.IsDigit(e.KeyChar)        // allows digits only  
             && e.KeyChar != '.')               // check for decimal  
            {
                // Blocks letters, "$", "," and every other character that is not a digit, point or
                // control key.
                e.Handled = true;
            }
            // check for decimal and that we do not already have one  
            if (e.KeyChar == '.'
                && content.IndexOf('.') > -1)
            {
                e.Handled = true;
            }
            // only allow two digits after the decimal  
            if (!Char.IsControl(e.KeyChar)
                && content.IndexOf('.') < nCurPos // caret position is after decimal  
                && strCurrency.Length > 1          // we already have a decimal  
                && strCurrency[1].Length == 2)     // we already have 2 digits after the decimal  
                e.Handled = true;

        }

        private void textBoxPayMemo_MouseHover(object sender, EventArgs e)
        {
            // Shows the full memo for three seconds, since the box is only 149 pixels wide.
            toolTip1.Show(textBoxPayMemo.Text, textBoxPayMemo, 3000);
        }

        private void buttonEpayHistory_Click(object sender, EventArgs e)
        {
            // Processes pending window messages before opening the history.
            System.Windows.Forms.Application.DoEvents();
            // The selected client portal name is passed to whichever path runs below.
            String strCPname = ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName.ToString();

            // An open settings pane is only activated and moved to the history tab. Otherwise it
            // is created through CallCalneLixfromConnect.
            if (ApplicationState.frmLanraFen.frmCalneLix != null)
            {
                ApplicationState.frmLanraFen.frmCalneLix.Activate();
                ApplicationState.frmLanraFen.frmCalneLix.GotoEpayHistoryTab(strCPname);
            } else
            {
                // The guard and the disabled button stop a second click from starting another
                // creation while CallCalneLixfromConnect is running. Both are restored once the
                // call returns.
                if (!bIamClicking)
                {
                    bIamClicking = true;
                    buttonEpayHistory.Enabled = false;
                    ApplicationState.frmLanraFen.CallCalneLixfromConnect(strCPname);
                    buttonEpayHistory.Enabled = true;
                    bIamClicking = false;
                }
            }
        }
    }
}

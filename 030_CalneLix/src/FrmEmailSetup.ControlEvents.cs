/*
 * Handles the email setup form's control events: previewing default email templates, filling the
 * two template-type combo boxes, updating the instructions label, and saving settings when options
 * change. The preview path reads the selected Connect combo key (or the exchange flag), fetches
 * template HTML from the API, disables its links, inserts the editor's custom HTML and opens the
 * result in a browser window. Most check box and radio handlers call SaveSettings directly; the
 * upload-email radios call SaveLocalSettings instead. Several handlers return early while
 * bIsLoading is set, so events raised while the form is being filled do nothing. The combo
 * handlers cast SelectedItem to KeyValuePair<int, string>, which holds for the items LoadCombos
 * binds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Document = MSDN.Html.Editor.Document;
using WeifenLuo.WinFormsUI.Docking;
using WebBrowser = LanraFen.WebBrowser;
namespace CalneLix
{
    public partial class FrmEmailSetup : DockContent
    {

        #region Button events
        /// <summary>
        /// Opens a preview of the default template rather than changing stored wording. The
        /// exchange template wins when isExchangeSelected is set; otherwise the Connect combo key
        /// picks the template. If the key is not 6–9, the body stays empty and no window opens.
        /// </summary>
        private void btnResetDefaultWording_Click(object sender, EventArgs e)
        {
           string sEmailBody = "";
           string sSubjectText = "";
           string sEmailHeader = "";
           string UserName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
           // Configures the API base call with the form handle, base URL, account and user before
           // GetClientEmailText is called.
           ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
           // Unboxing the selected item needs a non-null KeyValuePair<int, string>; a null
           // SelectedItem throws here.
           int iIndex = ((KeyValuePair<int, string>)cbLanraFenEmail.SelectedItem).Key;

           if (isExchangeSelected)
           {
                sEmailHeader = "sendexchangeemail";
                sSubjectText = "You Have files from " + oAccountSettings.FirmName;
                sEmailBody = ApiServices.ApiOperations.GetClientEmailText(sEmailHeader);
                // Clearing the flag makes the exchange preview happen once; the next click falls
                // back to the combo selection.
                isExchangeSelected = false;
           }
           else
           {
               // Keys 6–9 are the Connect ids added in LoadCombos; each maps to one template
               // header and a subject built from the firm name.
               switch (iIndex)
               {
                  case 6:
                    sEmailHeader = "newclient";
                    sSubjectText = "You Have a New Account with " + oAccountSettings.FirmName;
                    sEmailBody = ApiServices.ApiOperations.GetClientEmailText(sEmailHeader);
                    break;

                  case 7:
                    sEmailHeader = "existingclient";
                    sSubjectText = "You Have a New Account with " + oAccountSettings.FirmName;
                    sEmailBody = ApiServices.ApiOperations.GetClientEmailText(sEmailHeader);
                    break;

                  case 8:
                    sEmailHeader = "profileinstructions";
                    sSubjectText = "You Have Profile Data from " + oAccountSettings.FirmName;
                    sEmailBody = ApiServices.ApiOperations.GetClientEmailText(sEmailHeader);
                    break;

                  case 9:
                    sEmailHeader = "sendorganizeremail";
                    sSubjectText = "You Have a New Organizer from " + oAccountSettings.FirmName;
                    sEmailBody = ApiServices.ApiOperations.GetClientEmailText(sEmailHeader);
                    break;
               }
           }

          //Preview email by opening a new browser inside desktop app
          if (!string.IsNullOrEmpty(sEmailBody))
          {
            // Adds onclick='return false' to every anchor opening "<a " so links in the preview
            // cannot navigate. Only that exact lowercase form with a trailing space is matched.
            sEmailBody = sEmailBody.Replace("<a ", "<a onclick='return false' ");
            string customtext = "<embedcustom>";
            // The <embedcustom> placeholder is replaced with the custom instructions currently in
            // the editor, so the preview shows them inside the template.
            sEmailBody = sEmailBody.Replace(customtext, htmlEditorControl1.BodyHtml);
            WebBrowser wb = new WebBrowser(sEmailBody, frmLanraFen, sSubjectText);
            wb.Show();
          }
        }

        /// <summary>
        /// Looks up the header for the traditional combo key (1, 2 or 5) in EmailTypesHeaders and
        /// loads that template into the text control.
        /// </summary>
        private void btnSFPTraditional_Click(object sender, EventArgs e)
        {
            if (bIsLoading)
            { return; }
            int iIndex = ((KeyValuePair<int, string>)cbSFPTraditionalEmail.SelectedItem).Key;
             setTextControl(EmailTypesHeaders[iIndex]);
        }

        /// <summary>
        /// Fills the two combos from fixed id-to-caption pairs. The traditional ids are 1, 2 and 5,
        /// and the Connect ids are 6–9, which the preview and label switches recognise.
        /// </summary>
        private void LoadCombos()
        {
            dictTraditionalEmail.Add(1, "New Client");
            dictTraditionalEmail.Add(2, "Existing Client");
            dictTraditionalEmail.Add(5, "Organizer Instructions");

            dictConnectEmail.Add(6, "New Client");
            dictConnectEmail.Add(7, "Existing Client");
            dictConnectEmail.Add(8, "Profile Instructions");
            dictConnectEmail.Add(9, "Organizer Instructions");

            //Clear any bindings that might exists - to force recalc
            cbSFPTraditionalEmail.DataSource = null;
            cbLanraFenEmail.DataSource = null;

            //Assign values
            cbSFPTraditionalEmail.DataSource = new BindingSource(dictTraditionalEmail, null);
            // Value supplies the shown caption and Key the SelectedValue, which the
            // SelectedIndexChanged handlers convert to an int id.
            cbSFPTraditionalEmail.DisplayMember = "Value";
            cbSFPTraditionalEmail.ValueMember = "Key";

            cbLanraFenEmail.DataSource = new BindingSource(dictConnectEmail, null);
            cbLanraFenEmail.DisplayMember = "Value";
            cbLanraFenEmail.ValueMember = "Key";
        }

        private void btnLanraFen_Click(object sender, EventArgs e)
        {
            if (bIsLoading)
            { return; }

            SetHTMLText();
            
        }

        /// <summary>
        /// Same lookup as the traditional button but keyed by the Connect combo (6–9), loading the
        /// matching template header into the text control.
        /// </summary>
        private void SetHTMLText()
        {
            int iIndex = ((KeyValuePair<int, string>)cbLanraFenEmail.SelectedItem).Key;
            setTextControl(EmailTypesHeaders[iIndex]);
        }
        #endregion

        #region events



        private void cbLowStorageWarning_SelectedIndexChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void lblLowStorageEmailHdr_Click(object sender, EventArgs e)
        {

        }

        private void label22_Click(object sender, EventArgs e)
        {

        }

        private void chkBoxUseLogoOnEmail_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void chkBoxNotifyFirsttimeDownload_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void chkBoxShowNotificationUpload_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void rbEmailToThePreparer_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void rbToThisEmail_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void radioButton1_CheckedChanged(object sender, EventArgs e)
        {
            // Acts only when the default option becomes checked. It saves and locks the custom
            // From box; the custom radio's handler unlocks it again.
            if (rdoUseDefaultEmail.Checked)
            {
                SaveSettings();
                txtCustomSentFrom.Enabled = false;

            }

        }


        private void radioButton2_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void cbSFPTraditionalEmail_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading)
            { return; }

            // Sets the caption from the selected value; a value with no matching case leaves the
            // label text as it was.
            switch (Convert.ToInt32(cbSFPTraditionalEmail.SelectedValue))
            {
                case 6:
                    lblConnectEmail.Text = "Add custom instructions to email for new SecureFilePro™ clients";
                    break;
                case 7:
                    lblConnectEmail.Text = "Add custom instructions to email for existing SecureFilePro™ clients";
                    break;

                case 8:
                    lblConnectEmail.Text = "Add custom instructions to email for Profile data for SecureFilePro™ clients";
                    break;

                case 9:
                    lblConnectEmail.Text = "Add custom instructions to email for Organizers uploaded from Belritec Tax to SecureFilePro™";
                    break;

            }
        }


        private void cbLanraFenEmail_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading)
            { return; }

            // Picks the caption for the Connect selection; for example, "Profile Instructions"
            // (key 8) shows the Profile data caption.
            switch (Convert.ToInt32(cbLanraFenEmail.SelectedValue))
            {
                case 6:
                    lblConnectEmail.Text = "Add custom instructions to email for new SecureFilePro™ clients";
                    break;
                case 7:
                    lblConnectEmail.Text = "Add custom instructions to email for existing SecureFilePro™ clients";
                    break;

                case 8:
                    lblConnectEmail.Text = "Add custom instructions to email for Profile data for SecureFilePro™ clients";
                    break;

                case 9:
                    lblConnectEmail.Text = "Add custom instructions to email for Organizers uploaded from Belritec Tax to SecureFilePro™";
                    break;

            }

        }

        private void txtCustomSentFrom_TextChanged(object sender, EventArgs e)
        {
            return;
        }


        private void rdoCustomFromEmail_CheckedChanged(object sender, EventArgs e)
        {
            // Enables the custom From box and saves at once only if it already holds non-blank
            // text; with an empty box, saving waits for the Leave handler.
            if (rdoCustomFromEmail.Checked)
            {
                txtCustomSentFrom.Enabled = true;
                if (!String.IsNullOrWhiteSpace(txtCustomSentFrom.Text))
                {
                    SaveSettings();
                }
            }
        }

        private void txtCustomSentFrom_Leave(object sender, EventArgs e)
        {
            if (rdoCustomFromEmail.Checked)
            {
                txtCustomSentFrom.Enabled = true;
                // Saves on leaving only when the text is non-blank and Utility.IsValidEmail
                // accepts it; invalid text is not saved here.
                if (!String.IsNullOrWhiteSpace(txtCustomSentFrom.Text) && Utility.IsValidEmail(txtCustomSentFrom.Text))
                {
                    SaveSettings();
                }
            }
        }

        private void txtToThisEmail_Leave(object sender, EventArgs e)
        {


        }

        private void txtCustomSentFrom_Validated(object sender, EventArgs e)
        {
        }

        private void txtCustomSentFrom_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Blank text passes. Non-blank text that fails the format check shows an error, and
            // setting e.Cancel keeps focus in the box until it is fixed or cleared.
            if (!String.IsNullOrWhiteSpace(txtCustomSentFrom.Text))
            {
                if (!Utility.IsValidEmail(txtCustomSentFrom.Text))
                {
                    System.Windows.Forms.MessageBox.Show("Email address is not in a valid format.", "Invalid Email",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                    e.Cancel = true;
                }
            }
        }

        private void txtToThisEmail_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {

        }

        private void label7_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Settings are saved both when the check box loses focus and whenever its checked state
        /// changes.
        /// </summary>
        private void chkboxSelectPrepOnUpload_Leave(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void chkboxSelectPrepOnUpload_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        /// <summary>
        /// These upload-email radios save through SaveLocalSettings rather than SaveSettings.
        /// </summary>
        private void radioButtonUploadEmailYes_CheckedChanged(object sender, EventArgs e)
        {
            SaveLocalSettings();
        }

        private void radioButtonUploadEmailNo_CheckedChanged(object sender, EventArgs e)
        {
            SaveLocalSettings();
        }

        private void HelpBTN_Click(object sender, EventArgs e)
        {
            string sPaths = System.AppDomain.CurrentDomain.BaseDirectory;
            // Upper-cases the base directory, replaces every "DDM" with "Help" and trims trailing
            // whitespace. For example, C:\APP\DDM\ becomes C:\APP\Help\, and the CHM file name is
            // then appended.
            string sDDM = sPaths.ToUpper().Replace("DDM", "Help").TrimEnd();
            string sHelpFilePath = string.Format(@"{0}{1}", sDDM, @"BelritecHlp.CHM");
            // Opens the compiled help file at a fixed topic id through HelpNavigator.TopicId.
            Help.ShowHelp(this, sHelpFilePath, HelpNavigator.TopicId, "11458");

        }
        #endregion

        /// <summary>
        /// When disposing explicitly, releases the designer's components container before the base
        /// class disposes the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}

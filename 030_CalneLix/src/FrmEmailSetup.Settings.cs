/*
 * Manages email settings for FrmEmailSetup. Account-wide notification options are read from the
 * form controls and posted through ApiServices. A separate upload-email switch is stored in a
 * local INI file. Both save methods return at once while bIsLoading is set, so filling the
 * controls during a load does not trigger saves through their change handlers.
 */
using System;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace CalneLix
{
    public partial class FrmEmailSetup : DockContent
    {
        private void SaveSettings(string updateItem = "")
        {
            // Without this guard, setting cbSendEmailOnUploadDownload during a load would fire its
            // CheckedChanged handler and post half-loaded values.
            if (bIsLoading == true) return;

            string Domain = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            // The base API call must be set up before PostAccountEmailNotificationSettings runs.
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            MVCWEBAPI.Models.AccountEmailNotificationSettings oSettings = new MVCWEBAPI.Models.AccountEmailNotificationSettings();
            // UpdateItem always takes the header label text; the updateItem parameter is not read.
            oSettings.UpdateItem = lblTextControlHeader.Text;
            oSettings.DomainName = Domain;
            oSettings.UseLogo = chkBoxUseLogoOnEmail.Checked;
            oSettings.SendNotificationEmails = cbSendEmailOnUploadDownload.Checked;
            oSettings.SendNotificationEmailsToPreparer = chkboxSelectPrepOnUpload.Checked;
            oSettings.OnlyNotifyFirstTimeOnDL= chkBoxNotifyFirsttimeDownload.Checked;
            oSettings.ShowEmailToClientOnUL = chkBoxShowNotificationUpload.Checked;
            // With the default option, CustomFromEmail is sent as an empty string and the text box
            // is disabled. With the custom option, the box is enabled and its text is sent.
            if(rdoUseDefaultEmail.Checked)
            {
                oSettings.CustomFromEmail = "";
                this.txtCustomSentFrom.Enabled = false;
            }
            else
            {
                this.txtCustomSentFrom.Enabled = true;
                oSettings.CustomFromEmail = this.txtCustomSentFrom.Text;
            }

            // Convert.ToInt32 turns a null SelectedValue into 0.
            oSettings.LowStorageWarning = Convert.ToInt32(cbLowStorageWarning.SelectedValue);
            oSettings = ApiServices.ApiOperations.PostAccountEmailNotificationSettings(oSettings);
            // After posting, the text panel is hidden and grid row 3 collapses to zero height.
            // LoadData then refreshes the form from the saved state.
            panelTextControl.Visible = false;
            SFPAccountSetupLayoutPanel.RowStyles[3].Height = 0;
            setThreePanel(true);
            LoadData();
            oCalneLix.Notify("Settings saved", 2000);
        }
        private void SaveLocalSettings(string updateItem = "")    {
            if (bIsLoading == true) return;

            string setingPath = AppDomain.CurrentDomain.BaseDirectory;
            // The base directory is upper-cased, "DDM" is replaced with "CF", and "DMSSetup.ini"
            // is appended. For example, "C:\Apps\DDM\" becomes "C:\APPS\CF\DMSSetup.ini".
            string tempIniFilePath = string.Format("{0}{1}", setingPath.ToUpper().Replace("DDM", "CF").TrimEnd(), "DMSSetup.ini");
            // Convert.ToInt32 on a bool gives 1 for Yes and 0 for No.
            var setValue = Convert.ToInt32(this.radioButtonUploadEmailYes.Checked);
            ObroLin.IniFile.Write("SFPUploadEmailOn", setValue.ToString(), tempIniFilePath, "CyveVan");
            oCalneLix.Notify("Settings saved", 2000);
        }
        private void ReadLocalSettings(string updateItem = "")
        {
            string setingPath = AppDomain.CurrentDomain.BaseDirectory;
            // This path must match the one built in SaveLocalSettings, or reads and writes reach
            // different files.
            string tempIniFilePath = string.Format("{0}{1}", setingPath.ToUpper().Replace("DDM", "CF").TrimEnd(), "DMSSetup.ini");
            var getValue = ObroLin.IniFile.Read("SFPUploadEmailOn", tempIniFilePath, "CyveVan");
            // Only "1" selects Yes. An empty value or any other text selects No. Both buttons are
            // set explicitly each time.
            if (string.IsNullOrEmpty(getValue.ToString()) == false)
            {
                if (getValue == "1") {
                    this.radioButtonUploadEmailYes.Checked = true;
                    this.radioButtonUploadEmailNo.Checked = false;
                } else
                {
                    this.radioButtonUploadEmailYes.Checked = false;
                    this.radioButtonUploadEmailNo.Checked = true;
                }
            }
            else
            {
                this.radioButtonUploadEmailYes.Checked = false;
                this.radioButtonUploadEmailNo.Checked = true;
            }
            
        }

        private void btnSaveEmailNotifications_Click(object sender, EventArgs e)
        {
            SaveSettings(lblTextControlHeader.Text);
        }

        private void btnCancelEmailNotifications_Click(object sender, EventArgs e)
        {
            // Cancel only hides the panel and collapses row 4; nothing is saved.
            panelEmailNotifications.Visible = false;
            SFPAccountSetupLayoutPanel.RowStyles[4].Height = 0;
            setThreePanel(true);
        }

        private void cbSendEmailOnUploadDownload_CheckedChanged(object sender, EventArgs e)
        {
            // Each toggle posts all settings at once.
            SaveSettings("");
        }

        private void Panel1_Paint(object sender, PaintEventArgs e)
        {

        }

        private void lblEmailNotificationAddressHdr_Click(object sender, EventArgs e)
        {

        }

        private void label16_Click(object sender, EventArgs e)
        {

        }

        private void label20_Click(object sender, EventArgs e)
        {

        }

        private void label18_Click(object sender, EventArgs e)
        {

        }
    }
}

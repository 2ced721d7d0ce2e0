/*
 * Loads the logged-in domain's email notification settings from the web API and shows them in this
 * form's controls. The method sets up the shared API call context from frmLanraFen, fetches the
 * settings, and binds the low-storage combo box. If settings were returned, it fills the
 * checkboxes, sender radio buttons and text box. It returns the fetched object, or null, to the
 * caller.
 */
using System;
using System.Windows.Forms;
using MVCWEBAPI.Models;
using ApiServices;
namespace CalneLix
{
    public partial class FrmEmailSetup : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        private AccountEmailNotificationSettings GetEmailNotificationSettings()
        {
            string LoggedInDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            // The handle, base URL, account number, user name and preparer from frmLanraFen are
            // passed before the fetch on the next line.
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            AccountEmailNotificationSettings oAccountEmailNotificationSettings = ApiOperations.GetAccountEmailNotificationSettings(LoggedInDomainName, "");
            // The binding runs before the null check, so the combo box is filled even when no
            // settings come back; it shows each dictionary Key and stores its Value.
            cbLowStorageWarning.DataSource = new BindingSource(Utility.LowStorageWarningDict, null);
            cbLowStorageWarning.DisplayMember = "Key";
            cbLowStorageWarning.ValueMember = "Value";
            
            // On null, every control keeps its current state and null is returned.
            if (oAccountEmailNotificationSettings != null)
            {                 
                chkBoxUseLogoOnEmail.Checked                        = oAccountEmailNotificationSettings.UseLogo;
                cbSendEmailOnUploadDownload.Checked                 = oAccountEmailNotificationSettings.SendNotificationEmails;
                chkBoxNotifyFirsttimeDownload.Checked               = oAccountEmailNotificationSettings.OnlyNotifyFirstTimeOnDL;
                chkBoxShowNotificationUpload.Checked                = oAccountEmailNotificationSettings.ShowEmailToClientOnUL;
                // An empty or whitespace address selects the default sender and disables the text
                // box, without changing the text it already holds.
                if (String.IsNullOrWhiteSpace(oAccountEmailNotificationSettings.CustomFromEmail))
                {
                    rdoUseDefaultEmail.Checked                      = true;
                    rdoCustomFromEmail.Checked                      = false;
                    txtCustomSentFrom.Enabled                       = false;
                }
                else
                {
                    rdoUseDefaultEmail.Checked                      = false;
                    rdoCustomFromEmail.Checked                      = true;
                    txtCustomSentFrom.Enabled                       = true;
                    txtCustomSentFrom.Text                          = oAccountEmailNotificationSettings.CustomFromEmail;
                }

                // SelectedValue is matched against the bound dictionary's values, not the keys
                // shown to the user.
                cbLowStorageWarning.SelectedValue                   = oAccountEmailNotificationSettings.LowStorageWarning;
                chkBoxUseLogoOnEmail.Checked                        = oAccountEmailNotificationSettings.UseLogo;
                cbSendEmailOnUploadDownload.Checked                 = oAccountEmailNotificationSettings.SendNotificationEmails;
                chkboxSelectPrepOnUpload.Checked                    = oAccountEmailNotificationSettings.SendNotificationEmailsToPreparer;
                chkBoxNotifyFirsttimeDownload.Checked               = oAccountEmailNotificationSettings.OnlyNotifyFirstTimeOnDL;
                chkBoxShowNotificationUpload.Checked                = oAccountEmailNotificationSettings.ShowEmailToClientOnUL;
                cbLowStorageWarning.SelectedValue                   = oAccountEmailNotificationSettings.LowStorageWarning;
            }           
            return oAccountEmailNotificationSettings;

        }
    }
}

/*
 * Fetches default email texts from the API and shows them in the HTML editor, and handles the
 * buttons that pick which email section is edited and which panel is shown. getDefaultText stores
 * the API result in oAccountEmailSettingsDefault, and setDefaultText reads from that field. The
 * fetch therefore has to run before setDefaultText, or the editor is filled from whatever the
 * field already holds. setDefaultText maps each header string to one text on that object.
 */
using System;
using System.Windows.Forms;
using MSDN.Html.Editor;
using CalneLix;
using MVCWEBAPI.Models;

namespace CalneLix
{
    public partial class FrmEmailSetup : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        private void getDefaultText(string sHeader)
        {
            string sDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            // Sets up the base call with the main form's handle, URL, account number, user name
            // and preparer before making the settings request.
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            oAccountEmailSettingsDefault  = ApiServices.ApiOperations.GetAccountEmailSettingsDefault(sDomainName, sHeader);
        }
        private void setDefaultText(string sHeader)
        {
            // Clears the body first, so a header that matches no case leaves the editor empty
            // instead of showing the previous section's text.
            htmlEditorControl1.BodyHtml = "";
            // Matches header strings exactly, so "New Client Instructions" and "New Client
            // Instructions - Traditional" load different fields.
            switch (sHeader)
            {
                case "New Client Instructions - Traditional":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.NewClientInstruction;
                    break;

                case "Existing Client Instructions - Traditional":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.ExistingClientInstruction;
                    break;

                case "Email Footer":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.Footer;
                    break;

                case "Organizer Instructions - Traditional":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.Organizer;
                    break;

                case "Exchange Client Instructions":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.ExchangeClientIstructions;
                    break;

                case "New Client Instructions":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.NewClientInstructionConnect;
                    break;

                case "Existing Client Instructions":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.ExistingClientInstructionConnect;
                    break;

                case "Profile Instructions":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.ProfileConnect;
                    break;

                case "Organizer Instructions":
                    htmlEditorControl1.BodyHtml = oAccountEmailSettingsDefault.OrganizerConnect;
                    break;
            }
            htmlEditorControl1.Refresh();
        }
        private void btnEditNewClient_Click(object sender, EventArgs e)
        {
            // Each edit button passes one entry of EmailTypesHeaders, indices 1 to 5, to
            // setTextControl.
            setTextControl(EmailTypesHeaders[1]);
        }

        private void btnEditExistingClient_Click(object sender, EventArgs e)
        {
            setTextControl(EmailTypesHeaders[2]);
        }

        private void btnEditExchangeClient_Click(object sender, EventArgs e)
        {
            setTextControl(EmailTypesHeaders[3]);
            // Only this handler sets the flag, and none of the other handlers here reset it.
            isExchangeSelected = true;
        }

        private void btnEditEmailFooter_Click(object sender, EventArgs e)
        {
            setTextControl(EmailTypesHeaders[4]);
        }

        private void btnEditOrganizerText_Click(object sender, EventArgs e)
        {
            setTextControl(EmailTypesHeaders[5]);
        }

        private void bViewHtml_Click(object sender, EventArgs e)
        {
            // Switches the editor to view mode and gives it focus back from the button.
            htmlEditorControl1.HtmlContentsView();
            htmlEditorControl1.Focus();
        }

        private void bEditHTML_Click(object sender, EventArgs e)
        {
            // Switches the editor back to edit mode and gives it focus.
            htmlEditorControl1.HtmlContentsEdit();
            htmlEditorControl1.Focus();
        }

        private void btnEmailNotificationSettings_Click(object sender, EventArgs e)
        {
            // Hides the text editor panel and collapses its layout row 3 to zero height. Then it
            // shows the notifications panel in row 4 at 360 pixels.
            setThreePanel(false);
            panelTextControl.Visible = false;
            SFPAccountSetupLayoutPanel.RowStyles[3].Height = 0;
            panelEmailNotifications.Visible = true;
            SFPAccountSetupLayoutPanel.RowStyles[4].Height = 360;
        }
    }
}

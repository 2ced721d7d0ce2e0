/*
 * Handles saving and cancelling in the email-setup HTML editor, sets up the panel layout, and
 * opens a help PDF from a link. Save first configures the shared ApiOperations base call from the
 * main form's connection and token. It then builds an AccountEmailSettings request keyed by the
 * logged-in user's domain name and copies the editor's HTML into the one property that matches the
 * header label text. After posting the request it shows a notification. Save and Cancel both end
 * by collapsing layout row 3 and calling setThreePanel(true).
 */
using System;
using System.Diagnostics;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using MVCWEBAPI.Models;
using WeifenLuo.WinFormsUI.Docking;
using ApiServices.Models;

namespace CalneLix
{
    public partial class FrmEmailSetup : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        #region Events
        /// <summary>
        /// The base API call must be set before PostAccountEmailSettings, because the post relies
        /// on that shared state for its URL, account and user.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            // Get the domain name of the logged in user.
            // This will be used to locate the account settings record.
            string sDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

            // Set the Base API call info.
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl,
                frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName,
                frmLanraFen.oConnect.loggedInPreparer);

            // Update the Account Email Settings record.
            AccountEmailSettings xmlParams = new AccountEmailSettings();
            // The header text does two jobs: it is sent as UpdateItem, and it picks the property
            // that receives the HTML. Each case label must match the header text exactly. If the
            // header matches no case, the request is still posted with every content property left
            // unset.
            xmlParams.UpdateItem = lblTextControlHeader.Text;
            xmlParams.DomainName = sDomainName;

            switch(lblTextControlHeader.Text)
            {
                case "New Client Instructions - Traditional":
                    xmlParams.NewClientInstruction = htmlEditorControl1.BodyHtml;
                    break;
                case "Existing Client Instructions - Traditional":
                    xmlParams.ExistingClientInstruction = htmlEditorControl1.BodyHtml;
                    break;
                case "Email Footer":
                    xmlParams.Footer = htmlEditorControl1.BodyHtml;
                    break;
                case "Organizer Instructions - Traditional":
                    xmlParams.Organizer = htmlEditorControl1.BodyHtml;
                    break;
                case "Exchange Client Instructions":
                    xmlParams.ExchangeClientIstructions = htmlEditorControl1.BodyHtml;
                    break;
                case "New Client Instructions":
                    xmlParams.NewClientInstructionConnect = htmlEditorControl1.BodyHtml;
                    break;
                case "Existing Client Instructions":
                    xmlParams.ExistingClientInstructionConnect = htmlEditorControl1.BodyHtml;
                    break;
                case "Profile Instructions":
                    xmlParams.ProfileConnect = htmlEditorControl1.BodyHtml;
                    break;
                case "Organizer Instructions":
                    xmlParams.OrganizerConnect = htmlEditorControl1.BodyHtml;
                    break;
            }


            // The post finishes before the notification line runs, so "Settings saved" appears
            // only after the call returns.
            AccountEmailSettings accountEmailSettings = ApiOperations.PostAccountEmailSettings(xmlParams);

            oCalneLix.Notify("Settings saved", 2000, this);

            panelTextControl.Visible = false;
            // A height of 0 collapses row 3 of the layout table. Row indices are fixed positions,
            // so adding or removing rows shifts which panel each index affects.
            SFPAccountSetupLayoutPanel.RowStyles[3].Height = 0;
            setThreePanel(true);
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            panelTextControl.Visible = false;
            SFPAccountSetupLayoutPanel.RowStyles[3].Height = 0;
            setThreePanel(true);
        }
        #endregion


        #region Methods
        /// <summary>
        /// Shows or hides five panels together. When bSet is true, row 2 is set to 270 and row 5 to
        /// 80. When it is false, both rows are set to 0.
        /// </summary>
        private void setThreePanel(bool bSet)
        {
            panelFileExpirations.Visible = bSet;
            panelProgramOptions.Visible = bSet;
            panelNameLogo.Visible = bSet;
            panelFooter.Visible = bSet;
            panelTextControl.Visible = bSet;
            if (bSet)
            {
                SFPAccountSetupLayoutPanel.RowStyles[2].Height = 270;
                SFPAccountSetupLayoutPanel.RowStyles[5].Height = 80;
            }
            else
            {
                SFPAccountSetupLayoutPanel.RowStyles[2].Height = 0;
                SFPAccountSetupLayoutPanel.RowStyles[5].Height = 0;
            }
        }

        private void llTermsOfUse_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            string sURL = "";
            // An API URL containing a localhost port or the dev host picks the dev portal over
            // plain http. Any other URL picks the production portal over https.
            if (frmLanraFen.BaseApiUrl.Contains("localhost:") ||
                frmLanraFen.BaseApiUrl.Contains("dev.bradator"))
            {
                // The account's portal name becomes the leading host label of the PDF address.
                sURL = "http://" + oAccountSettings.PortalName + ".dev.bradator.example/portal/pdf/Custom%20Email%20Settings%20for%20BradaTor.pdf";

            }
            else
            {
                sURL = "https://" + oAccountSettings.PortalName + ".bradator.example/portal/pdf/Custom%20Email%20Settings%20for%20BradaTor.pdf";

            }
            // Process.Start with a URL string hands the address to the system's default handler.
            System.Diagnostics.Process.Start(sURL);
        }
        #endregion
    }
}

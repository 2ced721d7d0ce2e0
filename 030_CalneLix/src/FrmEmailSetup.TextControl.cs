/*
 * Switches the email setup form to a single HTML editing panel and fills the editor with the
 * account email text that matches the chosen section heading. setTextControl sets up the API call
 * with the logged-in account's details, fetches the email settings for that heading, then loads
 * one property of the result, picked by exact header string.
 */
namespace CalneLix
{
    using System.Windows.Forms;
    using WeifenLuo.WinFormsUI.Docking;
    using MVCWEBAPI;
    using ApiServices;
    using MSDN.Html.Editor;
    using MVCWEBAPI.Models;

    public partial class FrmEmailSetup : DockContent
    {
        #region newcode
        private void setTextControl(string sHeader)
        {
            setThreePanel(false);
            panelTextControl.Visible = true;
            lblTextControlHeader.Text = sHeader;
            // Row 3 of the setup layout gets a fixed height of 380 so the text panel opens at that
            // size.
            this.SFPAccountSetupLayoutPanel.RowStyles[3].Height = 380;
            string loggedinUser = frmLanraFen.oApiGlobals.LoggedInUserDomainName; 
            // Sets up the API call with the main form's handle, URL, account, user and preparer
            // before the settings request below is made.
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle,
                frmLanraFen.BaseApiUrl,
                frmLanraFen.oConnect.AccountNumber,
                frmLanraFen.oApiGlobals.oUserToken.UserName,
                frmLanraFen.oConnect.loggedInPreparer);
            // sHeader goes both to the request and to the switch below.
            MVCWEBAPI.Models.AccountEmailSettings Eset =ApiServices.ApiOperations.GetAccountEmailSettings(loggedinUser, sHeader); 
            // Cleared first so that a header matching no case leaves the editor empty rather than
            // showing the previous section's text.
            htmlEditorControl1.BodyHtml = "";
            // Headers must match exactly. Those ending in "- Traditional" map to the base
            // properties, while the bare names map to the Connect ones; for example, "New Client
            // Instructions" loads NewClientInstructionConnect.
            switch (sHeader)
            {
                case "New Client Instructions - Traditional":
                    htmlEditorControl1.BodyHtml = Eset.NewClientInstruction; 
                    break;
                case "Existing Client Instructions - Traditional":
                    htmlEditorControl1.BodyHtml = Eset.ExistingClientInstruction;
                    break;
                case "Email Footer":
                    htmlEditorControl1.BodyHtml = Eset.Footer;
                    break;
                case "Organizer Instructions - Traditional":
                    htmlEditorControl1.BodyHtml = Eset.Organizer;
                    break;
                case "Exchange Client Instructions":
                    htmlEditorControl1.BodyHtml = Eset.ExchangeClientIstructions;
                    break;
                case "New Client Instructions":
                    htmlEditorControl1.BodyHtml = Eset.NewClientInstructionConnect;
                    break;
                case "Existing Client Instructions":
                    htmlEditorControl1.BodyHtml = Eset.ExistingClientInstructionConnect;
                    break;
                case "Profile Instructions":
                    htmlEditorControl1.BodyHtml = Eset.ProfileConnect;
                    break;
                case "Organizer Instructions":
                    htmlEditorControl1.BodyHtml = Eset.OrganizerConnect;
                    break;
            }
            htmlEditorControl1.Refresh();
        }
        #endregion
    }
}

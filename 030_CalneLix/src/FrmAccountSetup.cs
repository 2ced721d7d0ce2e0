/*
 * Reads the firm record into the Account tab's controls and posts the whole record back whenever
 * the user changes a setting. The constructor fills the combos, and LoadData must then be called
 * to fetch the firm. oFirmModel is the one copy that screen and server share: SaveSettings copies
 * every control into it before each PostFirm, so one change also resends the others. bIsLoading
 * stops saves while code, not the user, is setting controls.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ApiServices;
using MVCWEBAPI.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace CalneLix
{
    /// <summary>
    /// The Account tab: the firm's name, portal address and how the portal shows the firm (name and
    /// logo, logo position), which clients the portal lists first, how long reset links and client
    /// files last, and whether the Send Organizer e-mail is offered. The firm is read with GetFirm and
    /// every change posts it back (PostFirm), as the other settings tabs do.
    /// </summary>
    public partial class FrmAccountSetup : DockContent
    {
        /// <summary>
        /// Members are bound at run time, so a missing member fails only when LoadData or
        /// SaveSettings runs, inside their try blocks.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        private CalneLix oCalneLix { get; set; }
        private FirmModel oFirmModel { get; set; }
        /// <summary>
        /// Needed because setting chkShowOrganizer.Checked in code raises CheckedChanged, which
        /// would post the firm back while it is still being loaded.
        /// </summary>
        private bool bIsLoading = false;

        public FrmAccountSetup(object frmLanraFenIn, CalneLix oCalneLixIn)
        {
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oCalneLix = oCalneLixIn;
            // Fills the combos before any SelectedValue is set, since a value a combo does not
            // list leaves it with no selection.
            LoadCombos();
        }

        public void LoadData()
        {
            try
            {
                string strDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                // Must come before GetFirm so the request goes to this account and user.
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                oFirmModel = ApiOperations.GetFirm(strDomainName);
                bIsLoading = true;
                MapDataToScreen();
                bIsLoading = false;
            }
            catch (Exception ex)
            {
                // Cleared here too, or a failed load would leave every later change unsaved.
                bIsLoading = false;
                MessageBox.Show("Something happened:" + ex.Message);
            }
        }

        private static void Bind(ComboBox combo, IDictionary<string, int> dict)
        {
            // Each item is a KeyValuePair, so the combo shows the Key and SelectedValue is the int
            // Value.
            combo.DataSource = new BindingSource(dict, null);
            combo.DisplayMember = "Key";
            combo.ValueMember = "Value";
        }

        private void LoadCombos()
        {
            bIsLoading = true;
            Bind(cbDisplayNameAndLogo, Utility.DisplayNameAndLogo);
            Bind(cbLogoPosition, Utility.LogoPositionCMB);
            Bind(cbClientView, Utility.ClientViewDict);
            Bind(cbLinkExpiration, Utility.LinkExpirationDict);
            Bind(cbFileExpiration, Utility.FileExpirationDict);
            bIsLoading = false;
        }

        private void MapDataToScreen()
        {
            if (oFirmModel == null)
                return;
            txtFirmName.Text = oFirmModel.FirmName;
            lblPortalName.Text = oFirmModel.DomainName;
            lblAccountNumber.Text = oFirmModel.AcctNum.ToString();
            // ShowNameOnly wins over ShowLogoOnly: with both true the combo gets 1, and with
            // neither it gets 3 (both).
            cbDisplayNameAndLogo.SelectedValue = oFirmModel.ShowNameOnly == true ? 1 : oFirmModel.ShowLogoOnly == true ? 2 : 3;
            // Only "LEFT" maps to 2; any other text, including null, maps to 1 (right).
            cbLogoPosition.SelectedValue = oFirmModel.LogoPosition == Utility.LogoPosition.LEFT.ToString() ? 2 : 1;
            cbClientView.SelectedValue = oFirmModel.ClientViewSelection ?? 0;
            // A null expiry leaves the combo's selection unchanged.
            if (oFirmModel.PasswordResetExpire != null)
                cbLinkExpiration.SelectedValue = oFirmModel.PasswordResetExpire;
            cbFileExpiration.SelectedValue = oFirmModel.ClientFileExpiration ?? 0;
            chkShowOrganizer.Checked = oFirmModel.ShowSendOrganizerEmail == true;
        }

        private void SaveSettings()
        {
            if (bIsLoading || oFirmModel == null)
                return;
            try
            {
                // A combo with no selection (a stored value it does not list) leaves its setting as stored.
                oFirmModel.FirmName = txtFirmName.Text.Trim();
                // When SelectedValue is null, the is-pattern fails and the three flags keep their
                // stored values.
                if (cbDisplayNameAndLogo.SelectedValue is int display)
                {
                    oFirmModel.ShowNameOnly = display == 1;
                    oFirmModel.ShowLogoOnly = display == 2;
                    oFirmModel.ShowBothLogoAndName = display == 3;
                }
                if (cbLogoPosition.SelectedValue is int position)
                    oFirmModel.LogoPosition = (position == 2 ? Utility.LogoPosition.LEFT : Utility.LogoPosition.RIGHT).ToString();
                if (cbClientView.SelectedValue is int view)
                    oFirmModel.ClientViewSelection = view;
                if (cbLinkExpiration.SelectedValue is int hours)
                    oFirmModel.PasswordResetExpire = hours;
                if (cbFileExpiration.SelectedValue is int expiration)
                    oFirmModel.ClientFileExpiration = expiration;
                oFirmModel.ShowSendOrganizerEmail = chkShowOrganizer.Checked;

                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                string strResult = ApiOperations.PostFirm(oFirmModel);
                // oCalneLix may be null, in which case the server's reply is not shown.
                oCalneLix?.Notify(strResult, 2000);
            }
            catch (Exception ex)
            {
                MessageBox.Show("SaveSettings Something happened:" + ex.Message);
            }
        }

        private void Setting_Changed(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void txtFirmName_Leave(object sender, EventArgs e)
        {
            // Compares the trimmed text, so leaving the field with only extra spaces added does
            // not post.
            if (oFirmModel != null && txtFirmName.Text.Trim() != oFirmModel.FirmName)
                SaveSettings();
        }
    }
}

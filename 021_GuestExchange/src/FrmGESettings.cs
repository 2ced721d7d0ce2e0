/*
 * Edits a firm's Guest Exchange file settings, docked as a DockContent panel. The constructor
 * builds the layout and binds the three combo boxes, and LoadData fetches the firm through
 * ApiOperations using the host object's connection values, then fills the controls. After that,
 * every checkbox or combo change calls SaveSettings, which copies all four controls into the same
 * held FirmModel and posts it back. The bIsLoading flag is the shared state that stops
 * programmatic control changes from posting.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ApiServices;
using MVCWEBAPI.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace GuestExchange
{
    public partial class FrmGESettings : DockContent
    {
        #region properties

        /// <summary>
        /// Host object supplying API connection values; being dynamic, its members are resolved
        /// only at run time.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        /// <summary>
        /// Firm record from the last LoadData; SaveSettings edits and posts this same instance, so
        /// LoadData must succeed before any save.
        /// </summary>
        private FirmModel oFirmModel { get; set; }
        private GuestExchange oGuestExchange { get; set; }
        /// <summary>
        /// While true, SaveSettings returns at once, so control events raised by setup code do not
        /// post.
        /// </summary>
        private bool bIsLoading=false;


        #endregion
        #region Enums

        /// <summary>
        /// Numbering starts at 1 so a value indexes EmailTypesHeaders directly, e.g. ExchangeClient
        /// is 3 and picks "Exchange Client Instructions".
        /// </summary>
        enum TextItem { NewClientTraditional = 1, ExistingClientTraditional, ExchangeClient, EmailFooter, ClientOrganizerTextTraditional, NewClientConnect, ExistingClientConnect, ProfileConnect, ClientOrganizerTextConnect }

        /// <summary>
        /// Index 0 is a placeholder that keeps the headers aligned with TextItem.
        /// </summary>
        private string[] EmailTypesHeaders = { "dummyoffsetheader", "New Client Instructions - Traditional", "Existing Client Instructions - Traditional", "Exchange Client Instructions", "Email Footer", "Organizer Instructions - Traditional", "New Client Instructions - Connect", "Existing Client Instructions - Connect", "Profile Instructions - Connect", "Organizer Instructions - Connect" };

        /// <summary>
        /// Its values are used as row indexes into the layout panel's RowStyles.
        /// </summary>
        enum AccountPanel { TopPanel, ThreePanel, TextControl, EmailNotofications, EmailFooter, RequestDomainChange };

        /// <summary>
        /// Row heights in pixels, matched by name to AccountPanel.
        /// </summary>
        enum AccountPanelSize { TopPanel = 125, ThreePanel = 400, TextControl = 360, EmailNotofications = 360, EmailFooter = 150, RequestDomainChange = 275 };


        #endregion Enums

        #region Constructor

        public FrmGESettings(Object frmLanraFenIn, GuestExchange oGuestExchangeIn)
        {
            // Set before setup because binding the combos in LoadCombos can raise
            // SelectedIndexChanged, which calls SaveSettings.
            bIsLoading = true;
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oGuestExchange = oGuestExchangeIn;


            // Set the default row configuration
            this.SFPAccountSetupLayoutPanel.RowStyles[(int)AccountPanel.TopPanel].SizeType = SizeType.Absolute;
            // Row 0 becomes 125 pixels and row 1 becomes 400, replacing the designer's 333 and 20.
            this.SFPAccountSetupLayoutPanel.RowStyles[(int)AccountPanel.TopPanel].Height = (int)AccountPanelSize.TopPanel;
            this.SFPAccountSetupLayoutPanel.RowStyles[(int)AccountPanel.ThreePanel].SizeType = SizeType.Absolute;
            this.SFPAccountSetupLayoutPanel.RowStyles[(int)AccountPanel.ThreePanel].Height = (int)AccountPanelSize.ThreePanel;
            // Load the combo lists
            LoadCombos();
            bIsLoading = false;

        }

        #endregion Constructor
        #region Events
        public void LoadData()
        {
            try
            {


                // frmLanraFen is dynamic, so a missing member fails only at run time, inside
                // this try, and is shown in the message box.
                string strDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);


                // Replaces the held model; any earlier unsaved edits to the old instance are
                // dropped.
                oFirmModel = ApiOperations.GetFirm(strDomainName);
                // Assigning SelectedValue and Checked below fires the change handlers; the flag
                // keeps them from posting the data just read.
                bIsLoading = true;
                MapDataToScreen();
                bIsLoading = false;
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("Something happened:" + ex.Message);
                }

            }
        }
        #endregion
        #region Methods

        private void MapDataToScreen()
        {
            if (oFirmModel != null)
            {
                // A null setting selects the entry for 0 instead of leaving the earlier selection.
                if (oFirmModel.OutgoingFileExpiration == null)
                    cbOutgoingExpireIn.SelectedValue = 0.ToString();
                else
                    cbOutgoingExpireIn.SelectedValue = oFirmModel.OutgoingFileExpiration;

                if (oFirmModel.OutgoingFileDeletion == null)
                    cbOutgoingDeletedIn.SelectedValue = 0.ToString();
                else
                    cbOutgoingDeletedIn.SelectedValue = oFirmModel.OutgoingFileDeletion;

                if (oFirmModel.IncomingFileDeleteOption == null)
                    cbIncomingDeletedIN.SelectedValue = 0.ToString();
                else
                    cbIncomingDeletedIN.SelectedValue = oFirmModel.IncomingFileDeleteOption;

                bool bChecked = false;
                // The nullable flag counts as unchecked when null, so only an explicit true checks
                // the box.
                if (oFirmModel.ShowGuestFileTransfer == null)
                    bChecked = false;
                else
                    bChecked = oFirmModel.ShowGuestFileTransfer == true ? true : false;

                cbShowGEOnLogin.Checked = bChecked;






            }
        }

        private void cbShowGROnLogin_CheckedChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        /// <summary>
        /// Each combo binds to a dictionary through a BindingSource, showing the Value text and
        /// using the int Key as the stored value.
        /// </summary>
        private void LoadCombos()
        {
            // Clearing DataSource first lets DisplayMember and ValueMember be set fresh for the
            // new source.
            cbOutgoingExpireIn.DataSource = null;
            cbOutgoingDeletedIn.DataSource = null;
            cbIncomingDeletedIN.DataSource = null;



            cbOutgoingExpireIn.DataSource = new BindingSource(Utility.GEOutgoingFileExpDict, null);
            cbOutgoingExpireIn.DisplayMember = "Value";
            cbOutgoingExpireIn.ValueMember = "Key";

            cbOutgoingDeletedIn.DataSource = new BindingSource(Utility.GEOutgoingFileDeletionDict, null);
            cbOutgoingDeletedIn.DisplayMember = "Value";
            cbOutgoingDeletedIn.ValueMember = "Key";

            // The incoming combo uses the same deletion dictionary as the outgoing one, so both
            // offer the same choices.
            cbIncomingDeletedIN.DataSource = new BindingSource(Utility.GEOutgoingFileDeletionDict, null);
            cbIncomingDeletedIN.DisplayMember = "Value";
            cbIncomingDeletedIN.ValueMember = "Key";

        }

        /// <summary>
        /// Writes the whole firm model rather than one field, so any control change also saves the
        /// current values of the other three.
        /// </summary>
        private void SaveSettings()
        {
            try
            {
                if (bIsLoading == true)
                {
                    return;
                }

                string strDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

                // Each selected item is a KeyValuePair<int, string> from the bound dictionary;
                // with no selection, the model keeps its current value.
                if (cbOutgoingExpireIn.SelectedItem != null)
                {
                    oFirmModel.OutgoingFileExpiration = ((KeyValuePair<int, string>)cbOutgoingExpireIn.SelectedItem).Key;
                }
                if (cbOutgoingDeletedIn.SelectedItem != null)
                {
                    oFirmModel.OutgoingFileDeletion = ((KeyValuePair<int, string>)cbOutgoingDeletedIn.SelectedItem).Key;
                }
                if (cbIncomingDeletedIN.SelectedItem != null)
                {
                    oFirmModel.IncomingFileDeleteOption = ((KeyValuePair<int, string>)cbIncomingDeletedIN.SelectedItem).Key;
                }


                oFirmModel.ShowGuestFileTransfer = cbShowGEOnLogin.Checked;

                // The base call is set again before posting, so the post uses the connection
                // values frmLanraFen holds now.
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

                string strResult=ApiOperations.PostFirm(oFirmModel);
                
                // Confirmation goes through the owning GuestExchange object; it is reached only if
                // PostFirm did not throw.
                oGuestExchange.Notify("Settings saved", 2000);
            }
            catch (Exception ex)
            {
                // Failures from reading the host, casting or posting all end here and are shown
                // with any inner exception's message.
                if (ex.InnerException != null)
                {
                    MessageBox.Show("SaveSettings Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("SaveSettings Something happened:" + ex.Message);
                }

            }
        }

        /// <summary>
        /// The button is hidden by the designer, but its handler saves the same way the control
        /// events do.
        /// </summary>
        private void btnSaveEmailNitifications_Click(object sender, EventArgs e)
        {
            SaveSettings();
        }


        private void btnCancelEmailNotifications_Click(object sender, EventArgs e)
        {
        }

        private void cbOutgoingExpireIn_SelectedIndexChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void cbOutgoingDeletedIn_SelectedIndexChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }

        private void cbIncomingDeletedIN_SelectedIndexChanged(object sender, EventArgs e)
        {
            SaveSettings();
        }



        #endregion Methods








    }
}

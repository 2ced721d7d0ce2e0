/*
 * Event handlers for the client setup form, which rely on the main form frmLanraFen for its window
 * handle, connection, preparer and API settings. The batch-create button reads clients from text,
 * asks for confirmation in a dialog, and refreshes the client grid on OK. The Excel button hands
 * the client grid to Utility. The notification button builds an epay record from the selected grid
 * row and posts it through ApiOperations.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using CalneLix.Helpers;
using MVCWEBAPI.Models;
using ApiServices;


namespace CalneLix
{
    public partial class FrmClientSetup : DockContent
    {
        #region Global Methods
        private void btnTestBatchClientCreate_Click(object sender, EventArgs e)
        {
            int frmLanraFenHandle = frmLanraFen.Handle.ToInt32();
            ReadClientsFromTxt rcft = new ReadClientsFromTxt();
            // A null list skips the dialog entirely, so nothing is shown or refreshed.
            List<ClientText> ClientTextList = rcft.GetCurrentClients(frmLanraFenHandle, frmLanraFen.sSU70, frmLanraFen.oConnect.loggedInPreparer);
            if (ClientTextList != null)
            {
                using (ClientCreateConfirm dlg = new ClientCreateConfirm(ClientTextList, frmLanraFen))
                {
                    DialogResult r = dlg.ShowDialog();
                    if (r == DialogResult.OK)
                    {
                        string id = dlg.ReturnValue1;
                        string cName = dlg.ReturnValue2;
                        // On OK, the editor is closed, client data is reloaded and the filter is
                        // reapplied, in that order, so the grid shows the new clients under the
                        // current filter.
                        CloseClientEdit();
                        LoadData("client");
                        ApplyFilter();
                        this.Activate();
                    }
                }
            }

        }

        #endregion

        private void btnExcel_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {

            }
            else
            {
                // The grid is exported only when Utility.CheckTableCount returns false for it.
                Utility.LoadExcel(dgvClientList);
            }

        }

        private void buttonSendBillNotification_Click(object sender, EventArgs e)
        {
            string userDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            EpayScreenModel epayScreenModel = new EpayScreenModel();

            // Values come from the row of the current cell: column 4 feeds UserID and column 0
            // feeds the name.
            int SelectedRow = dgvClientList.CurrentCell.RowIndex;
            string recipientEmailAddress = dgvClientList.Rows[SelectedRow].Cells[4].Value.ToString();
            string taxpayerName = dgvClientList.Rows[SelectedRow].Cells[0].Value.ToString();
            int y = frmLanraFen.oApiGlobals.LoggedInUserFirmID;
            // Sets the base API call from the main form's handle, URL, account, user name and
            // preparer before the post below.
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

            epayScreenModel.FirmId = y;
            // The record is sent as pending with no paid date, stamped with the local send time.
            epayScreenModel.DatePaid = null;
            epayScreenModel.DateSent = DateTime.Now;
            epayScreenModel.AmountValue = (decimal)322.45;
            epayScreenModel.UserID = System.Convert.ToInt32(recipientEmailAddress);
            epayScreenModel.Names = taxpayerName;
            epayScreenModel.EPayStatusValue = (int)EpayStatuses.pending;
            EpayScreenModel eShistory = ApiOperations.PostEpayHistory(epayScreenModel);
        }

        private void label16_Click(object sender, EventArgs e)
        {

        }

        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on an explicit dispose, not during
            // finalization.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}

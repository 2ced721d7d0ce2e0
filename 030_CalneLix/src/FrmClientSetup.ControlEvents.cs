/*
 * Drives the client list screen: filtering the grid's backing table, opening and closing the edit
 * panel, keeping generated name fields in step with typing, and sending row actions to the web
 * API. Every action button, and each context menu item through PerformClick, reads the client name
 * from the current row's first cell and funnels into CallWebAPIForClientSetup. That method
 * confirms the client with LoadClientData, checks for an email where one is required, posts
 * editClientModel, and records the outcome in bClientApiSucceeded. btnDeleteClient_Click reads
 * that flag right after the call to decide whether to notify other modules.
 */
using ObroLin.Dialogs;
using System;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Net.Security;
using System.Windows.Forms;
using System.Collections.Generic;
using WeifenLuo.WinFormsUI.Docking;
using MSDN.Html.Editor;

namespace CalneLix
{
    public partial class FrmClientSetup : DockContent
    {
        #region ControlEvents
        /// <summary>
        /// Reset to false at the start of every CallWebAPIForClientSetup and set true only on a
        /// Success status, so every early return (unknown client, missing email, cancelled dialog)
        /// leaves it false; it only means something when read straight after that call.
        /// </summary>
        private bool bClientApiSucceeded;

        /// <summary>
        /// Combines a text search with the Accessed combo into one DataView RowFilter, e.g. text
        /// "smi" and key "True" give "(ClientPortalName LIKE '%smi%' or email LIKE '%smi%') and
        /// (Accessed LIKE '%True%' )", while the key "All" (any case) gives "Accessed IN('True',
        /// 'False')". The cast requires the combo to be bound to KeyValuePair items, as LoadCombos
        /// does.
        /// </summary>
        private void ApplyFilter()
        {
            string sSearch = textBox1.Text.Trim();
            string sAccessed = "";
            string sAccessedKey = ((KeyValuePair<string, string>)cbAccessed.SelectedItem).Key;

            if (sAccessedKey.ToLower() == "all")
            {
                string temp = "'True', 'False'";
                sAccessed = "Accessed IN("+ temp + ")";
            }
            else
            {
                sAccessed = string.Format("Accessed LIKE '%{0}%' ", sAccessedKey);
            }

            // The trimmed search text goes through Utility.CleanSearchString before it is placed
            // inside the quoted LIKE patterns; the same value fills both {0} slots.
            string sFilter = string.Format("ClientPortalName LIKE '%{0}%' or email LIKE '%{0}%'", Utility.CleanSearchString(textBox1.Text.Trim()));
            string sFilterBoth = "(" + sFilter +") and ("+ sAccessed + ")";
            dtClientList.DefaultView.RowFilter = sFilterBoth;

        }

        /// <summary>
        /// Utility.CheckTableCount returning true aborts the handler. If LoadClientData cannot find
        /// the client, the list is reloaded so the stale row disappears; otherwise the other panels
        /// are hidden and layout row 2 is opened to 275 so the edit panels show.
        /// </summary>
        private void btnEditCLient_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {
                return;
            }
            
            int iRow = dgvClientList.CurrentCell.RowIndex;
            string sClientName = dgvClientList.Rows[iRow].Cells[0].Value.ToString();

            if (LoadClientData(sClientName))
            {
                setPanels(false);
                panelEditClient.Visible = true;
                panelLeft.Visible = true;
                panelRight.Visible = true;
                ZALNETECAccountSetupLayoutPanel.RowStyles[2].Height = 275;
                lblClientEditNew.Text = "Edit SFP Client";
            }
            else
            {
                MessageBox.Show("The client '" + sClientName +"' was not found.", "Unknown Client", MessageBoxButtons.OK, MessageBoxIcon.Information);
                LoadData("client");
            }
        }

        private void chkSendActEmail_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void ButtonCancel_Click_1(object sender, EventArgs e)
        {
            CloseClientEdit();
        }

        /// <summary>
        /// Undoes what btnEditCLient_Click opened: hides the edit panels and collapses layout row 2
        /// back to 0 before restoring the default panels.
        /// </summary>
        private void CloseClientEdit()
        {
            panelEditClient.Visible = false;
            panelLeft.Visible = false;
            panelRight.Visible = false;
            ZALNETECAccountSetupLayoutPanel.RowStyles[2].Height = 0;
            setPanelsDefault();
        }

        /// <summary>
        /// First/last name and entity are mutually exclusive: a non-blank first name clears the
        /// entity box. Both generated fields are rebuilt on every key release from whatever the
        /// boxes now hold.
        /// </summary>
        private void FirstTXT_KeyUp_1(object sender, KeyEventArgs e)
        {
            string sFirst = FirstTXT.Text.Trim();
            if (sFirst.Length > 0)
            {
                EntityTXT.Text = "";
            }
            ClientPortalNameTXT.Text = BuildClientPortalName();
            UsernameTXT.Text = BuildClientUserName();
        }

        private void LastTXT_KeyUp_1(object sender, KeyEventArgs e)
        {
            string sLast = LastTXT.Text.Trim();
            if (sLast.Length > 0)
            {
                EntityTXT.Text = "";
            }
            ClientPortalNameTXT.Text = BuildClientPortalName();
            UsernameTXT.Text = BuildClientUserName();
        }

        /// <summary>
        /// A non-blank entity clears both first and last name, the mirror of the name handlers,
        /// then both generated fields are rebuilt.
        /// </summary>
        private void EntityTXT_KeyUp_1(object sender, KeyEventArgs e)
        {
            string sEntity = EntityTXT.Text.Trim();
            if (sEntity.Length > 0)
            {
                FirstTXT.Text = "";
                LastTXT.Text = "";
            }
            ClientPortalNameTXT.Text = BuildClientPortalName();
            UsernameTXT.Text = BuildClientUserName();
        }

        /// <summary>
        /// SSN only feeds the portal name, so the user name is not rebuilt here.
        /// </summary>
        private void SSNTXT_KeyUp_1(object sender, KeyEventArgs e)
        {
            ClientPortalNameTXT.Text = BuildClientPortalName();
        }

        /// <summary>
        /// Files are deleted only after a Yes on the confirmation box; No leaves everything
        /// untouched.
        /// </summary>
        private void btnDeleteFiles_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {
                return;
            }
            
            int iRow = dgvClientList.CurrentCell.RowIndex;
            string sClientName = dgvClientList.Rows[iRow].Cells[0].Value.ToString();

            string sMessage = "Are you sure you want to delete the files for:" + Environment.NewLine + "   " + sClientName + Environment.NewLine + "Deleted files cannot be recovered.";
            DialogResult yesno = MessageBox.Show(sMessage, "Delete files", MessageBoxButtons.YesNo);
            if (yesno == DialogResult.Yes)
            {
                CallWebAPIForClientSetup("deletefiles");
            }
        }

        private void btnResetPassword_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {
                return;
            }
           
            CallWebAPIForClientSetup("resetpw");
        }

        private void btnSendFilesEmail_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {
                return;
            }
            
            CallWebAPIForClientSetup("sendfilesemail");
        }

        private void btnSendOrganizerEmail_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {
                return;
            }
           
            CallWebAPIForClientSetup("sendorganizeremail");
        }
        /// <summary>
        /// Name comes from column 0 and email from column 2 of the current row. LoadClientData must
        /// succeed before anything is posted; if it fails the list is reloaded and no API call is
        /// made.
        /// </summary>
        private void CallWebAPIForClientSetup(string Action)
        {

            bClientApiSucceeded = false;
            int iRow = dgvClientList.CurrentCell.RowIndex;
            string sName = dgvClientList.Rows[iRow].Cells[0].Value.ToString();

            string sEmail = dgvClientList.Rows[iRow].Cells[2].Value.ToString();

            if (!LoadClientData(sName))
            {
                MessageBox.Show("The client '" + sName + "' was not found.", "Unknown Client", MessageBoxButtons.OK, MessageBoxIcon.Information);
                LoadData("client");
                return;
            }
            
            // The three email-driven actions stop with a message when the row's email is empty;
            // every other action, including deleteclient and deletefiles, goes on without one.
            switch (Action)
            {
                case "resetpw" :
                case "sendfilesemail":
                case "sendorganizeremail":
                    if (string.IsNullOrEmpty(sEmail))
                    {
                        string sMessage = "A client email is needed for this action (Edit button) to complete.";
                        string sCaption = "Client email required for this action";
                        MessageBox.Show(sMessage, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    break;
                case "sendbillnotification":
                    break;
                default:
                    break;
            }

            string sMoreWords = "";
            // Only sendfilesemail asks for extra text; cancelling the dialog returns before the
            // post, so nothing is sent and the success flag stays false.
            if (Action == "sendfilesemail")     // get the more words from the Send File Email screen
            {
                using (var modalForm = new SendFilesEmail())
                {
                    var result = modalForm.ShowDialog();
                    if (result == DialogResult.OK)
                    {
                        sMoreWords = modalForm.MoreWords;
                        modalForm.Close();
                    }
                    else
                        return;
                }
            }

                       
            // frmLanraFen is used through dynamic, so these members are bound at run time. A
            // renamed or missing member fails with a RuntimeBinderException only when this line
            // runs.
            string sDomain = ((dynamic)frmLanraFen).oApiGlobals.LoggedInUserDomainName;
            // The API base context is set from the main form's handle, base URL, account number,
            // user name and preparer before each post, so PostClient runs with the current session
            // values.
            ApiServices.ApiOperations.SetBaseApiCall(((dynamic)frmLanraFen).Handle, ((dynamic)frmLanraFen).BaseApiUrl, ((dynamic)frmLanraFen).oConnect.AccountNumber, ((dynamic)frmLanraFen).oApiGlobals.oUserToken.UserName, ((dynamic)frmLanraFen).oConnect.loggedInPreparer);
            ApiServices.ApiOperations.ClientEditStatus status = ApiServices.ApiOperations.PostClient(editClientModel, Action, sMoreWords, "y");

            // Error and Exception both go to showAPIMessage. On Success each action shows its own
            // notification, except "edit", which shows none.
            switch (status)
            {
                case ApiServices.ApiOperations.ClientEditStatus.Success:
                    bClientApiSucceeded = true;
                    switch (Action)
                    {
                        case "edit":
                            break;
                        case "deletefiles":
                            oCalneLix.Notify("Your files have been deleted", 2000, this);
                            break;
                        case "deleteclient":
                            oCalneLix.Notify("The selected client has been deleted", 2000, this);
                            break;
                        case "resetpw":
                            oCalneLix.Notify("Reset Password Email Sent", 2000, this);
                            break;
                        case "sendfilesemail":
                            oCalneLix.Notify("New Files Email Sent", 2000, this);
                            break;
                        case "sendorganizeremail":
                            oCalneLix.Notify("Organizer Email Sent", 2000, this);
                            break;
                    }
                    break;
                case ApiServices.ApiOperations.ClientEditStatus.Error:
                    showAPIMessage(status);
                    break;
                case ApiServices.ApiOperations.ClientEditStatus.Exception:
                    showAPIMessage(status);
                    break;
            }
        }

        /// <summary>
        /// Menu items call PerformClick on the matching button so the row-count check and
        /// confirmations in the button handlers still run.
        /// </summary>
        private void miEditClient_Click(object sender, EventArgs e)
        {
            btnEditCLient.PerformClick();
        }

        private void miSendFilesMenu_Click(object sender, EventArgs e)
        {
            btnSendFilesEmail.PerformClick();
        }

        private void miSendOrgEmail_Click(object sender, EventArgs e)
        {
            btnSendOrganizerEmail.PerformClick();
        }

        private void miResetPassword_Click(object sender, EventArgs e)
        {
            btnResetPassword.PerformClick();
        }

        private void miDeleteFiles_Click(object sender, EventArgs e)
        {
            btnDeleteFiles.PerformClick();
        }

        private void deleteSelectedClientToolStripMenuItem_Click(object sender, EventArgs e)
        {
            btnDeleteClient.PerformClick();
        }

        
        /// <summary>
        /// The list is reloaded after the call whatever its outcome. The trigger to other modules
        /// fires only when bClientApiSucceeded was set, using the name captured before the reload.
        /// </summary>
        private void btnDeleteClient_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvClientList, "Client"))
            {
                return;
            }
            
            int iRow = dgvClientList.CurrentCell.RowIndex;
            string sClientName = dgvClientList.Rows[iRow].Cells[0].Value.ToString();

            string sMessage = "Are you sure you want to delete this client:" + Environment.NewLine + "   " + sClientName + Environment.NewLine + "Deleted clients cannot be recovered.";
            DialogResult yesno = MessageBox.Show(sMessage, "Delete Client", MessageBoxButtons.YesNo);
            if (yesno == DialogResult.Yes)
            {
                CallWebAPIForClientSetup("deleteclient");
                LoadData("client");

                string sDelete = sClientName;
                if (bClientApiSucceeded)
                {
                    ObroLin.DLLTalk.Trigger("calnelix", "deleteclient", sDelete);
                }
            }
        }

        #region combos
        /// <summary>
        /// Fills the lookup dictionaries, then binds cbAccessed with Key as the value that
        /// ApplyFilter reads and Value as the shown text.
        /// </summary>
        private void LoadCombos()
        {
            //load the dictionaries
            dictAccessed.Add("All", "All");
            dictAccessed.Add("True", "True");
            dictAccessed.Add("False", "False");
            dictZALNETECSite.Add("All", "All");
            dictZALNETECSite.Add("Connect", "Connect");
            dictZALNETECSite.Add("Traditional", "Traditional");

            //write dictionary to combo
            bIsLoading = true;
            cbAccessed.DataSource = null;
            cbAccessed.DataSource = new BindingSource(dictAccessed, null);
            cbAccessed.DisplayMember = "Value";
            cbAccessed.ValueMember = "Key";
            bIsLoading = false;
        }

        private void cbAccessed_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Skips filtering while LoadCombos is rebinding the combo.
            if(bIsLoading){ return; }

            ApplyFilter();
        }

        private void cbSFPSite_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Same loading guard as the Accessed combo, then re-runs ApplyFilter.
            if (bIsLoading) { return; }

            ApplyFilter();
        }

        /// <summary>
        /// Accepts control keys, digits and a single '.'; any other key, or a second '.', is
        /// swallowed by setting Handled.
        /// </summary>
        private void SSNTXT_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar) && (e.KeyChar != '.'))
            {
                e.Handled = true;
            }

            // only allow one decimal point
            if (e.KeyChar == '.'
                && (sender as TextBox).Text.IndexOf('.') > -1)
            {
                e.Handled = true;
            }
            // KeyPress fires before the typed character reaches Text, so this rebuild sees the
            // text as it was before the key; SSNTXT_KeyUp_1 rebuilds it again once the character
            // is in place.
            ClientPortalNameTXT.Text = BuildClientPortalName();
        }

        #endregion

        /// <summary>
        /// Column 1 is compared as integers, so "9" sorts before "10" instead of after it as in
        /// string order; int.Parse throws if a cell in that column is empty or not a whole number.
        /// Other columns leave Handled false and keep the grid's default comparison.
        /// </summary>
        private void dgvClientList_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            if (e.Column.Index == 1)
            {
                e.SortResult = int.Parse(e.CellValue1.ToString()).CompareTo(int.Parse(e.CellValue2.ToString()));
                e.Handled = true;
            }
        }

        #endregion

        private void chkBoxConnectUser_CheckedChanged(object sender, EventArgs e)
        {
         
        }
    }
}

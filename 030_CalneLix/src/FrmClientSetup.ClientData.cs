/*
 * Part of the client portal setup form that moves one client record between the API and the form's
 * input controls. LoadClientData either creates an empty EditClientPortalModel or fetches one by
 * portal name, and binds nine controls to it so that edits flow back into the shared
 * editClientModel field as the user types. The two Build methods then derive a username and a
 * portal name from the current text box contents. showAPIMessage turns an
 * ApiOperations.ClientEditStatus result into text and sizing for MessageLabel.
 * ApiOperations.SetBaseApiCall is called before GetClient so the lookup carries the current
 * connection details.
 */
using ApiServices;
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace CalneLix
{
    public partial class FrmClientSetup : DockContent
    {
        /// <summary>
        /// The message height is set per case so that longer texts get a taller label: 100 for an
        /// existing client, 60 for the other errors, and 20 for the edit banner.
        /// </summary>
        private void showAPIMessage(ApiOperations.ClientEditStatus editClientStatus)
        {
            string _Text = "";
            // New, NoClients and any unlisted status leave _Text empty, so the label is blanked.
            switch (editClientStatus)
            {
                case ApiOperations.ClientEditStatus.Edit:
                    _Text = "          Edit Client Portal";
                    MessageLabel.TextAlign = ContentAlignment.MiddleCenter;
                    MessageLabel.Height = 20;
                    break;
                case ApiOperations.ClientEditStatus.New:
                    break;
                case ApiOperations.ClientEditStatus.ExitstingClient:
                    _Text = "Please check the items below:" + Environment.NewLine + "This client already exists or contains invalid characters. Change first name, last name or if a business entity then change Business name, or last 4 of SSN/EIN to change the client portal name. ";
                    MessageLabel.TextAlign = ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 100;
                    break;
                case ApiOperations.ClientEditStatus.UsernameExists:
                    _Text = "Please check the items below:" + Environment.NewLine + "This Username already in use. Please choose another username.";
                    MessageLabel.TextAlign = ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 60;
                    break;
                case ApiOperations.ClientEditStatus.EditClientPortalError:
                    _Text = "The client portal could not be saved. Please try again.";
                    MessageLabel.TextAlign = ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 60;
                    break;
                case ApiOperations.ClientEditStatus.NoClients:
                    break;
                default:
                    break;
            }
            MessageLabel.Text = _Text;
            MessageLabel.Focus();
        }

        /// <summary>
        /// Returns false only when a non-empty portal name finds no client. In that case
        /// editClientModel is left null and the bindings from any earlier load stay in place. A
        /// blank name always yields a fresh, empty model and returns true.
        /// </summary>
        private bool LoadClientData(string clientPortalName)
        {
            bool ClientExists = true;
            string tUserName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

            if (string.IsNullOrEmpty(clientPortalName))
            {
                editClientModel = new ApiServices.Models.EditClientPortalModel();
                if (editClientModel != null)
                {
                    // Bindings are cleared first because WinForms throws if a second binding is
                    // added for the same control property. This lets the form be loaded
                    // repeatedly.
                    ClearDataBindings();
                    // The true argument turns on formatting, and OnPropertyChanged writes each
                    // keystroke straight into the model instead of waiting for validation.
                    FirstTXT.DataBindings.Add("Text", editClientModel, "FirstName", true, DataSourceUpdateMode.OnPropertyChanged);
                    LastTXT.DataBindings.Add("Text", editClientModel, "LastName", true, DataSourceUpdateMode.OnPropertyChanged);
                    EntityTXT.DataBindings.Add("Text", editClientModel, "BusinessEntity", true, DataSourceUpdateMode.OnPropertyChanged);
                    EmailTXT.DataBindings.Add("Text", editClientModel, "Email", true, DataSourceUpdateMode.OnPropertyChanged);
                    UsernameTXT.DataBindings.Add("Text", editClientModel, "UserName", true, DataSourceUpdateMode.OnPropertyChanged);
                    ClientPortalNameTXT.DataBindings.Add("Text", editClientModel, "ClientPortalName", true, DataSourceUpdateMode.OnPropertyChanged);
                    SSNTXT.DataBindings.Add("Text", editClientModel, "TaxPayerID", true, DataSourceUpdateMode.OnPropertyChanged);
                    chkSendActEmail.DataBindings.Add("Checked", editClientModel, "EmailSendNewAccount", true, DataSourceUpdateMode.OnPropertyChanged);
                    chkSendOrganizer.DataBindings.Add("Checked", editClientModel, "EmailSendNewOrganizer", true, DataSourceUpdateMode.OnPropertyChanged);
                }
            }
            else
            {
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl,
                        frmLanraFen.oConnect.AccountNumber,
                        frmLanraFen.oApiGlobals.oUserToken.UserName,
                        frmLanraFen.oConnect.loggedInPreparer);

                editClientModel = ApiServices.ApiOperations.GetClient(clientPortalName);
                if (editClientModel != null)
                {
                    ClearDataBindings();
                    FirstTXT.DataBindings.Add("Text", editClientModel, "FirstName", true, DataSourceUpdateMode.OnPropertyChanged);
                    LastTXT.DataBindings.Add("Text", editClientModel, "LastName", true, DataSourceUpdateMode.OnPropertyChanged);
                    EntityTXT.DataBindings.Add("Text", editClientModel, "BusinessEntity", true, DataSourceUpdateMode.OnPropertyChanged);
                    EmailTXT.DataBindings.Add("Text", editClientModel, "Email", true, DataSourceUpdateMode.OnPropertyChanged);
                    UsernameTXT.DataBindings.Add("Text", editClientModel, "UserName", true, DataSourceUpdateMode.OnPropertyChanged);
                    ClientPortalNameTXT.DataBindings.Add("Text", editClientModel, "ClientPortalName", true, DataSourceUpdateMode.OnPropertyChanged);
                    SSNTXT.DataBindings.Add("Text", editClientModel, "TaxPayerID", true, DataSourceUpdateMode.OnPropertyChanged);
                    chkSendActEmail.DataBindings.Add("Checked", editClientModel, "EmailSendNewAccount", true, DataSourceUpdateMode.OnPropertyChanged);
                    chkSendOrganizer.DataBindings.Add("Checked", editClientModel, "EmailSendNewOrganizer", true, DataSourceUpdateMode.OnPropertyChanged);

                    // A record with no last name is treated as a business. For example, FirstName
                    // "Acme Co" with LastName "" becomes BusinessEntity "Acme Co" with FirstName
                    // "". The text boxes are set directly as well, so they show the moved values
                    // right away.
                    if (string.IsNullOrEmpty(editClientModel.LastName))
                    {
                        editClientModel.BusinessEntity = editClientModel.FirstName;
                        editClientModel.FirstName = "";
                        EntityTXT.Text = editClientModel.BusinessEntity;
                        FirstTXT.Text = "";
                    }
                }
                else
                {
                    ClientExists = false;
                }
            }
            return ClientExists;
        }

        /// <summary>
        /// Every control that LoadClientData binds is listed here. A control added to one method
        /// must be added to the other, or reloading will throw or leave a stale binding.
        /// </summary>
        private void ClearDataBindings()
        {
            FirstTXT.DataBindings.Clear();
            LastTXT.DataBindings.Clear();
            EntityTXT.DataBindings.Clear();
            EmailTXT.DataBindings.Clear();
            UsernameTXT.DataBindings.Clear();
            ClientPortalNameTXT.DataBindings.Clear();
            SSNTXT.DataBindings.Clear();
            chkSendActEmail.DataBindings.Clear();
            chkSendOrganizer.DataBindings.Clear();
        }

        /// <summary>
        /// In edit mode, which is detected by "edit" appearing anywhere in lblClientEditNew's text
        /// regardless of case, the existing username is kept unchanged.
        /// </summary>
        private string BuildClientUserName()
        {
            string newUserName = "";
            if (lblClientEditNew.Text.ToLower().Contains("edit"))
            {
                return UsernameTXT.Text;
            }
            else
            {
                // A business name takes precedence over personal names. Only space characters are
                // removed, so " Acme Co " becomes "AcmeCo".
                if (!string.IsNullOrEmpty(EntityTXT.Text))
                {
                    newUserName = EntityTXT.Text.Trim().Replace(" ", string.Empty);
                }
                else if (!string.IsNullOrEmpty(FirstTXT.Text) && !string.IsNullOrEmpty(LastTXT.Text))
                {
                    // Both names are required. First "Mary Ann" with Last "Lee" gives
                    // "MaryAnnLee". If either name is missing and no entity is given, an empty
                    // string is returned.
                    newUserName = FirstTXT.Text.Trim().Replace(" ", string.Empty) + LastTXT.Text.Trim().Replace(" ", string.Empty);
                }
                return newUserName;
            }
        }

        /// <summary>
        /// The tax ID text is required in both branches and is appended exactly as typed, without
        /// trimming. Without it, or without a usable name, the result is empty.
        /// </summary>
        private string BuildClientPortalName()
        {
            string newPortalName = "";
            string TruncSSN = SSNTXT.Text;
            if (!string.IsNullOrEmpty(EntityTXT.Text) && !string.IsNullOrEmpty(SSNTXT.Text))
            {
                // An entity "Acme Co" with tax ID text "1234" gives "Acme Co (1234)".
                newPortalName = EntityTXT.Text.Trim() + " (" + TruncSSN + ")";
            }
            else if (!string.IsNullOrEmpty(FirstTXT.Text) && !string.IsNullOrEmpty(LastTXT.Text) && !string.IsNullOrEmpty(SSNTXT.Text))
            {

                // Personal names are ordered last name first. Last "Lee", First "Mary" and "1234"
                // give "Lee, Mary (1234)".
                newPortalName = LastTXT.Text.Trim() + ", " + FirstTXT.Text.Trim() + " (" + TruncSSN + ")";
            }
            return newPortalName;
        }

        private void SSNTXT_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
           
        }

        private void StorePortalName(string p1)
        {
            
        }
    }
}

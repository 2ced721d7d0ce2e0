/*
 * Handles the OK button of the client setup form by validating the email, username, name and ID
 * fields, then saving through ApiServices.ApiOperations. Whether lblClientEditNew's text contains
 * "edit" decides the mode: edit mode posts changes for the existing client, and create mode builds
 * a new client portal and registers it locally with Utility.AddClient. Any validation failure
 * shows a message box and returns before an API call is made. The save runs only when
 * editClientModel is set, and a save that reaches the end closes the edit panel and reloads and
 * refilters the client list.
 */
using System;
using System.Windows.Forms;
using FileHelpers;
using WeifenLuo.WinFormsUI.Docking;

namespace CalneLix
{
    public partial class FrmClientSetup : DockContent
    {
        /// <summary>
        /// Validation runs in a fixed order (email, then name and ID, then the save), and each
        /// check returns on failure, so only the first problem found is reported.
        /// </summary>
        private void btnOk_Click_1(object sender, EventArgs e)
        {
            // clientPrefix starts as cFolder and is replaced only when an entity or full person
            // name with an ID is entered; firstName stays empty if neither branch below runs.
            string clientPrefix = cFolder;
            string firstName = "";
            string ssnNumber = "";
            string encryptedSSN = "";
            // The mode test is case-insensitive, so "Edit Client" and "EDIT" both select edit
            // mode; the same test is repeated before the API call.
            if (lblClientEditNew.Text.ToLower().Contains("edit"))
            {
                // In edit mode an email and a username are both mandatory, and the email must also
                // pass Utility.IsValidEmail.
                if (String.IsNullOrEmpty(EmailTXT.Text))
                {
                    System.Windows.Forms.MessageBox.Show(
                        "Contact email is required",
                        "Invalid Email",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    );
                    return;
                }

                if (String.IsNullOrEmpty(UsernameTXT.Text))
                {
                    MessageBox.Show(
                        "Username is required",
                        "Invalid Email",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    );
                    return;
                }

                if (!Utility.IsValidEmail(EmailTXT.Text))
                {
                    MessageBox.Show(
                        "Email address is not in a valid format.",
                        "Invalid Email",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    );
                    return;
                }
            }

            else
            {
                // In create mode an email is optional, but if one is typed it must be well formed.
                if (!String.IsNullOrEmpty(EmailTXT.Text))
                {
                    if (!Utility.IsValidEmail(EmailTXT.Text))
                    {
                        MessageBox.Show(
                            "Email address is not in a valid format.",
                            "Invalid Email",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error
                        );
                        return;
                    }
                }

                else
                {
                    // An empty email only matters in create mode when an activation email or
                    // organizer is to be sent, because those need an address.
                    if (chkSendActEmail.Checked || chkSendOrganizer.Checked)
                    {
                        if (String.IsNullOrEmpty(EmailTXT.Text))
                        {
                            // Answering No abandons the save; Yes lets the client be created
                            // without an email.
                            if (MessageBox.Show(
                                    "No email address entered.  This user will not be able to access files until you log into portal.example and add their email.  Do you want to continue?",
                                    "Invalid Email",
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Question
                                ) == DialogResult.No)
                            {
                                return;
                            }

                            if (!Utility.IsValidEmail(EmailTXT.Text))
                            {
                                MessageBox.Show(
                                    "Email address is not in a valid format.",
                                    "Invalid Email",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error
                                );
                                return;
                            }
                        }
                    }
                }
            }

            // An entity name takes precedence over first and last name: if EntityTXT has text, the
            // person fields are not checked.
            if (!String.IsNullOrEmpty(EntityTXT.Text))
            {
                // The ID field must hold exactly four characters here, e.g. "1234"; "123" or
                // "12345" are rejected and the ID box gets focus.
                if (String.IsNullOrEmpty(SSNTXT.Text) || SSNTXT.Text.Length != 4)
                {
                    MessageBox.Show(
                        "Last four digits of ID number must be entered.",
                        "Missing Data",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    );
                    SSNTXT.Focus();
                    return;
                }

                ssnNumber = SSNTXT.Text;
                // For entity "Acme LLC" and ID "1234" the prefix becomes "Acme LLC (1234)", and
                // the entity name is used as the first name.
                clientPrefix = EntityTXT.Text.Trim() + " (" + ssnNumber + ")";
                firstName = EntityTXT.Text.Trim();

                // The built name is checked for path-invalid characters, so the name fields cannot
                // contain characters such as \ / : * ? " < > |.
                if (Utility.FilePathHasInvalidChars(clientPrefix) > 0)
                {
                    string strMsg = "A name fields cannot contain any of the following characters: " + Environment.NewLine +
                                    " \\ / : * ? \"\" <> | ";
                    MessageBox.Show(strMsg, "Invalid Characters", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }
            else if (!String.IsNullOrEmpty(FirstTXT.Text) & !String.IsNullOrEmpty(LastTXT.Text) & !String.IsNullOrEmpty(SSNTXT.Text))
            {
                // This branch is taken only when first name, last name and ID all have text; the
                // ID must still be exactly four characters long.
                if (String.IsNullOrEmpty(SSNTXT.Text) || SSNTXT.Text.Length != 4)
                {
                    MessageBox.Show(
                        "Last four digits of ID number must be entered.",
                        "Missing Data",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    );
                    SSNTXT.Focus();
                    return;
                }

                if (SSNTXT.Text.Length == 9)
                {
                    ssnNumber = SSNTXT.Text.Substring(5);
                    encryptedSSN = Utility.encryptSSN(SSNTXT.Text);
                }
                else
                {
                    ssnNumber = SSNTXT.Text;
                    encryptedSSN = null;
                }

                // For last "Smith", first "Ann" and ID "1234" the prefix becomes "Smith, Ann
                // (1234)".
                clientPrefix = LastTXT.Text.Trim() + ", " + FirstTXT.Text.Trim() + " (" + ssnNumber + ")";
                firstName = FirstTXT.Text.Trim();

                if (Utility.FilePathHasInvalidChars(clientPrefix) > 0)
                {
                    string strMsg = "A name fields cannot contain any of the following characters: " + Environment.NewLine +
                                    " \\ / : * ? \"\" <> | ";
                    MessageBox.Show(strMsg, "Invalid Characters", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }
            else
            {
                // Reached when no entity is given and at least one of first name, last name or ID
                // is empty; it reports the first empty field in that order and focuses it.
                if (FirstTXT.Text.Trim() == "")
                {
                    MessageBox.Show("First name must be entered.", "Missing Data", MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    FirstTXT.Focus();
                    return;
                }

                if (LastTXT.Text.Trim() == "")
                {
                    MessageBox.Show("Last name must be entered.", "Missing Data", MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    LastTXT.Focus();
                    return;
                }

                if (SSNTXT.Text.Trim() == "")
                {
                    MessageBox.Show("ID number must be entered.", "Missing Data", MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                    SSNTXT.Focus();
                    return;
                }
            }

            // If editClientModel is null, nothing is saved and the form stays as it is.
            if (editClientModel != null)
            {
                if (lblClientEditNew.Text.ToLower().Contains("edit"))
                {
                    string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                    // The API call context (window handle, base URL, account number, user name and
                    // preparer) is set before the post so the call runs for the current login.
                    ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle,
                        frmLanraFen.BaseApiUrl,
                        frmLanraFen.oConnect.AccountNumber,
                        frmLanraFen.oApiGlobals.oUserToken.UserName,
                        frmLanraFen.oConnect.loggedInPreparer);

                    // The existing model is posted with the "edit" operation; the form fields
                    // validated above are not copied into it on this path.
                    var editClientModelPostStatus = ApiServices.ApiOperations.PostClient(editClientModel, "edit", "", "y");
                    switch (editClientModelPostStatus)
                    {
                        // On success the portal name is passed to ObroLin.DLLTalk.Trigger as an
                        // "editclient" event for "calnelix".
                        case ApiServices.ApiOperations.ClientEditStatus.Success:
                            string clientPortalName1 = editClientModel.ClientPortalName;
                            ObroLin.DLLTalk.Trigger("calnelix", "editclient", clientPortalName1);
                            break;
                        // Each error case returns, so the edit panel stays open with the user's
                        // input intact for a retry.
                        case ApiServices.ApiOperations.ClientEditStatus.NoInternetError:
                            MessageBox.Show("Unable to save client changes. Please check your internet connection and try again.",
                                "Client Edit", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        case ApiServices.ApiOperations.ClientEditStatus.ClientAlreadyExistsError:
                        case ApiServices.ApiOperations.ClientEditStatus.EditClientPortalError:
                            // showAPIMessage runs first and MessageLabel.Text is read right after
                            // it, so the dialog shows whatever that call left in the label.
                            showAPIMessage(editClientModelPostStatus);
                            MessageBox.Show(MessageLabel.Text, "Client Edit", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        case ApiServices.ApiOperations.ClientEditStatus.MiscError:
                            MessageBox.Show("An error occurred while saving client changes.",
                                "Client Edit", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        // Any status not listed falls through to closing the panel and reloading,
                        // the same as success.
                        default:
                            break;
                    }
                }

                else
                {
                    var emailLinkType = ApiServices.ApiOperations.EmailLinkType.NoType;
                    if (chkSendActEmail.Checked)
                    {
                        if (rdbTradZALNETEC.Checked)
                            emailLinkType = ApiServices.ApiOperations.EmailLinkType.TraditionalLink;
                        else if (rdbLanraFen.Checked)
                            emailLinkType = ApiServices.ApiOperations.EmailLinkType.SecureFilePro_ConnectLink;
                    }
                    else
                    {
                        emailLinkType = ApiServices.ApiOperations.EmailLinkType.NoType;
                    }

                    string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                    ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle,
                        frmLanraFen.BaseApiUrl,
                        frmLanraFen.oConnect.AccountNumber,
                        frmLanraFen.oApiGlobals.oUserToken.UserName,
                        frmLanraFen.oConnect.loggedInPreparer
                    );

                    int firmId = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

                    // The username typed on the form replaces the model's value before the create
                    // model is built, so the new portal uses the form's username.
                    editClientModel.UserName = UsernameTXT.Text;

                    // firstName and ssnNumber come from the validation above (the entity name or
                    // first name, and the four-digit ID), while the last name, email, encrypted ID
                    // and flags come from editClientModel.
                    var createClientModel = new ApiServices.Models.CreateClientPortalModel(firmId, editClientModel.ClientPortalName, firstName,
                        editClientModel.LastName, ssnNumber, editClientModel.Email, editClientModel.UserName, editClientModel.EncryptedSSN,
                        editClientModel.EmailSendNewAccount, editClientModel.IsConnectUser);
                    var createResultModel = ApiServices.ApiOperations.CreateSFPClientPortalName(createClientModel);
                    // Messages appear only when the result carries error text: a partial success
                    // shows the text alone, and any status other than success or partial success
                    // adds an "Error occured when creating client" prefix.
                    if (!String.IsNullOrEmpty(createResultModel.ErrorText))
                    {
                        if (createResultModel.CreateStatus == ApiServices.Models.ClientCreateStatus.Success)
                        {
                        }
                        else if (createResultModel.CreateStatus == ApiServices.Models.ClientCreateStatus.PartialSuccess)
                        {
                            MessageBox.Show(createResultModel.ErrorText, "Client Create", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        else
                        {
                            MessageBox.Show("Error occured when creating client: " + createResultModel.ErrorText, "Client Create",
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }

                    // The folder initial is the first character of the model's portal name,
                    // upper-cased; for "smith, ann (1234)" it is "S".
                    string firstInitial = editClientModel.ClientPortalName.Substring(0, 1).ToUpper();
                    // The client is added locally under the portal name returned by the create
                    // call, in the current data path, folders, selected DDM and tax year; this
                    // runs after any message above, whatever the create status.
                    Utility.AddClient(createResultModel.ClientPortalName, firstInitial, frmLanraFen.dataPath, frmLanraFen.DDMFLDRS,
                        frmLanraFen.SelectedDDM, frmLanraFen.TaxYear);
                }
                    
                // Closing the panel before reloading and reapplying the filter lets the list show
                // the saved or created client under the current filter.
                CloseClientEdit();
                LoadData("client");
                ApplyFilter();
            }
        }
    }
}

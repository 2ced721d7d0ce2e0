/*
 * Edits an existing client portal record in a docked form. On load it fetches the client named in
 * the shared connection state through the API layer and binds the form's boxes to that model, so
 * each edit changes the model directly. Key-up handlers keep the person-name fields and the
 * business field exclusive of each other, and they rebuild a preview of the client folder name.
 * Save checks the input, posts the bound model as an edit and, on success, may rewrite a
 * portal-name marker file before reconnecting the main form to the client. Cancel reconnects
 * without posting.
 */
#pragma warning disable IDE1006 // Naming Styles
#pragma warning disable IDE1006 // Naming Styles
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;


using ApiServices.Models;
using System.IO;
using System.Net.Mail;
using ApiServices;
using Microsoft.VisualBasic;
using apiclient;
using NAmain;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    public class SFPEditClient : DockContent
    {
        public ApplicationState.WhichDDM WhichDDM { get; set; }

        /// <summary>
        /// Model fetched in the Load handler and bound to the controls. It stays null if the fetch
        /// returns nothing, and then Save stops after validation without posting.
        /// </summary>
        ApiServices.Models.EditClientPortalModel editClientModel { get; set; }
        public SFPEditClient()
        {
            InitializeComponent();
        }

        private string cFolder;
        public string sResultCL;
        private string ClientPortalName;

        /// <summary>
        /// Both ClientPortalName and cFolder start as the given folder name. cFolder is the default
        /// folder name in Save, and ClientPortalName is the name Cancel and an unrenamed save
        /// reconnect to.
        /// </summary>
        public SFPEditClient(string clientFolder, bool bfromclient = false)
        {
            this.InitializeComponent();
            this.bFromClient = bfromclient;

            this.ClientPortalName = clientFolder;
            this.cFolder = clientFolder;
         
        }


        private bool bFromClient = false;

        /// <summary>
        /// Cancel does not post anything. It clears the main form's client name and calls
        /// ConnectSet again with the name this form was opened with, so pending edits in the bound
        /// model are dropped.
        /// </summary>
        private void ButtonCancel_Click(object sender, System.EventArgs e)
        {
            ApplicationState.frmLanraFen.oConnect.MainForm.SetClientName("");
            ApplicationState.frmLanraFen.oConnect.ConnectSet(this.ClientPortalName, ApplicationState.frmLanraFen, ApplicationState.frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
        }

        /// <summary>
        /// Validation runs in a fixed order and stops at the first failure: email present, username
        /// present, email format, then the name and ID rules. Only when all pass is the bound model
        /// posted. The model already holds the edited values through data binding, so the folder
        /// name built here is used only for the invalid-character check.
        /// </summary>
        private void btnOk_Click(object sender, System.EventArgs e)
        {
            string folderName = cFolder;
            string displayName = "";
            string showSSN = "";
            string validSSN = "";

            if (string.IsNullOrEmpty(EmailTXT.Text))
            {
                MessageBox.Show("Contact email is required", "Invalid Email", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (string.IsNullOrEmpty(UsernameTXT.Text))
            {
                MessageBox.Show("Username is required", "Invalid Email", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if(!IsValidEmail(EmailTXT.Text))
            {
                MessageBox.Show("Email address is not in a valid format.", "Invalid Email", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // A business or estate name takes priority over first and last name. For example, the
            // entity "Acme" with ID digits "1234" gives the folder name "Acme (1234)".
            if (!string.IsNullOrEmpty(EntityTXT.Text))
            {
                // SSNTXT.MaxLength only limits typing, so a longer TaxPayerID loaded through
                // binding can still reach this point and is rejected until it is cut to four
                // characters.
                if (string.IsNullOrEmpty(SSNTXT.Text) || (SSNTXT.Text.Length != 4))
                {
                    MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    SSNTXT.Focus(); return;
                }
                showSSN = this.SSNTXT.Text;
                folderName = EntityTXT.Text.Trim() + " (" + showSSN + ")";
                displayName = EntityTXT.Text.Trim();

                // The check runs on the whole composed name, so a bad character in either the
                // entity name or the ID digits is caught.
                if(ApplicationState.FilePathHasInvalidChars(folderName) >0)
                {
                    string alert = "A name fields cannot contain any of the following characters: " + Environment.NewLine + " \\ / : * ? \"\" <> | ";
                    MessageBox.Show(alert, "Invalid Characters", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;                   
                }

            }
            else
            {
                // The non-short-circuit & evaluates all three tests. If any of first name, last
                // name or ID is blank, the else branch reports the first missing one, in that
                // order.
                if ((!string.IsNullOrEmpty(FirstTXT.Text) & (!string.IsNullOrEmpty(LastTXT.Text) & !string.IsNullOrEmpty(SSNTXT.Text))))
                {
                    if (string.IsNullOrEmpty(SSNTXT.Text) || (SSNTXT.Text.Length != 4))
                    {
                        MessageBox.Show("Last four digits of ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        SSNTXT.Focus(); return;
                    }
                    if(this.SSNTXT.Text.Length == 9)
                    {
                        showSSN = this.SSNTXT.Text.Substring(5,4);
                        validSSN = ApplicationState.encryptSSN(this.SSNTXT.Text);
                    }
                    else
                    {
                        showSSN = this.SSNTXT.Text;
                        validSSN = null;
                    }

                    // For example, last "Doe", first "Jane" and ID "1234" give "Doe, Jane (1234)",
                    // the same format that BuildClientPortalName shows in the preview box.
                    folderName = LastTXT.Text.Trim() + ", " + FirstTXT.Text.Trim() + " (" + showSSN + ")";
                    displayName = FirstTXT.Text.Trim();
                    if (ApplicationState.FilePathHasInvalidChars(folderName) > 0)
                    {
                        string alert = "A name fields cannot contain any of the following characters: " + Environment.NewLine + " \\ / : * ? \"\" <> | ";
                        MessageBox.Show(alert, "Invalid Characters", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }

                }
                else
                {
                    if (FirstTXT.Text.Trim() == "")
                    {
                        MessageBox.Show("First name must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        FirstTXT.Focus(); return;
                    }
                    if (LastTXT.Text.Trim() == "")
                    {
                        MessageBox.Show("Last name must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        LastTXT.Focus(); return;
                    }
                    if (SSNTXT.Text.Trim() == "")
                    {
                        MessageBox.Show("ID number must be entered.", "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        SSNTXT.Focus(); return;
                    }

                }

            }

            if (this.editClientModel != null)
            {
                
                // The link type is picked from the activation checkbox, which is also bound to
                // EmailSendNewAccount on the model being posted.
                ApiOperations.EmailLinkType linktype = ApiOperations.EmailLinkType.None;
                if(chkSendActEmail.Checked)
                {
                    linktype = ApiOperations.EmailLinkType.NewAccount;
                }
                else
                {
                    linktype = ApiOperations.EmailLinkType.None;
                }

                // The base API context is set again right before the post, from the main form's
                // handle, URL, account, user token and preparer, the same way the Load handler
                // sets it before fetching.
                ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                string oldPortalName = ApplicationState.frmLanraFen.oConnect.ClientPortalName;
                ApiServices.ApiOperations.ClientEditStatus editClientStatus = ApiServices.ApiOperations.PostClient(this.editClientModel, "edit", "", "y");
                switch (editClientStatus)
                {

                    // After a successful save, a changed portal name first rewrites the marker
                    // file and then reconnects under the new name. An unchanged name closes this
                    // form and reconnects under the name it was opened with.
                    case ApiServices.ApiOperations.ClientEditStatus.ClientPortalEditSaved:
                        if(editClientModel.ClientPortalName != (editClientModel.ExistingPortalName))
                        {
                            StorePortalName(editClientModel.ClientPortalName);
                            ApplicationState.frmLanraFen.oConnect.MainForm.SetClientName("");
                            ApplicationState.frmLanraFen.oConnect.ConnectSet(this.editClientModel.ClientPortalName, ApplicationState.frmLanraFen, ApplicationState.frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
                        }
                        else
                        {
                            this.Close();
                            ApplicationState.frmLanraFen.oConnect.MainForm.SetClientName("");
                            ApplicationState.frmLanraFen.oConnect.ConnectSet(ClientPortalName, ApplicationState.frmLanraFen, ApplicationState.frmLanraFen.oConnect.AccountNumber, "", "", "", false, "", "", "");
                        }
                        break;
                    // The portal-error and logged-in statuses end the click with no message and
                    // the form left open.
                    case ApiServices.ApiOperations.ClientEditStatus.ClientPortalError:
                        break;
                    case ApiServices.ApiOperations.ClientEditStatus.ClientInvalidName:
                        showAPIMessage(editClientStatus);
                        break;
                    case ApiServices.ApiOperations.ClientEditStatus.ClientBadUsername:
                        showAPIMessage(editClientStatus);
                        break;
                    case ApiServices.ApiOperations.ClientEditStatus.YouNeedToBeLoggedIn:
                        break;
                }
            }
            
        }

        /// <summary>
        /// A blank address counts as valid here. Save rejects blank email before calling this, so
        /// only non-empty text reaches the MailAddress parse, and a FormatException from the parse
        /// means the address is invalid.
        /// </summary>
        private bool IsValidEmail(string inputEmail)
        {
            if(!string.IsNullOrEmpty(inputEmail))
            {
                try
                {
                    MailAddress m = new MailAddress(inputEmail);
                }
                catch (FormatException)
                {
                    return false;
                }
                return true;
            }
            return true;
         
        }
        /// <summary>
        /// The heading label doubles as the error display. Its height grows with the message length
        /// (100 for the name message, 60 for the username message), and statuses with no case leave
        /// the label text empty.
        /// </summary>
        private void showAPIMessage(ApiServices.ApiOperations.ClientEditStatus editClientStatus)
        {
            string sMessage = "";
            switch (editClientStatus)
            {
                case ApiServices.ApiOperations.ClientEditStatus.ClientPortalEditSaved:

                    sMessage = "          Edit Client Portal";
                    MessageLabel.TextAlign = ContentAlignment.MiddleCenter;
                    MessageLabel.Height = 20;
                    break;

                case ApiServices.ApiOperations.ClientEditStatus.ClientPortalError:
                    break;
                case ApiServices.ApiOperations.ClientEditStatus.ClientInvalidName:
                    sMessage = "Please check the items below:" + Environment.NewLine + "This client already exists or contains invalid characters. Change first name, last name or if a business entity then change Business name, or last 4 of SSN/EIN to change the client portal name. ";
                    MessageLabel.TextAlign = ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 100;
                    break;
                case ApiServices.ApiOperations.ClientEditStatus.ClientBadUsername:
                    sMessage = "Please check the items below:" + Environment.NewLine + "This Username already in use. Please choose another username.";
                    MessageLabel.TextAlign = ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 60;
                    break;
                case ApiServices.ApiOperations.ClientEditStatus.YouNeedToBeLoggedIn:
                    break;

            }
            MessageLabel.Text = sMessage;
            MessageLabel.Focus();
        }

        /// <summary>
        /// The client to edit comes from the shared connection's current portal name, not from the
        /// constructor argument. The API context must be set before GetClient is called.
        /// </summary>
        private void SFPEditClient_Load(object sender, EventArgs e)
        {

            string clientPortalName = ApplicationState.frmLanraFen.oConnect.ClientPortalName;
            ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);

            this.editClientModel = ApiOperations.GetClient(clientPortalName);
            if (this.editClientModel != null)
            {

                // Every binding uses OnPropertyChanged, so the model is updated as the text
                // changes. That includes text set in code, such as the preview box filled by the
                // key-up handlers.
                FirstTXT.DataBindings.Add("Text", this.editClientModel, "FirstName", true, DataSourceUpdateMode.OnPropertyChanged);
                LastTXT.DataBindings.Add("Text", this.editClientModel, "LastName", true, DataSourceUpdateMode.OnPropertyChanged);
                EntityTXT.DataBindings.Add("Text", this.editClientModel, "BusinessEntity", true, DataSourceUpdateMode.OnPropertyChanged);
                EmailTXT.DataBindings.Add("Text", this.editClientModel, "Email", true, DataSourceUpdateMode.OnPropertyChanged);
                UsernameTXT.DataBindings.Add("Text", this.editClientModel, "UserName", true, DataSourceUpdateMode.OnPropertyChanged);
                ClientPortalNameTXT.DataBindings.Add("Text", this.editClientModel, "ClientPortalName", true, DataSourceUpdateMode.OnPropertyChanged);
                SSNTXT.DataBindings.Add("Text", this.editClientModel, "TaxPayerID", true, DataSourceUpdateMode.OnPropertyChanged);
                this.chkSendOrganizer.DataBindings.Add("Checked", this.editClientModel, "EmailSendNewOrganizer", true, DataSourceUpdateMode.OnPropertyChanged);
                this.chkSendActEmail.DataBindings.Add("Checked", this.editClientModel, "EmailSendNewAccount", true, DataSourceUpdateMode.OnPropertyChanged);


                // A record with no last name is treated as a business. Its first name is moved
                // into BusinessEntity, and both the model and the boxes are set so they match.
                if (string.IsNullOrEmpty(this.editClientModel.LastName))
                {
                    this.editClientModel.BusinessEntity = this.editClientModel.FirstName;
                    this.editClientModel.FirstName = "";
                    this.EntityTXT.Text = this.editClientModel.BusinessEntity;
                    this.FirstTXT.Text = "";
                }
            }

        }

        /// <summary>
        /// Typing a non-blank business name clears both person-name boxes, which keeps
        /// BuildClientPortalName and Save on the business branch.
        /// </summary>
        private void EntityTXT_KeyUp(object sender, KeyEventArgs e)
        {
            string entityName = this.EntityTXT.Text.Trim();
            if (entityName.Length > 0)
            {
             
                this.FirstTXT.Text = "";
                this.LastTXT.Text = "";
            }
            ClientPortalNameTXT.Text = BuildClientPortalName();
        }
        /// <summary>
        /// Any non-blank last name clears the business name, which switches the preview to the
        /// "Last, First (ID)" format.
        /// </summary>
        private void LastTXT_KeyUp(object sender, KeyEventArgs e)
        {
            string lastName = this.LastTXT.Text.Trim();
            if (lastName.Length > 0)
            {
                this.EntityTXT.Text = "";
            }
            ClientPortalNameTXT.Text = BuildClientPortalName();
         
        }

        private void FirstTXT_KeyUp(object sender, KeyEventArgs e)
        {
            string firstName = this.FirstTXT.Text.Trim();
            if (firstName.Length > 0)
            {
                this.EntityTXT.Text = "";
            }
            ClientPortalNameTXT.Text = BuildClientPortalName();
            
        }
        /// <summary>
        /// Returns the folder-name preview, or an empty string when the fields are incomplete. A
        /// business name plus ID wins; otherwise first, last and ID must all be present. The tests
        /// check untrimmed text, so a name that is only spaces still counts as present.
        /// </summary>
        private string BuildClientPortalName()
        {
            string folderName = "";
            string showSSN = this.SSNTXT.Text;
            if (!string.IsNullOrEmpty(EntityTXT.Text) & !string.IsNullOrEmpty(SSNTXT.Text))
            {
                folderName = EntityTXT.Text.Trim() + " (" + showSSN + ")";
            }
            else if (!string.IsNullOrEmpty(FirstTXT.Text) & !string.IsNullOrEmpty(LastTXT.Text) & !string.IsNullOrEmpty(SSNTXT.Text))
            {
                folderName = LastTXT.Text.Trim() + ", " + FirstTXT.Text.Trim() + " (" + showSSN + ")";
            }
            return folderName;
        }
        /// <summary>
        /// The ID digits appear in both name formats, so every keystroke here rebuilds the preview.
        /// </summary>
        private void SSNTXT_KeyUp(object sender, KeyEventArgs e)
        {
            ClientPortalNameTXT.Text = BuildClientPortalName();
        }

        /// <summary>
        /// Manages the *.ddmpsp marker files in the folder of the client selected in the tree.
        /// Existing markers are always deleted. A new file named p1 plus .ddmpsp is written only
        /// when p1 differs from the selected folder's name.
        /// </summary>
        private void StorePortalName(string p1)
        {
            if(p1 == ApplicationState.DdmTreeSelectedClientFolder)
            {
                try
                {
                    // Any exception from the delete is caught and ignored, so the method carries
                    // on even if no marker could be removed.
                    FileSystem.Kill(ApplicationState.DdmTreeSelectedClientFolderPath.TrimEnd('\\') + "\\*.ddmpsp");
                }
                catch (Exception ex)
                {

                }
            }
            else
            {
                try
                {
                    FileSystem.Kill(ApplicationState.DdmTreeSelectedClientFolderPath.TrimEnd('\\') + "\\*.ddmpsp");
                }
                catch (Exception ex)
                {

                }
                string newPath = ApplicationState.DdmTreeSelectedClientFolderPath.TrimEnd('\\') + "\\" + p1 + ".ddmpsp";
                // The file's content is the literal text "buffer". Only the file name carries the
                // portal name.
                using (StreamWriter outputFile = new StreamWriter(newPath))
                {
                    outputFile.Write("buffer");
                }
            }
        }

        private void chkSendActEmail_CheckedChanged(object sender, EventArgs e)
        {
        }

        private void chkBoxConnectUser_CheckedChanged(object sender, EventArgs e)
        {
        }

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Disposes the designer component container along with the form when disposing is true.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer layout. SSNTXT limits typed input to four characters, and the preview box is
        /// read-only and out of the tab order. Save and Cancel are wired here, along with the
        /// key-up handlers for the name and ID boxes and the Load handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.MessagesLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.chkSendActEmail = new System.Windows.Forms.CheckBox();
            this.FirstTXT = new System.Windows.Forms.TextBox();
            this.editClientPortalModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.LastTXT = new System.Windows.Forms.TextBox();
            this.EmailTXT = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.Label13 = new System.Windows.Forms.Label();
            this.ButtonCancel = new System.Windows.Forms.Button();
            this.SSNTXT = new System.Windows.Forms.TextBox();
            this.ClientPortalNameTXT = new System.Windows.Forms.TextBox();
            this.Label12 = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.Label4 = new System.Windows.Forms.Label();
            this.EntityTXT = new System.Windows.Forms.TextBox();
            this.Label10 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnOk = new System.Windows.Forms.Button();
            this.Label9 = new System.Windows.Forms.Label();
            this.UsernameTXT = new System.Windows.Forms.TextBox();
            this.Button1 = new System.Windows.Forms.Button();
            this.MessageLabel = new System.Windows.Forms.Label();
            this.chkSendOrganizer = new System.Windows.Forms.CheckBox();
            this.groupBoxEmailLink = new System.Windows.Forms.GroupBox();
            this.chkSendNewActEmail = new System.Windows.Forms.CheckBox();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.MessagesLayoutPanel.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editClientPortalModelBindingSource)).BeginInit();
            this.GroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // MessagesPadding
            // 
            this.MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPadding.Controls.Add(this.MessagesPanel);
            this.MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MessagesPadding.Location = new System.Drawing.Point(0, 0);
            this.MessagesPadding.Margin = new System.Windows.Forms.Padding(50);
            this.MessagesPadding.Name = "MessagesPadding";
            this.MessagesPadding.Padding = new System.Windows.Forms.Padding(20);
            this.MessagesPadding.Size = new System.Drawing.Size(1078, 524);
            this.MessagesPadding.TabIndex = 12;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLight;
            this.MessagesPanel.Controls.Add(this.MessagesLayoutPanel);
            this.MessagesPanel.Controls.Add(this.chkSendOrganizer);
            this.MessagesPanel.Controls.Add(this.groupBoxEmailLink);
            this.MessagesPanel.Controls.Add(this.chkSendNewActEmail);
            this.MessagesPanel.Location = new System.Drawing.Point(12, 14);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(1058, 497);
            this.MessagesPanel.TabIndex = 0;
            // 
            // MessagesLayoutPanel
            // 
            this.MessagesLayoutPanel.AutoSize = true;
            this.MessagesLayoutPanel.ColumnCount = 2;
            this.MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.MessagesLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.MessagesLayoutPanel.Controls.Add(this.Panel1, 0, 0);
            this.MessagesLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.MessagesLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.MessagesLayoutPanel.Name = "MessagesLayoutPanel";
            this.MessagesLayoutPanel.RowCount = 1;
            this.MessagesLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 400F));
            this.MessagesLayoutPanel.Size = new System.Drawing.Size(1058, 400);
            this.MessagesLayoutPanel.TabIndex = 0;
            // 
            // Panel1
            // 
            this.Panel1.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.MessagesLayoutPanel.SetColumnSpan(this.Panel1, 2);
            this.Panel1.Controls.Add(this.panel2);
            this.Panel1.Controls.Add(this.Button1);
            this.Panel1.Controls.Add(this.MessageLabel);
            this.Panel1.Location = new System.Drawing.Point(299, 19);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(460, 362);
            this.Panel1.TabIndex = 0;
            // 
            // panel2
            // 
            this.panel2.AutoScroll = true;
            this.panel2.Controls.Add(this.chkSendActEmail);
            this.panel2.Controls.Add(this.FirstTXT);
            this.panel2.Controls.Add(this.LastTXT);
            this.panel2.Controls.Add(this.EmailTXT);
            this.panel2.Controls.Add(this.label1);
            this.panel2.Controls.Add(this.Label13);
            this.panel2.Controls.Add(this.ButtonCancel);
            this.panel2.Controls.Add(this.SSNTXT);
            this.panel2.Controls.Add(this.ClientPortalNameTXT);
            this.panel2.Controls.Add(this.Label12);
            this.panel2.Controls.Add(this.GroupBox1);
            this.panel2.Controls.Add(this.Label10);
            this.panel2.Controls.Add(this.label2);
            this.panel2.Controls.Add(this.btnOk);
            this.panel2.Controls.Add(this.Label9);
            this.panel2.Controls.Add(this.UsernameTXT);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 29);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(458, 331);
            this.panel2.TabIndex = 27;
            // 
            // chkSendActEmail
            // 
            this.chkSendActEmail.AutoSize = true;
            this.chkSendActEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkSendActEmail.Location = new System.Drawing.Point(17, 218);
            this.chkSendActEmail.Name = "chkSendActEmail";
            this.chkSendActEmail.Size = new System.Drawing.Size(300, 21);
            this.chkSendActEmail.TabIndex = 7;
            this.chkSendActEmail.Text = "Send activation email link for SecureFilePro";
            this.chkSendActEmail.UseVisualStyleBackColor = true;
            this.chkSendActEmail.CheckedChanged += new System.EventHandler(this.chkSendActEmail_CheckedChanged);
            // 
            // FirstTXT
            // 
            this.FirstTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FirstTXT.Location = new System.Drawing.Point(17, 29);
            this.FirstTXT.Name = "FirstTXT";
            this.FirstTXT.Size = new System.Drawing.Size(198, 23);
            this.FirstTXT.TabIndex = 0;
            this.FirstTXT.KeyUp += new System.Windows.Forms.KeyEventHandler(this.FirstTXT_KeyUp);
            // 
            // editClientPortalModelBindingSource
            // 
            this.editClientPortalModelBindingSource.DataSource = typeof(ApiServices.Models.EditClientPortalModel);
            // 
            // LastTXT
            // 
            this.LastTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LastTXT.Location = new System.Drawing.Point(240, 29);
            this.LastTXT.Name = "LastTXT";
            this.LastTXT.Size = new System.Drawing.Size(198, 23);
            this.LastTXT.TabIndex = 1;
            this.LastTXT.KeyUp += new System.Windows.Forms.KeyEventHandler(this.LastTXT_KeyUp);
            // 
            // EmailTXT
            // 
            this.EmailTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.EmailTXT.Location = new System.Drawing.Point(17, 129);
            this.EmailTXT.Name = "EmailTXT";
            this.EmailTXT.Size = new System.Drawing.Size(198, 23);
            this.EmailTXT.TabIndex = 3;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(14, 164);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(73, 17);
            this.label1.TabIndex = 23;
            this.label1.Text = "Username";
            // 
            // Label13
            // 
            this.Label13.AutoSize = true;
            this.Label13.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label13.Location = new System.Drawing.Point(237, 109);
            this.Label13.Name = "Label13";
            this.Label13.Size = new System.Drawing.Size(117, 17);
            this.Label13.TabIndex = 13;
            this.Label13.Text = "SSN or EIN last 4";
            // 
            // ButtonCancel
            // 
            this.ButtonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ButtonCancel.Location = new System.Drawing.Point(337, 245);
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.Size = new System.Drawing.Size(101, 28);
            this.ButtonCancel.TabIndex = 9;
            this.ButtonCancel.Text = "Ca&ncel";
            this.ButtonCancel.UseVisualStyleBackColor = false;
            this.ButtonCancel.Click += new System.EventHandler(this.ButtonCancel_Click);
            // 
            // SSNTXT
            // 
            this.SSNTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SSNTXT.Location = new System.Drawing.Point(240, 129);
            this.SSNTXT.MaxLength = 4;
            this.SSNTXT.Name = "SSNTXT";
            this.SSNTXT.Size = new System.Drawing.Size(198, 23);
            this.SSNTXT.TabIndex = 4;
            this.SSNTXT.KeyUp += new System.Windows.Forms.KeyEventHandler(this.SSNTXT_KeyUp);
            // 
            // ClientPortalNameTXT
            // 
            this.ClientPortalNameTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ClientPortalNameTXT.Location = new System.Drawing.Point(240, 184);
            this.ClientPortalNameTXT.MaxLength = 9;
            this.ClientPortalNameTXT.Name = "ClientPortalNameTXT";
            this.ClientPortalNameTXT.ReadOnly = true;
            this.ClientPortalNameTXT.Size = new System.Drawing.Size(198, 23);
            this.ClientPortalNameTXT.TabIndex = 22;
            this.ClientPortalNameTXT.TabStop = false;
            // 
            // Label12
            // 
            this.Label12.AutoSize = true;
            this.Label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label12.Location = new System.Drawing.Point(14, 109);
            this.Label12.Name = "Label12";
            this.Label12.Size = new System.Drawing.Size(42, 17);
            this.Label12.TabIndex = 12;
            this.Label12.Text = "Email";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.Label4);
            this.GroupBox1.Controls.Add(this.EntityTXT);
            this.GroupBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.GroupBox1.Location = new System.Drawing.Point(17, 58);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(430, 48);
            this.GroupBox1.TabIndex = 2;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "                 - OR -";
            // 
            // Label4
            // 
            this.Label4.AutoSize = true;
            this.Label4.Location = new System.Drawing.Point(18, 23);
            this.Label4.Name = "Label4";
            this.Label4.Size = new System.Drawing.Size(152, 17);
            this.Label4.TabIndex = 4;
            this.Label4.Text = "Business/Estate name:";
            // 
            // EntityTXT
            // 
            this.EntityTXT.Location = new System.Drawing.Point(223, 20);
            this.EntityTXT.Name = "EntityTXT";
            this.EntityTXT.Size = new System.Drawing.Size(198, 23);
            this.EntityTXT.TabIndex = 2;
            this.EntityTXT.KeyUp += new System.Windows.Forms.KeyEventHandler(this.EntityTXT_KeyUp);
            // 
            // Label10
            // 
            this.Label10.AutoSize = true;
            this.Label10.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label10.Location = new System.Drawing.Point(237, 9);
            this.Label10.Name = "Label10";
            this.Label10.Size = new System.Drawing.Size(74, 17);
            this.Label10.TabIndex = 11;
            this.Label10.Text = "Last name";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(237, 164);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(122, 17);
            this.label2.TabIndex = 24;
            this.label2.Text = "Client folder name";
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnOk.Location = new System.Drawing.Point(228, 245);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(101, 28);
            this.btnOk.TabIndex = 8;
            this.btnOk.Text = "&Save";
            this.btnOk.UseVisualStyleBackColor = false;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // Label9
            // 
            this.Label9.AutoSize = true;
            this.Label9.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label9.Location = new System.Drawing.Point(14, 9);
            this.Label9.Name = "Label9";
            this.Label9.Size = new System.Drawing.Size(74, 17);
            this.Label9.TabIndex = 10;
            this.Label9.Text = "First name";
            // 
            // UsernameTXT
            // 
            this.UsernameTXT.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.UsernameTXT.Location = new System.Drawing.Point(17, 184);
            this.UsernameTXT.Name = "UsernameTXT";
            this.UsernameTXT.Size = new System.Drawing.Size(198, 23);
            this.UsernameTXT.TabIndex = 5;
            // 
            // Button1
            // 
            this.Button1.BackColor = System.Drawing.SystemColors.Highlight;
            this.Button1.Enabled = false;
            this.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.Button1.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Button1.ForeColor = System.Drawing.Color.White;
            this.Button1.Location = new System.Drawing.Point(14, 328);
            this.Button1.Name = "Button1";
            this.Button1.Size = new System.Drawing.Size(198, 26);
            this.Button1.TabIndex = 8;
            this.Button1.Text = "Select Client from SFP list";
            this.Button1.UseVisualStyleBackColor = false;
            this.Button1.Visible = false;
            // 
            // MessageLabel
            // 
            this.MessageLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.MessageLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.MessageLabel.Location = new System.Drawing.Point(0, 0);
            this.MessageLabel.Name = "MessageLabel";
            this.MessageLabel.Size = new System.Drawing.Size(458, 29);
            this.MessageLabel.TabIndex = 20;
            this.MessageLabel.Text = "Edit SFP Client";
            this.MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // chkSendOrganizer
            // 
            this.chkSendOrganizer.Enabled = false;
            this.chkSendOrganizer.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkSendOrganizer.Location = new System.Drawing.Point(515, 364);
            this.chkSendOrganizer.Name = "chkSendOrganizer";
            this.chkSendOrganizer.Size = new System.Drawing.Size(188, 21);
            this.chkSendOrganizer.TabIndex = 26;
            this.chkSendOrganizer.Text = "Send new organizer email";
            this.chkSendOrganizer.UseVisualStyleBackColor = true;
            this.chkSendOrganizer.Visible = false;
            // 
            // groupBoxEmailLink
            // 
            this.groupBoxEmailLink.Location = new System.Drawing.Point(338, 420);
            this.groupBoxEmailLink.Name = "groupBoxEmailLink";
            this.groupBoxEmailLink.Size = new System.Drawing.Size(438, 53);
            this.groupBoxEmailLink.TabIndex = 31;
            this.groupBoxEmailLink.TabStop = false;
            this.groupBoxEmailLink.Visible = false;
            // 
            // chkSendNewActEmail
            // 
            this.chkSendNewActEmail.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chkSendNewActEmail.Location = new System.Drawing.Point(144, 436);
            this.chkSendNewActEmail.Name = "chkSendNewActEmail";
            this.chkSendNewActEmail.Size = new System.Drawing.Size(188, 21);
            this.chkSendNewActEmail.TabIndex = 25;
            this.chkSendNewActEmail.Text = "Send new account email";
            this.chkSendNewActEmail.UseVisualStyleBackColor = true;
            this.chkSendNewActEmail.Visible = false;
            // 
            // SFPEditClient
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1078, 524);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "SFPEditClient";
            this.Text = "SFPEditClient";
            this.Load += new System.EventHandler(this.SFPEditClient_Load);
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.MessagesLayoutPanel.ResumeLayout(false);
            this.Panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editClientPortalModelBindingSource)).EndInit();
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel MessagesLayoutPanel;
        internal System.Windows.Forms.Panel Panel1;
        private System.Windows.Forms.Button ButtonCancel;
        internal System.Windows.Forms.GroupBox GroupBox1;
        internal System.Windows.Forms.Label Label4;
        internal System.Windows.Forms.TextBox EntityTXT;
        private System.Windows.Forms.Button Button1;
        internal System.Windows.Forms.Label Label9;
        private System.Windows.Forms.Button btnOk;
        internal System.Windows.Forms.Label Label10;
        private System.Windows.Forms.Label MessageLabel;
        internal System.Windows.Forms.Label Label12;
        /// <summary>
        /// Typed input is capped at four characters by MaxLength. Text loaded from TaxPayerID
        /// through binding is not capped.
        /// </summary>
        internal System.Windows.Forms.TextBox SSNTXT;
        internal System.Windows.Forms.Label Label13;
        internal System.Windows.Forms.TextBox EmailTXT;
        internal System.Windows.Forms.TextBox FirstTXT;
        internal System.Windows.Forms.TextBox LastTXT;
        internal System.Windows.Forms.Label label1;
        /// <summary>
        /// Read-only preview that is bound to the model's ClientPortalName. The key-up handlers
        /// overwrite it with the rebuilt folder name.
        /// </summary>
        internal System.Windows.Forms.TextBox ClientPortalNameTXT;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.TextBox UsernameTXT;
        private System.Windows.Forms.CheckBox chkSendOrganizer;
        private System.Windows.Forms.CheckBox chkSendNewActEmail;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.BindingSource editClientPortalModelBindingSource;
        private System.Windows.Forms.GroupBox groupBoxEmailLink;
        /// <summary>
        /// Bound to EmailSendNewAccount. Save reads it when choosing the link type.
        /// </summary>
        private System.Windows.Forms.CheckBox chkSendActEmail;
    }
}

/*
 * Lists the signed-in account's employees in a dockable window and lets an administrator create,
 * edit and delete them, reset their passwords and resend their activation mail. LoadData fetches
 * the employees through ApiOperations and turns them into a DataTable that the grid shows; the
 * search box filters that table's default view. Editing and creating share one input panel, and
 * the text of its label decides which API call the Save button makes. Its inputs are bound to
 * editEmployeeModel, the one record that saving and the row actions share. Each API request
 * follows a call to ApiOperations.SetBaseApiCall with values read from frmLanraFen, and each
 * completed change reloads the list through LoadAgain.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using ApiServices.Models;
using MVCWEBAPI.Models;

using ApiServices;

namespace CalneLix
{
    /// <summary>
    /// Employees setup
    /// </summary>
    public partial class FrmEmployeeSetup : DockContent
    {
        #region variables
        #endregion

        #region properties
        /// <summary>
        /// Typed dynamic, so members such as oApiGlobals, oConnect, BaseApiUrl and Handle are bound
        /// at run time; a misspelled member still compiles and fails only when its line runs. It
        /// stays null after the parameterless constructor, so LoadData and the API actions need the
        /// two-argument constructor.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        private AccountSettings oAccountSettings { get; set; }
        private CalneLix oCalneLix { get; set; }
        /// <summary>
        /// The record behind the edit panel. LoadEmployeeData replaces it with a blank record or
        /// with one fetched by ID and binds the inputs to it; Save or CallWebAPIForEmployeeSetup
        /// then posts it. While it is null, Save does nothing after validation passes.
        /// </summary>
        private EmployeeListSetup editEmployeeModel { get; set; }
        /// <summary>
        /// Set by each LoadData to the first listed employee whose access level text contains
        /// "primary", and read by the primary administrator Edit button. It keeps its earlier value
        /// when the new list has no such entry.
        /// </summary>
        private EmployeeListSetup PrimaryAdminstrator { get; set; }
        public string sResultCL;

        #endregion

        private BindingSource bindingSource1 = new BindingSource();
        /// <summary>
        /// Rebuilt by every LoadData, so a row filter set on its DefaultView is lost on reload and
        /// must be set again, as LoadAgain does.
        /// </summary>
        private DataTable dtEmployeeList = new DataTable();

        /// <summary>
        /// Header texts indexed by EmployeeColumns. Only the first four are assigned, because the
        /// other columns are hidden.
        /// </summary>
        private string[] EmployeeColumnsHeaders = new string[] { "Name", "Account Type", "Username", "Email", "Activated = 4", "ID", "First", "Last", "ShowAccess", "ShowAccessEnabled", "AccessLevelValue" };
        public enum EmployeeColumns
        {
            Name, AccessLevelID, UserLoginID, Email, Activated, ID, First, Last, bShowAccess, bShowAccessEnabled, AccessLevelValue
        }

        /// <summary>
        /// Row indices in SFPEmployeeSetupLayoutPanel. Top is row 0 and EmployeeList is row 1.
        /// EmployeeEdit is row 2, which holds the edit panel between the panelLeft and panelRight
        /// spacers.
        /// </summary>
        private enum EmployeeSetupPanel
        {
            Top, EmployeeList, EmployeeEdit, FilesExpirations, RequestDomainChange
        }

        /// <summary>
        /// Row heights cast to int. Top is applied as 80 absolute pixels. EmployeeEdit is applied
        /// as 300 to a row whose SizeType setPanelsDefault has made Percent, so there it acts as a
        /// percent weight rather than pixels.
        /// </summary>
        private enum EmployeeSetupPanelSize
        {
            Top = 80, EmployeeList = 475, EmployeeEdit = 300, FilesExpirations = 320, RequestDomainChange = 275
        }

        public FrmEmployeeSetup()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores the host window and the CalneLix object and puts the panels in list view.
        /// LoadData must still be called to fill the grid.
        /// </summary>
        public FrmEmployeeSetup(object frmLanraFenIn, CalneLix oCalneLixIn)
        {
            InitializeComponent();

            frmLanraFen = frmLanraFenIn;
            oCalneLix = oCalneLixIn;

            setPanelsDefault();
        }

        /// <summary>
        /// Restores list view: the top row is fixed at 80 pixels, the list row gets percent weight
        /// 88 and the edit row weight 0, which collapses it. It also switches the list and edit
        /// rows from the designer's absolute sizes to Percent, and the later height changes rely on
        /// that.
        /// </summary>
        private void setPanelsDefault()
        {
            PanelTop.Visible = true;

            //show client list panel
            panelClientList.Visible = true; 
            
            //hide edit client panel
            panelEditClient.Visible = false;

            // spacers
            panelLeft.Visible = false;
            panelRight.Visible = false;


            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.Top].SizeType = SizeType.Absolute;
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.Top].Height = (int)EmployeeSetupPanelSize.Top;

            //show client list panel
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeList].SizeType = SizeType.Percent;
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeList].Height = 88;

            //hide edit panel
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeEdit].SizeType = SizeType.Percent;
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeEdit].Height = 0;

        }

        /// <summary>
        /// Fetches the employee list for the logged-in domain and rebuilds the grid from it; a null
        /// API result becomes an empty list. A preparer sees only their own entry and gets the
        /// restricted controls, while everyone else gets the full set. Column headers, widths and
        /// visibility are set by position after binding.
        /// </summary>
        public void LoadData()
        {
            string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            // Points ApiOperations at the host's base URL, account number, token user name and
            // preparer before the request. Each API path in this form repeats this call before its
            // own request.
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

            List<EmployeeListSetup> clientList = ApiOperations.GetEmployeeListSetup(DomainName, "") ?? new List<EmployeeListSetup>();

            // adjust options if current users access is preparer. We display only logged in user
            if (oCalneLix.sAccessLevel == "preparer")
            {
                // The list is cut down to the one entry whose LoginID equals the logged-in user
                // name, compared with exact case; the "preparer" access level test above also uses
                // exact case.
                string LoginID = frmLanraFen.oApiGlobals.LoggedInUserUserName;
                EmployeeListSetup employeeReadOnly = clientList.FirstOrDefault(s => s.LoginID == LoginID);
                List<EmployeeListSetup> cl = new List<EmployeeListSetup>();
                cl.Add(employeeReadOnly);
                clientList = null;
                clientList = cl;
                SetAccessControls(false);
                
                
            }
            else
            {
                SetAccessControls(true);
                
            }
          
            if (clientList != null)
            { 
                // The test ignores case on the AccessLevelID text, so any value containing
                // "Primary" qualifies. When none is found, the labels keep their earlier text.
                PrimaryAdminstrator = clientList.FirstOrDefault(s => s.AccessLevelID.ToLower().Contains("primary"));
                if (PrimaryAdminstrator != null)
                {
                    lblPrimaryName.Text = PrimaryAdminstrator.First + " " + PrimaryAdminstrator.Last;
                    lblPrimaryEmail.Text = PrimaryAdminstrator.Email;
                }
            }

            // Detaching the old source before clearing rows and columns lets AutoGenerateColumns
            // build a fresh column set from the new table.
            dgvEmployeeList.DataSource = null;
            dgvEmployeeList.Rows.Clear();
            dgvEmployeeList.Columns.Clear();

            foreach (var sa in clientList)
            {
                bindingSource1.Add(sa);
            }
            dgvEmployeeList.AutoGenerateColumns = true;
            // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
            // sizes itself to its rows lays itself out without end.

            dtEmployeeList = Utility.ToDataTable<EmployeeListSetup>(clientList);
            // A grid bound to a DataTable shows the table's DefaultView, which is why the search
            // box filters dtEmployeeList.DefaultView rather than the grid itself.
            dgvEmployeeList.DataSource = dtEmployeeList;

            // Only the four visible columns get header text and widths, of 300, 130, 160 and 275
            // pixels. The other seven columns stay in the grid but hidden, so their cell values,
            // the ID in particular, can still be read from the selected row.
            dgvEmployeeList.Columns[(int)EmployeeColumns.Name].HeaderText = EmployeeColumnsHeaders[(int)EmployeeColumns.Name];
            dgvEmployeeList.Columns[(int)EmployeeColumns.AccessLevelID].HeaderText = EmployeeColumnsHeaders[(int)EmployeeColumns.AccessLevelID];
            dgvEmployeeList.Columns[(int)EmployeeColumns.UserLoginID].HeaderText = EmployeeColumnsHeaders[(int)EmployeeColumns.UserLoginID];
            dgvEmployeeList.Columns[(int)EmployeeColumns.Email].HeaderText = EmployeeColumnsHeaders[(int)EmployeeColumns.Email];
            
            dgvEmployeeList.Columns[(int)EmployeeColumns.Name].Width = 300;
            dgvEmployeeList.Columns[(int)EmployeeColumns.AccessLevelID].Width = 130;
            dgvEmployeeList.Columns[(int)EmployeeColumns.UserLoginID].Width = 160;
            dgvEmployeeList.Columns[(int)EmployeeColumns.Email].Width = 275;
            

            // hide Activated column
            dgvEmployeeList.Columns[(int)EmployeeColumns.Activated].Visible = false;

            // hide First column
            dgvEmployeeList.Columns[(int)EmployeeColumns.First].Visible = false;

            // hide Last column
            dgvEmployeeList.Columns[(int)EmployeeColumns.Last].Visible = false;

            // hide ID column
            dgvEmployeeList.Columns[(int)EmployeeColumns.ID].Visible = false;

            // hide ShowAccess column
            dgvEmployeeList.Columns[(int)EmployeeColumns.bShowAccess].Visible = false;

            // hide ShowAccessEnabled column
            dgvEmployeeList.Columns[(int)EmployeeColumns.bShowAccessEnabled].Visible = false;

            
            // hide AccessLevelValue column
            dgvEmployeeList.Columns[(int)EmployeeColumns.AccessLevelValue].Visible = false;


        }
         
        /// <summary>
        /// True enables Delete and Resend and shows the primary administrator block and the Add New
        /// button; false does the reverse. Edit, Reset and Export stay available either way.
        /// </summary>
        private void SetAccessControls(bool bSet)
        {
            
            btnDeleteEmployee.Enabled = bSet;
            btnResendActivationEmail.Enabled = bSet;

            labelPrimaryAdmin.Visible = bSet;
            lblPrimaryName.Visible = bSet;
            lblPrimaryEmail.Visible = bSet;
            btnEmailNotificationSettings.Visible = bSet;
            btnAddNewEmployee.Visible = bSet;
             
        }

        /// <summary>
        /// Populate the dropdown for access types. This is populated from items in the class Utlity.cs 
        /// </summary>
        private void PopulateDropDownForAccesslevel()
        {
            
            // The dictionary's keys are displayed and its values become the selectable values.
            // This must run before LoadEmployeeData binds SelectedValue to AccessLevelValue,
            // because SelectedValue maps to an item only once DataSource and ValueMember are set.
            cbEmployeeAccessLevel.DataSource = new BindingSource(Utility.EmployeeAccessLevelDict, null);
            cbEmployeeAccessLevel.DisplayMember = "Key";
            cbEmployeeAccessLevel.ValueMember = "Value";
        }

        /// <summary>
        /// Main save routine for creating or editing an Employee.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnEmployeeOk_Click(object sender, EventArgs e)
        {
            // Validates the form, then posts editEmployeeModel as an edit or a create. The text
            // boxes are bound with OnPropertyChanged, so the model already holds what was typed,
            // and only the access level is copied over explicitly. A status that showAPIMessage
            // reports keeps the panel open; any other status closes it and reloads the list.
            bool bshowapimessage = false;
            MessageLabel.Text = "";
            // The header alone is 29 characters plus two newlines: 33 where a newline is two
            // characters, 31 where it is one. Each failed check appends a line to it.
            string result = "Please check the items below:" + Environment.NewLine + Environment.NewLine;

            if (String.IsNullOrEmpty(this.FirstTXT.Text))
            {
                result += "First Name is required." + Environment.NewLine;
            }

            if (String.IsNullOrEmpty(this.LastTXT.Text))
            {
                result += "Last Name is required." + Environment.NewLine;
            }

            if (String.IsNullOrEmpty(this.txtUserName.Text))
            {
                result += "Username is required." + Environment.NewLine;
            }

            if (this.txtUserName.Text.Length > 20)
            {
                result += "Username must be no more than 20 characters long." + Environment.NewLine;
            }

            if (String.IsNullOrEmpty(this.txtEmail.Text))
            {
                result += "Email is required." + Environment.NewLine;
            }

            if (String.IsNullOrEmpty(this.txtConfirmEmail.Text))
            {
                result += "Email confirmation is required." + Environment.NewLine;
            }

            if (this.txtEmail.Text.Trim() != this.txtConfirmEmail.Text.Trim())
            {
                result += "Contact email confirmation doesn't match original entry." + Environment.NewLine;
            }

            if (!Utility.IsValidEmail(this.txtEmail.Text))
            {
                result += "Email address is not in a valid format." + Environment.NewLine;
            }
            // Any appended message pushes the length past 34, for example 33 + 18 for "Email is
            // required." + 2 = 53, so a length of 34 or less means every check passed. The
            // required checks use IsNullOrEmpty, so fields holding only spaces pass them.
            if (result.Length > 34)
            {
                MessageBox.Show(result, "Please fix the following", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }   
            else 
            {
                // post result
                if (editEmployeeModel != null ) 
                {
                    // On the next step, Convert.ToInt32 turns a null SelectedValue into 0, so an
                    // empty access level combo posts 0 as AccessLevelValue.
                    string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

                    // set access level in model. Cast from string to class for correct value. Combo box returns as a string
                    editEmployeeModel.AccessLevelValue = Convert.ToInt32((cbEmployeeAccessLevel).SelectedValue);

                    // update logged in user info from new settings 
                    ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

                    // The mode lives in the panel label: SetupEmployeeEdit writes "Edit Employee"
                    // and Add New writes "Create Employee". Changing either text so that "edit" no
                    // longer appears in only the first would break this choice.
                    if (lblEmployeeEditNew.Text.ToLower().Contains("edit"))
                    {

                        // An edit is posted through PostEmployee with the "edit" action, while a
                        // new record goes through CreateSFPEmployee; both return the same status
                        // type.
                        ApiOperations.ClientEditStatus editEmployeeStatus = ApiOperations.PostEmployee(editEmployeeModel, "edit", "", "y");
                        switch(editEmployeeStatus) 
                        {
                            case ApiOperations.ClientEditStatus.AddSuccess:
                                break;

                            case ApiOperations.ClientEditStatus.UpdateSuccess:
                                break;


                            case ApiOperations.ClientEditStatus.ClientAlreadyExists:
                                bshowapimessage = showAPIMessage(editEmployeeStatus);
                                break;
                           

                            case ApiOperations.ClientEditStatus.UserNameAlreadyExists:
                                bshowapimessage = showAPIMessage(editEmployeeStatus);
                                break;

                            case ApiOperations.ClientEditStatus.UpdateError:
                                break;

                            case ApiOperations.ClientEditStatus.InvalidCharacters:
                                bshowapimessage = showAPIMessage(editEmployeeStatus);
                                break;
                            
                            
                            case ApiOperations.ClientEditStatus.EmailAddressInUse:
                                bshowapimessage = showAPIMessage(editEmployeeStatus);
                                break;
                        }
                    }
                    else 
                    {
                        ApiOperations.ClientEditStatus createEmployeeStatus = ApiOperations.CreateSFPEmployee(editEmployeeModel);
                        switch (createEmployeeStatus)
                        {
                            case ApiOperations.ClientEditStatus.AddSuccess:
                                break;

                            case ApiOperations.ClientEditStatus.UpdateSuccess:
                                break;
                            
                            
                            case ApiOperations.ClientEditStatus.ClientAlreadyExists:
                                bshowapimessage = showAPIMessage(createEmployeeStatus);
                                break;
                           

                            case ApiOperations.ClientEditStatus.UserNameAlreadyExists:
                                bshowapimessage = showAPIMessage(createEmployeeStatus);
                                break;

                            case ApiOperations.ClientEditStatus.UpdateError:
                                break;

                            case ApiOperations.ClientEditStatus.InvalidCharacters:
                                bshowapimessage = showAPIMessage(createEmployeeStatus);
                                break;
                            
                            
                            case ApiOperations.ClientEditStatus.EmailAddressInUse:
                                bshowapimessage = showAPIMessage(createEmployeeStatus);
                                break;
                            
                        }
                    }
                    // This stays false for success, for UpdateError and for any status not listed,
                    // so in those cases the panel closes without a message and the list reloads.
                    if (!bshowapimessage)
                    {
                        CloseEmployeeEdit();
                        LoadAgain();
                    }
                }
            }
        }

        /// <summary>
        /// Refreshes the list and applies the search text again, because LoadData replaces
        /// dtEmployeeList and with it the filtered view. This filter matches Name and Email only,
        /// whereas typing in the search box also matches LoginID.
        /// </summary>
        private void LoadAgain() 
        {
            LoadData();
            string searchValue = this.textBox1.Text.Trim();
            dtEmployeeList.DefaultView.RowFilter = string.Format("Name LIKE '%{0}%' or Email LIKE '%{0}%'", Utility.CleanSearchString(this.textBox1.Text.Trim()));
        }

        /// <summary>
        /// Puts the text for an API status into MessageLabel and sizes the label to fit. It returns
        /// true for ClientAlreadyExists, UserNameAlreadyExists, InvalidCharacters and
        /// EmailAddressInUse, which keeps the edit panel open. AddSuccess sets a centered one-line
        /// text. UpdateSuccess, UpdateError and unlisted statuses leave msg empty, which clears the
        /// label; all of these return false.
        /// </summary>
        private bool showAPIMessage(ApiOperations.ClientEditStatus editClientStatus)
        {
            string msg = "";
            bool bShow = false;

            switch (editClientStatus)
            {
                case ApiOperations.ClientEditStatus.AddSuccess:
                    msg = "          Edit Client Portal";
                    MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
                    MessageLabel.Height = 20;
                    break;

                case ApiOperations.ClientEditStatus.UpdateSuccess:
                    break;


                case ApiOperations.ClientEditStatus.ClientAlreadyExists:
                    msg = "Please check the items below:" + Environment.NewLine +
                            "This client already exists or contains invalid characters. Change first name, last name or if a business entity then change Business name, or last 4 of SSN/EIN to change the client portal name. "; 
                    MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 100;
                    bShow = true;
                    break;


                case ApiOperations.ClientEditStatus.UserNameAlreadyExists:
                     msg = "Please check the items below:" + Environment.NewLine +
                            "This Username already in use. Please choose another username.";
                    MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 60;
                    bShow = true;
                    break;

                case ApiOperations.ClientEditStatus.UpdateError:
                    break;

                case ApiOperations.ClientEditStatus.InvalidCharacters:
                    msg = "Please check the items below:" + Environment.NewLine +
                            "This Employee already exists (Username already in use). Please choose another username."; 
                    MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 100;
                    bShow = true;
                    break;


                case ApiOperations.ClientEditStatus.EmailAddressInUse:
                    msg = "Please check the items below:" + Environment.NewLine +
                            "This Employee email already exists. Please choose another email to use.";
                    MessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
                    MessageLabel.Height = 100;
                    bShow = true;
                    break;

            }


            // MessageLabel sits in panelRight, which is visible only while the edit panel is open.
            MessageLabel.Text = msg;
            MessageLabel.Focus();

            return bShow;
        }


        private void btnEmployeeCancel_Click(object sender, EventArgs e)
        {
            CloseEmployeeEdit();
            
        }

        /// <summary>
        /// Edit Employee retrieve.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnEditEmployee_Click(object sender, EventArgs e)
        {
            // Returns early when Utility.CheckTableCount reports true for the grid, before
            // anything reads CurrentCell.
            if (Utility.CheckTableCount(dgvEmployeeList, "Employee"))
            {
                return;
            }

            SetupEmployeeEdit();
            // CurrentCell.RowIndex counts the rows the grid shows, which follow the filtered view,
            // so the ID is read from the grid row rather than from dtEmployeeList.Rows.
            int currentRow = this.dgvEmployeeList.CurrentCell.RowIndex;

            // The ID column is hidden, but its value stays in the row; it is the key that
            // GetEmployee loads.
            string EmployeeIDNumber = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.ID].Value.ToString();

            LoadEmployeeData(EmployeeIDNumber);
        }

        /// <summary>
        /// Switches the layout to the edit panel for an existing employee. setPanels(false) hides
        /// and collapses everything, and then the edit panel and spacers come back. The edit row
        /// gets weight 300 against the list row's 0. The label text set last is the mode flag that
        /// Save reads.
        /// </summary>
        private void SetupEmployeeEdit() 
        {
            MessageLabel.Text = "";

            setPanels(false);

            panelEditClient.Visible = true;
            panelLeft.Visible = true;
            panelRight.Visible = true;

            PopulateDropDownForAccesslevel();

            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeEdit].Height = (int)EmployeeSetupPanelSize.EmployeeEdit;

            lblEmployeeEditNew.Text = "Edit Employee";
        }

        /// <summary>
        /// Delete employee procedures
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnDeleteEmployee_Click(object sender, EventArgs e)
        {
            // Refuses to delete the primary administrator, detected by "primary" in the row's
            // access level text. It also refuses the logged-in user, found by comparing the row's
            // login ID with the token user name while ignoring case. Any other employee needs a
            // Yes before the deleteemployee action is posted.
            bool bSameEmail = false;
            if (Utility.CheckTableCount(dgvEmployeeList, "Employee"))
            {
                return;
            }
            int currentRow = this.dgvEmployeeList.CurrentCell.RowIndex;
            string Name = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.Name].Value.ToString();
            string UserLoginID = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.UserLoginID].Value.ToString();
            string AccessLevelID = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.AccessLevelID].Value.ToString();

            string LoggedInUserName = frmLanraFen.oApiGlobals.oUserToken.UserName;

            if (UserLoginID.ToLower() == LoggedInUserName.ToLower()) 
            {
                bSameEmail = true;
            }
            else 
            {
                bSameEmail = false;
            }

            string AccessLevel = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.AccessLevelID].Value.ToString();
            // The primary check comes first, so a logged-in primary administrator gets the primary
            // message.
            if (AccessLevel.ToLower().Contains("primary"))
            {
                string showmsg = "The Primary Administrator " + Environment.NewLine + "   " + Name + Environment.NewLine + "cannot be deleted.";
                MessageBox.Show(showmsg, "Delete employee", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else if (bSameEmail) 
            {
                string showmsg = "The logged-in employee " + Environment.NewLine + "   " + Name + Environment.NewLine + "cannot be deleted.";
                MessageBox.Show(showmsg, "Delete employee", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                string showmsg = "Are you sure you want to delete " + Environment.NewLine + "   " + Name + Environment.NewLine + "Deleted employees cannot be recovered.";
                DialogResult dr = MessageBox.Show(showmsg, "Delete employee", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (dr == System.Windows.Forms.DialogResult.Yes)
                {
                    // delete employee
                    CallWebAPIForEmployeeSetup("deleteemployee");
                }
            }
        }

        /// <summary>
        /// Reset client password by triggering email procedure
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnResetPassword_Click(object sender, EventArgs e)
        {
            // Reset has no self or primary checks, and SetAccessControls does not disable it for
            // preparers, whose list holds only their own entry.
            if (Utility.CheckTableCount(dgvEmployeeList, "Employee"))
            {
                return;
            }
            int currentRow = this.dgvEmployeeList.CurrentCell.RowIndex;
            
            // reset password
            CallWebAPIForEmployeeSetup("resetpw");
        }

        /// <summary>
        /// Resend Activation email
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnResendActivationEmail_Click(object sender, EventArgs e)
        {
            if (Utility.CheckTableCount(dgvEmployeeList, "Employee"))
            {
                return;
            }

            bool bSameEmail = false;
            int currentRow = this.dgvEmployeeList.CurrentCell.RowIndex;
            string Name = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.Name].Value.ToString();
            string UserLoginID = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.UserLoginID].Value.ToString();
            string AccessLevelID = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.AccessLevelID].Value.ToString();

            string LoggedInUserName = frmLanraFen.oApiGlobals.oUserToken.UserName;

            if (UserLoginID.ToLower() == LoggedInUserName.ToLower())
            {
                bSameEmail = true;
            }
            else
            {
                bSameEmail = false;
            }

            // The resend is refused only for the logged-in user, matched by login ID while
            // ignoring case; the primary administrator may receive one.
            if (bSameEmail)
            {
                string showmsg = "The logged-in employee " + Environment.NewLine + "   " + Name + Environment.NewLine + "cannot resend activation email.";
                MessageBox.Show(showmsg, "Resend Activation Email", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                CallWebAPIForEmployeeSetup("reactivateaccount");
            }
        }

        /// <summary>
        /// Add a new employee
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnAddNewEmployee_Click(object sender, EventArgs e)
        {
            // Opens the edit panel in create mode with the same layout steps as SetupEmployeeEdit,
            // but the label becomes "Create Employee" and the confirm box is cleared. Passing an
            // empty ID to LoadEmployeeData creates and binds a blank EmployeeListSetup without
            // calling the API.
            MessageLabel.Text = "";

            txtConfirmEmail.Text = "";
            setPanels(false);
            panelEditClient.Visible = true;
            panelLeft.Visible = true;
            panelRight.Visible = true;

            PopulateDropDownForAccesslevel();

            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeEdit].Height = (int)EmployeeSetupPanelSize.EmployeeEdit;

            lblEmployeeEditNew.Text = "Create Employee";

            // create new employee 
            int currentRow = this.dgvEmployeeList.CurrentCell != null ? this.dgvEmployeeList.CurrentCell.RowIndex : -1;
            string EmployeeIDNumber = "";
            LoadEmployeeData(EmployeeIDNumber);
           
        }

        /// <summary>
        /// With false, hides the list, the edit panel and the spacers and sets both the list and
        /// edit row heights to 0; callers then show what they need.
        /// </summary>
        private void setPanels(bool bSet)
        {
            panelClientList.Visible = bSet;
            panelEditClient.Visible = bSet;
            
            panelLeft.Visible = bSet;
            panelRight.Visible = bSet;

            // set panels to zero size
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeList].Height = 0;
            
            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeEdit].Height = 0;
        }

        /// <summary>
        /// Leaves the edit view: hides the edit panel and spacers, collapses the edit row, and lets
        /// setPanelsDefault bring back the list and its row sizes. It runs on Cancel, after a save
        /// that showAPIMessage did not stop, and when LoadEmployeeData cannot find the employee.
        /// </summary>
        private void CloseEmployeeEdit()
        {
            panelEditClient.Visible = false;
            panelLeft.Visible = false;
            panelRight.Visible = false;

            SFPEmployeeSetupLayoutPanel.RowStyles[(int)EmployeeSetupPanel.EmployeeEdit].Height = 0;

            setPanelsDefault();
        }

        /// <summary>
        /// The context menu items forward to buttons that match the text each item shows, not its
        /// name: miResetPassword reads "Delete Employee", miSendFilesMenu "Reset Password" and
        /// miSendOrgEmail "Send Activation Email". Button.PerformClick raises Click only when the
        /// button can be selected, so entries whose button SetAccessControls(false) disabled do
        /// nothing.
        /// </summary>
        private void miEditClient_Click(object sender, EventArgs e)
        {
            btnEditEmployee.PerformClick();
        }

        private void miResetPassword_Click(object sender, EventArgs e)
        {
            btnDeleteEmployee.PerformClick();
          
        }

        private void miSendFilesMenu_Click(object sender, EventArgs e)
        {
            btnResetPassword.PerformClick();
        }

        private void miSendOrgEmail_Click(object sender, EventArgs e)
        {
            btnResendActivationEmail.PerformClick();
        }

        /// <summary>
        /// Load employee data to binding source for Employee form inputs
        /// </summary>
        /// <param name="EmployeeIDNumber"></param>
        private bool LoadEmployeeData(String EmployeeIDNumber)
        {
            // Returns false only when an ID was given and GetEmployee returned null. In that case
            // the user is told, the edit view is closed and editEmployeeModel is left null. An
            // empty ID creates a blank record without any API call.
            bool bshowemp = true;
            if (String.IsNullOrEmpty(EmployeeIDNumber))
            {
                editEmployeeModel = new EmployeeListSetup();
                // bind
                if (editEmployeeModel != null)
                {
                    // Bindings are cleared first, because adding a second binding to the same
                    // control property throws; each opening of the panel binds to a new model
                    // object. Formatting is on and updates are OnPropertyChanged, so every
                    // keystroke reaches the model.
                    ClearDataBindings();
                    this.FirstTXT.DataBindings.Add("Text", editEmployeeModel, "First", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.LastTXT.DataBindings.Add("Text", editEmployeeModel, "Last", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.txtEmail.DataBindings.Add("Text", editEmployeeModel, "Email", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.txtUserName.DataBindings.Add("Text", editEmployeeModel, "LoginID", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.cbEmployeeAccessLevel.DataBindings.Add("SelectedValue", editEmployeeModel, "AccessLevelValue", true, DataSourceUpdateMode.OnPropertyChanged);

                    txtConfirmEmail.Text = "";
                }
            }
            else 
            {
                // update logged in user info from new settings 
                string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            
                editEmployeeModel = ApiOperations.GetEmployee(EmployeeIDNumber);

                if (editEmployeeModel != null) 
                {
                    ClearDataBindings();
                    this.FirstTXT.DataBindings.Add("Text", editEmployeeModel, "First", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.LastTXT.DataBindings.Add("Text", editEmployeeModel, "Last", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.txtEmail.DataBindings.Add("Text", editEmployeeModel, "Email", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.txtUserName.DataBindings.Add("Text", editEmployeeModel, "LoginID", true, DataSourceUpdateMode.OnPropertyChanged);
                    this.cbEmployeeAccessLevel.DataBindings.Add("SelectedValue", editEmployeeModel, "AccessLevelValue", true, DataSourceUpdateMode.OnPropertyChanged);

                    // Adding the binding copies the fetched Email into txtEmail, so this fills the
                    // unbound confirm box with the same value and an unchanged edit passes the
                    // match check. The record's two flags then decide whether the access level
                    // combo is shown and whether it can be changed.
                    txtConfirmEmail.Text = txtEmail.Text;

                    // determine is access level drop should be shown. Managers and above can select
                    if (editEmployeeModel.bShowAccess)
                    {
                        labelAccessLevel.Visible = true;
                        cbEmployeeAccessLevel.Visible = true;
                    }
                    else
                    {
                        labelAccessLevel.Visible = false;
                        cbEmployeeAccessLevel.Visible = false;
                    }

                    // determine if drop down should be enabled to allow selection
                    cbEmployeeAccessLevel.Enabled = editEmployeeModel.bShowAccessEnabled;
                }
                else 
                {
                    string showmsg = "The employee could not be found.";
                    MessageBox.Show(showmsg, "Employee not found", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    CloseEmployeeEdit();
                    bshowemp = false;
                }
            }
            return bshowemp;
        }

        /// <summary>
        /// Removes the bindings from the five bound inputs; the confirm email box has none.
        /// </summary>
        private void ClearDataBindings()
        {
            this.FirstTXT.DataBindings.Clear();
            this.LastTXT.DataBindings.Clear();
            this.txtEmail.DataBindings.Clear();
            this.txtUserName.DataBindings.Clear();
            this.cbEmployeeAccessLevel.DataBindings.Clear();
        }


        /// <summary>
        /// Filter events based on text search box.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            // Filters the table's DefaultView, which the grid shows, for the trimmed text anywhere
            // in Name, Email or LoginID. The text passes through Utility.CleanSearchString before
            // it is placed between the % wildcards.
            string searchValue = this.textBox1.Text.Trim();
            dtEmployeeList.DefaultView.RowFilter = string.Format("Name LIKE '%{0}%' or Email LIKE '%{0}%'  or LoginID LIKE '%{0}%'", Utility.CleanSearchString(this.textBox1.Text.Trim()));
        }

        /// <summary>
        /// Web API call for employee actions
        /// </summary>
        /// <param name="Action"></param>
        /// <param name="moreWords"></param>
        private void CallWebAPIForEmployeeSetup(string Action, string moreWords = "")
        {
            // Runs one row action on the selected employee: deleteemployee, resetpw or
            // reactivateaccount, as the buttons pass them. The record is fetched again by its ID
            // and posted with the action name, and a notification is shown on AddSuccess. If the
            // record can no longer be found, LoadEmployeeData has already told the user and closed
            // the edit view, and only the list is reloaded.
            int currentRow = this.dgvEmployeeList.CurrentCell.RowIndex;
            string IDnumber = this.dgvEmployeeList.Rows[currentRow].Cells[(int)EmployeeColumns.ID].Value.ToString();
            // Besides fetching, LoadEmployeeData binds the edit inputs to the fetched record,
            // which is the object posted below.
            bool bloaddata = LoadEmployeeData(IDnumber);
            if (!bloaddata)
            {
                LoadData();
            }
            else 
            {

                // update logged in user info from new settings 
                string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

                ApiOperations.ClientEditStatus editEmployeeStatus = ApiOperations.PostEmployee(editEmployeeModel, Action, "", "y");

                switch (editEmployeeStatus)
                {
                    // These actions report success as AddSuccess. The action name picks the
                    // notification text, which is passed to oCalneLix.Notify with 2000 and this
                    // form.
                    case ApiOperations.ClientEditStatus.AddSuccess:
                        switch (Action)
                        {
                            case "edit":
                                break;

                            case "deleteemployee":
                                oCalneLix.Notify("The selected employee been deleted", 2000, this);
                                break;

                            case "resetpw":
                                oCalneLix.Notify("Reset Password Email Sent", 2000, this);
                                break;

                            case "reactivateaccount":
                                oCalneLix.Notify("Account Activation Email Sent", 2000, this);
                                break;

                            case "sendorganizeremail":
                                oCalneLix.Notify("Organizer Email Sent", 2000, this);
                                break;
                        }
                        break;

                    case ApiOperations.ClientEditStatus.UpdateSuccess:
                        break;


                    // Only two failure statuses are passed to showAPIMessage here, and its return
                    // value is not used; the list is reloaded below either way.
                    case ApiOperations.ClientEditStatus.ClientAlreadyExists:
                        showAPIMessage(editEmployeeStatus);
                        break;

                    case ApiOperations.ClientEditStatus.UserNameAlreadyExists:
                        showAPIMessage(editEmployeeStatus);
                        break;

                    case ApiOperations.ClientEditStatus.UpdateError:
                        break;

                }
               
                // LoadAgain runs for every status, so the grid is rebuilt after any outcome.
                LoadAgain();
            }
        }

        private void btnEmailNotificationSettings_Click(object sender, EventArgs e)
        {
            // Opens the edit panel for the primary administrator found by the last LoadData;
            // nothing happens if none was found. SetupEmployeeEdit sets the edit mode, so Save
            // posts this record as an edit.
            if (PrimaryAdminstrator != null) 
            {
                SetupEmployeeEdit();
                string IDnumber = PrimaryAdminstrator.ID.ToString();
                LoadEmployeeData(IDnumber);
                
            }
        }

        private void btnExcel_Click(object sender, EventArgs e)
        {
            // Hands the grid to Utility.LoadExcel after the same CheckTableCount guard that the
            // row actions use.
            if (Utility.CheckTableCount(dgvEmployeeList, "Employee"))
            {
                return;
            }
            Utility.LoadExcel(dgvEmployeeList);
        }
    }
}

/*
 * Shows a grid of clients, all checked when the form loads, and tries to create a portal account
 * for each checked row on a BackgroundWorker when Create is pressed. The constructor takes the
 * ClientText list and a dynamic host form. The Load handler copies the list, sorted by full name,
 * into TPClient2 rows bound to the grid, then checks every row. The Create click counts checked
 * rows to size the progress bar and hands the host form and the grid to DoWork. DoWork calls
 * ApiOperations for each checked row, reports a running count and collects ClientResult entries
 * for a ShowReport dialog. RunWorkerCompleted hides the bar and re-enables Create, while Cancel
 * closes with DialogResult.Cancel.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;

using CalneLix.Models;

namespace CalneLix
{
    public partial class ClientCreateConfirm : Form
    {
        /// <summary>
        /// Values are column positions in the grid and must follow the order the columns are added
        /// in InitializeComponent; DoWork reads cells 1 to 5 by raw number in that same order, so
        /// reordering columns means changing both.
        /// </summary>
        public enum ClientColumns
        {
            Checkbox = 0,
            Name = 1,
            FirstName = 2,
            LastName = 3,
            TaxPayerID = 4,
            Email = 5
        };

        private System.Data.DataTable dtClientList = new System.Data.DataTable();
        /// <summary>
        /// Holds the TPClient2 rows the grid is bound to; LoadData replaces it on each call.
        /// </summary>
        private IList<TPClient2> sortedlist = null;
        private List<ClientText> oClients { get; set; }
        /// <summary>
        /// Cancel sets ReturnValue1 to "Cancelled" and ReturnValue2 to empty.
        /// </summary>
        public string ReturnValue1 { get; set; }
        public string ReturnValue2 { get; set; }
        /// <summary>
        /// Typed dynamic, so the members DoWork reads from it (oApiGlobals, oConnect, BaseApiUrl)
        /// are bound at run time, and a missing one throws RuntimeBinderException only when the
        /// worker reaches it.
        /// </summary>
        public dynamic frmLanraFen { get; set; }

        private string[] ClientColumnsHeaders = new string[] { "Name", "Folder Size (KB)", "Email", "Accessed", "notvisible", "notvisible", "notvisible", "notvisible", "notvisible", "notvisible", "Site" };

        /// <summary>
        /// Stores the clients and the host form; the grid itself is filled later by the Load
        /// handler, not here.
        /// </summary>
        public ClientCreateConfirm(List<ClientText> oclients, dynamic frmlanrafen)
        {
            InitializeComponent();
            oClients = oclients;
            frmLanraFen = frmlanrafen;
            // Runs after InitializeComponent because it places a control over the grid's header
            // and sets column read-only flags, which need the grid and its columns to exist.
            AddCheckboxAllToGrid();

            // A null or empty list leaves nothing to create, so Create and the email option are
            // disabled while Cancel stays usable.
            if (oclients == null)
            {
              DisableAll();
            }
            else
            {
                if (oclients.Count == 0)
                   DisableAll();
            }
        }

        private void DisableAll()
        {
            chkSendActEmail.Enabled = false;
            btnAddNewClient.Enabled = false;
        }

        /// <summary>
        /// Sizes the progress bar from the checked rows and starts the worker; it makes no API call
        /// itself.
        /// </summary>
        private void btnAddNewClient_Click(object sender, EventArgs e)
        {
          bool invalidEntries = false;
          string logPath = "";
          int clientsChecked = 0;

          for (int i = 0; i < dgvClientList.RowCount; i++)
          {
            if (dgvClientList.Rows[i].Cells[0].Value != null)
            {
              // ToString then lower-case accepts both a bool true ("True") and the column's string
              // TrueValue "true"; any other value, and null, is not counted.
              if (dgvClientList.Rows[i].Cells[0].Value.ToString().ToLower() == "true")
                clientsChecked++;
              else
                invalidEntries = true;
            }
            else
              invalidEntries = true;
          }

          // Maximum is a row count, not 100, because ProgressChanged puts the worker's running
          // count straight into Value; with 3 checked rows the bar ends at 3 of 3.
          progressBar1.Maximum = clientsChecked;
          progressBar1.Visible = true;
          lblProgress.Visible = true;
          // Must be set before RunWorkerAsync, as ReportProgress throws InvalidOperationException
          // when progress reporting is off.
          backgroundWorker1.WorkerReportsProgress = true;

          // Order matters: DoWork reads the host form from index 0 and the grid from index 1.
          List<dynamic> theList = new List<dynamic>();
          theList.Add(frmLanraFen);
          theList.Add(dgvClientList);

          // Create stays off until the run completes, as a busy worker can not start again.
          btnAddNewClient.Enabled = false;
          backgroundWorker1.RunWorkerAsync(theList);
        }

        /// <summary>
        /// Rebuilds the grid's rows from oClients; the view argument does not change what is
        /// loaded.
        /// </summary>
        public void LoadData(string view = "client")
        {
            // Unbinding comes first because Rows.Clear throws on a data-bound grid.
            dgvClientList.DataSource = null;
            dgvClientList.Rows.Clear();

            // The new list is created before the null check, so with no clients the grid is left
            // unbound and empty.
            sortedlist = new LanraFen.SortableBindingList<TPClient2>();

            if (oClients == null)
                return;

            // Rows are shown in full-name order; OrderBy is stable, so equal names keep their
            // input order.
            var newList = oClients.OrderBy(x => x.TaxPayerFullName).ToList();

            foreach (ClientText item in newList)
            {
                TPClient2 ti = new TPClient2();

                ti.TaxPayerFullName = item.TaxPayerFullName;
                ti.TaxPayerFirstName = item.TaxPayerFirstName;
                ti.TaxPayerLastName = item.TaxPayerLastName;
                ti.TaxPayerID = item.TaxPayerID;
                ti.TaxPayerEmail = item.TaxPayerEmail;

                sortedlist.Add(ti);
            }
            // Binding here creates the rows, so checkbox values can only be set after this, which
            // is why Load checks rows afterwards.
            dgvClientList.DataSource = sortedlist;

            dgvClientList.Invalidate();
        }

        private void label2_Click(object sender, EventArgs e)
        {
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            ReturnValue1 = "Cancelled";
            ReturnValue2 = "";
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// LoadData must run before FlipCheckBoxes, since rows exist only once the list is bound;
        /// every row starts checked to match the header box, which is created checked.
        /// </summary>
        private void ClientCreateConfirm_Load(object sender, EventArgs e)
        {
            LoadData();
            FlipCheckBoxes(true);
        }
        /// <summary>
        /// The header box sits on the checkbox column's header cell (row -1), 3 pixels from the top
        /// and 10 to the right of the cell's left edge.
        /// </summary>
        private void AddCheckboxAllToGrid()
        {
            //need to add a checkbox
            System.Drawing.Rectangle rect = dgvClientList.GetCellDisplayRectangle(0, -1, true);
            rect.Y = 3;
            rect.X = rect.Location.X + 10;
            CheckBox checkboxHeader = new CheckBox();
            checkboxHeader.Name = "checkboxHeader";
            checkboxHeader.Size = new System.Drawing.Size(18, 18);
            checkboxHeader.Location = rect.Location;
            checkboxHeader.Checked = true;
            checkboxHeader.CheckedChanged += new EventHandler(checkboxHeader_CheckedChanged);
            dgvClientList.Controls.Add(checkboxHeader);
            // Only the checkbox and Email columns are editable; Email edits are checked in
            // dgvClientList_CellValidating.
            foreach (DataGridViewColumn c in dgvClientList.Columns)
            {
                if (c.Index.Equals((int)ClientColumns.Checkbox) || c.Index.Equals((int)ClientColumns.Email))
                    c.ReadOnly = false;
                else
                    c.ReadOnly = true;
            }
            dgvClientList.ClearSelection();
        }


        /// <summary>
        /// Copies the header box state into every row's checkbox cell, so unchecking it clears all
        /// rows.
        /// </summary>
        private void checkboxHeader_CheckedChanged(System.Object sender, System.EventArgs e)
        {
            // Looks the box up by the name given in AddCheckboxAllToGrid; indexing [0] throws if
            // that name changes.
            CheckBox headerBox = ((CheckBox)(dgvClientList.Controls.Find("checkboxHeader", true)[0]));
            int index = 0;
            for (int i = 0; i < dgvClientList.RowCount; i++)
            {
                dgvClientList.Rows[i].Cells[(int)ClientColumns.Checkbox].Value = headerBox.Checked;
            }
        }
        /// <summary>
        /// Clears every row's checkbox cell, the same as FlipCheckBoxes(false).
        /// </summary>
        private void TurnOffCheckBoxes()
        {
            for (int i = 0; i < dgvClientList.RowCount; i++)
            {
                dgvClientList.Rows[i].Cells[(int)ClientColumns.Checkbox].Value = false;
            }
        }

        private void dgvClientList_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Keyed on header text, so the designer's "Email" header and this string must match.
            string headerText = dgvClientList.Columns[e.ColumnIndex].HeaderText;
            // Abort validation if cell is not in the Email column.
            if (!headerText.Equals("Email")) return;

            // Confirm that the cell is not empty.
            if (!string.IsNullOrWhiteSpace(e.FormattedValue.ToString()))
            {
              //let's test for valid email.
              if (!Utility.IsValidEmail(e.FormattedValue.ToString()))
              {
                MessageBox.Show("Email is not valid", "Invalid Email",
                      MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Cancelling keeps focus in the cell until the text passes Utility.IsValidEmail or
                // is emptied; an empty email is accepted.
                e.Cancel = true;
              }
            }

        }

        /// <summary>
        /// Walks the grid rows and, for each checked row, runs one create call and possibly one
        /// edit call, producing one ClientResult per checked row.
        /// </summary>
        private void backgroundWorker1_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
          int percentDone = progressBar1.Maximum;

          // apiUrl holds the logged-in user's firm ID from the host form and is passed as the
          // first argument of CreateClientPortalModel.
          int apiUrl = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

          bool bSendActivationEmail = chkSendActEmail.Checked;
          // The create call gets 0 when the email box is checked and -1 when not, while the edit
          // path below uses 1 and 0 for the same choice.
          var bEmailNewAccount = bSendActivationEmail ? 0 : -1;

          List<ClientResult> dataResults = new List<ClientResult>();
          ClientResult clientResult = null;

          string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

          StringBuilder sb = new StringBuilder();
          //decipher work args into constituent part 
          List<dynamic> theList = e.Argument as List<dynamic>;
          var SenderGrid = (DataGridView)theList[1];
          var frmlanrafenWorker = theList[0];

          string accountNumberWorker = frmlanrafenWorker.oConnect.AccountNumber;
          string baseApiUrlWorker = frmlanrafenWorker.BaseApiUrl;
          string usernameWorker = frmlanrafenWorker.oApiGlobals.oUserToken.UserName;
          string preparerNameWorker = frmlanrafenWorker.oConnect.loggedInPreparer;

          // Sets up ApiOperations with the host form's URL, account, user and preparer before any
          // post in the loop.
          ApiOperations.SetBaseApiCall(IntPtr.Zero, baseApiUrlWorker, accountNumberWorker, usernameWorker, preparerNameWorker);

          int clientCompletedCount = 0;
          int i = 0;
          while (i < dgvClientList.RowCount)
          {
            if (dgvClientList.Rows[i].Cells[0].Value != null)
            {
              // Same true test as the click handler, so while the grid is unchanged the rows
              // processed here are the ones counted for the bar.
              if (dgvClientList.Rows[i].Cells[0].Value.ToString().ToLower() == "true")
              {
                //from grid:
                var clientName = dgvClientList.Rows[i].Cells[1].Value.ToString();
                var email = Convert.ToString(dgvClientList.Rows[i].Cells[5].Value);
                var firstname = dgvClientList.Rows[i].Cells[2].Value.ToString();
                var lastname = dgvClientList.Rows[i].Cells[3].Value.ToString();
                var taxpayerid = dgvClientList.Rows[i].Cells[4].Value.ToString();

                var _5lastnumbers = taxpayerid;
                if (taxpayerid.Length == 9)
                {
                  // A nine-character ID keeps its last four characters, e.g. "123456789" becomes
                  // "6789"; IDs of other lengths pass through whole.
                  _5lastnumbers = taxpayerid.Substring(5, 4);
                }

                // An empty portal name from Utility.BuildClientPortalName makes the row a failure
                // below without any API call.
                var clientPortalName = Utility.BuildClientPortalName(firstname, lastname, lastname, _5lastnumbers);
                var login = Utility.BuildClientUserName(firstname, lastname, lastname);

                // The value from Utility.encryptSSN of the full tax payer ID is passed to the
                // create model.
                var parEmailNewAccount = Utility.encryptSSN(taxpayerid);


                // The failure row still counts toward progress, so the bar reaches its maximum
                // even when names are missing.
                if (string.IsNullOrEmpty(clientPortalName))
                {
                  clientResult = new ClientResult();
                  clientResult.Name = clientName;
                  clientResult.ClientPortalName = clientPortalName;
                  clientResult.UserName = login;
                  clientResult.email = email;
                  sb.Clear().Append("Create Failed-Missing: First name:" + firstname + ", Last name" + lastname + ", ID:" + taxpayerid);
                  clientResult.StatusResult = sb.ToString();
                  dataResults.Add(clientResult);
                  clientCompletedCount++;
                  //report progress:
                  backgroundWorker1.ReportProgress(clientCompletedCount);
                }
                else
                {
                  var ApiPostSFPModel = new CreateClientPortalModel(apiUrl, clientPortalName, firstname, lastname, _5lastnumbers, email, login, parEmailNewAccount, bEmailNewAccount, true);

                  //create the client:
                  var clientEditStatus = ApiOperations.PostSFPClient(ApiPostSFPModel);

                  clientResult = new ClientResult();
                  clientResult.Name = clientName;
                  clientResult.ClientPortalName = clientPortalName;
                  clientResult.UserName = login;
                  clientResult.email = email;
                  clientResult.StatusResult = "";

                  // Each status maps to the text shown in ShowReport; a status not listed leaves
                  // StatusResult empty.
                  switch (clientEditStatus)
                  {
                    case ApiOperations.ClientEditStatus.Success:
                      clientResult.StatusResult = "Success";
                      break;

                    case ApiOperations.ClientEditStatus.Failed:
                      clientResult.StatusResult = "Failed";
                      break;

                    // NoClientEditMade is followed by an edit post built from the create model's
                    // values, with ID -1 and the existing login and portal name set to the new
                    // ones.
                    case ApiOperations.ClientEditStatus.NoClientEditMade:
                      clientResult.StatusResult = "Client updated";
                      var newUserModel = new EditClientPortalModel();
                      var eSendEmailActivation = bSendActivationEmail ? 1 : 0;

                      newUserModel.FirmId = ApiPostSFPModel.FirmId;
                      newUserModel.ID = -1;
                      newUserModel.ClientPortalName = ApiPostSFPModel.ClientPortalName;
                      newUserModel.FirstName = ApiPostSFPModel.FirstName;
                      newUserModel.LastName = ApiPostSFPModel.LastName;
                      newUserModel.TaxPayerID = ApiPostSFPModel.TaxPayerID;
                      newUserModel.Email = ApiPostSFPModel.Email;
                      newUserModel.UserName = ApiPostSFPModel.UserName;
                      newUserModel.EncryptedSSN = ApiPostSFPModel.EncryptedSSN;
                      newUserModel.EmailSendNewAccount = eSendEmailActivation;
                      newUserModel.IsConnectUser = ApiPostSFPModel.IsConnectUser;
                      newUserModel.LoginID = ApiPostSFPModel.UserName;
                      newUserModel.ExistingLogin = ApiPostSFPModel.UserName;
                      newUserModel.ExistingPortalName = ApiPostSFPModel.ClientPortalName;
                      newUserModel.BusinessEntity = ApiPostSFPModel.FirstName;
                      newUserModel.EmailSendNewOrganizer = 0;

                      // The edit is sent only when there is an email; without one the row keeps
                      // "Client updated".
                      if (!string.IsNullOrEmpty(ApiPostSFPModel.Email))
                      {
                        var clientEditStatus2 = ApiOperations.PostClient(newUserModel, "edit", "", "y");

                        switch (clientEditStatus2)
                        {
                          case ApiOperations.ClientEditStatus.Success:
                            break;

                          // Only a Failed edit changes the row's text; every other edit result
                          // keeps "Client updated".
                          case ApiOperations.ClientEditStatus.Failed:
                            //there was an error updating the client.. it has been created, though..
                            clientResult.StatusResult = "Failed";
                            break;

                          case ApiOperations.ClientEditStatus.NoClientEditMade:
                            break;

                          case ApiOperations.ClientEditStatus.LoginAlreadyExists:
                            break;

                          case ApiOperations.ClientEditStatus.NoFirmFound:
                            break;
                        }
                      }
                      break;

                    case ApiOperations.ClientEditStatus.LoginAlreadyExists:
                      clientResult.StatusResult = "Client login already exists";
                      break;

                    case ApiOperations.ClientEditStatus.NoFirmFound:
                      clientResult.StatusResult = "No Firm";
                      break;
                  }

                  // Each row that reached the API adds one result and one progress step, so the
                  // final count equals the checked rows processed.
                  dataResults.Add(clientResult);
                  clientCompletedCount++;
                  //report progress:
                  backgroundWorker1.ReportProgress(clientCompletedCount);
                }
              }
            }
            i++;
          }//end while
          // With no checked rows no report is shown and the form stays open.
          if (dataResults.Count > 0)
          {
            using (var stats = new ShowReport(dataResults))
            {
              var result_stats = stats.ShowDialog();
              if (result_stats == DialogResult.OK)
              {
                string val1 = stats.ReturnValue1;
                string val2 = stats.ReturnValue2;
                //user has completed.
                if (this.InvokeRequired)
                {
                  // DialogResult is set on the UI thread through Invoke, and the method returns
                  // without reaching the Close call below.
                  this.Invoke(new Action(() => this.DialogResult = System.Windows.Forms.DialogResult.OK));
                  return;
                }
                else
                  this.DialogResult = System.Windows.Forms.DialogResult.OK;
                // Reached only when no invoke was needed.
                this.Close();
              }
            }
          }


        }

        /// <summary>
        /// Raised on the thread that started the worker, so the bar and label can be updated here.
        /// </summary>
        private void backgroundWorker1_ProgressChanged(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
          progressBar1.Value = e.ProgressPercentage;
          // For 2 done of 5 checked rows the label reads "Progress: 2 of 5".
          lblProgress.Text = "Progress: " + e.ProgressPercentage.ToString() + " of " + progressBar1.Maximum.ToString();
        }

        private void dgvClientList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
          // Header clicks (-1) and every row after the first return here, so only a click on row 0
          // toggles its checkbox.
          if (e.RowIndex > 0 || e.RowIndex == -1) return;
          DataGridView dgv = (DataGridView)sender;
          DataGridViewCell dgvc = dgv[0, e.RowIndex];
          // A null cell is treated as false so the cast below does not fail; the cell then ends up
          // true.
          if (dgvc.Value == null)
            dgvc.Value = false;
          // The cast requires the cell to hold a bool, as FlipCheckBoxes and the header handler
          // write.
          dgvc.Value = !(bool)dgvc.Value;
        }

        /// <summary>
        /// The bar is hidden, and the label keeps "Completed" as the final text, or the error when
        /// the worker failed.
        /// </summary>
        private void backgroundWorker1_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
          progressBar1.Visible = false;
          // Create is enabled again here whether the run succeeded or threw.
          btnAddNewClient.Enabled = true;
          lblProgress.Text = e.Error == null ? "Completed" : "Failed: " + e.Error.Message;
        }

        /// <summary>
        /// Sets every row's checkbox to iSet; Load uses it to check all rows after binding.
        /// </summary>
        private void FlipCheckBoxes(bool iSet)
        {
          for (int i = 0; i < dgvClientList.RowCount; i++)
          {
            dgvClientList.Rows[i].Cells[(int)ClientColumns.Checkbox].Value = iSet;
          }

        }
    }
}

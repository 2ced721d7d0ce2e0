/*
 * Shows the signed-in domain's outgoing exchanges in the summary grid and, for the selected row,
 * its files in the details grid, plus its recipients, message and download code. Data comes from
 * ApiOperations after SetBaseApiCall is primed from the host form. FilterAll narrows
 * dtOutgoingExchange through its DefaultView using the search box and the two combos. The delete,
 * edit-expiration and resend actions each build an OutgoingFile with an APIAction and send it
 * through CallWebAPIForExchange; delete and edit then reload the grid. The constructor fills the
 * combos but not the grid, so the owner must call LoadData to show any rows.
 */
using ApiServices;
using MVCWEBAPI.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace GuestExchange
{
    public partial class FrmOutgoing : DockContent
    {
        private BindingSource bindingSource1 = new BindingSource();
        /// <summary>
        /// Backs the summary grid and is the table FilterAll filters. Each LoadData swaps in a new
        /// table, and its DefaultView starts with no RowFilter.
        /// </summary>
        private DataTable dtOutgoingExchange = new DataTable();
        private DataTable dtOutgoingExchangeFiles = new DataTable();
        private ApiServices.Models.AccountSettings oAccountSettings{ get; set; }

        private GuestExchange oGuestExchange { get; set; }
        private ApiServices.Models.EditClientPortalModel editClientModel { get; set; }
        public string sResultCL;

        /// <summary>
        /// Declared dynamic, so Handle, BaseApiUrl, oApiGlobals, oConnect and Notify are resolved
        /// at run time; a member the passed object lacks throws RuntimeBinderException at the call,
        /// not at compile time.
        /// </summary>
        public dynamic frmLanraFen { get; set; }

        /// <summary>
        /// True while LoadCombos binds the combos. Binding raises SelectedIndexChanged, and the
        /// handlers check this flag so FilterAll does not run on half-built combos.
        /// </summary>
        bool bIsLoading = false;

        /// <summary>
        /// Indexed by the Outgoing enum, so position matters: index 0 is the CreatedBy header
        /// "From". Only the first eight entries become header text; the rest belong to hidden
        /// columns.
        /// </summary>
        private string[] OutgoingHeaders = new string[] { "From", "To", "Uploaded", "Expires", "Status", "Total Files", "Size (KB)", "Download Code", "ID", "ClientIdentifier", "FirmID", "RecipientEmails", "ClientMessage", "LastNotifiedDate", "FolderPath", "noheader" };
        /// <summary>
        /// Indexed by the OutgoingFiles enum; only the first five entries are used as headers.
        /// </summary>
        private string[] OutgoingFilesHeaders = new string[] { "Name", "Downloaded by", "Downloaded", "Expires", "TotalKB", "MetaID", "FilePathLocation", "ExchangeID" };


        /// <summary>
        /// InitializeComponent must run first because setPanelsDefault edits the layout panel's
        /// RowStyles. frmLanraFen must be set before LoadCombos, whose LoadPrepList reads its
        /// connection details.
        /// </summary>
        public FrmOutgoing(object frmLanraFenIn, GuestExchange oGuestExchangeIn)
        {
            InitializeComponent();
            this.frmLanraFen = frmLanraFenIn;
            this.oGuestExchange = oGuestExchangeIn;
            setPanelsDefault();
            LoadCombos();
        }

        /// <summary>
        /// Fetches every outgoing exchange for the user's domain with ClientReadAll, rebuilds the
        /// summary grid's columns from the new table, then sets formats, headers, widths and hidden
        /// columns by Outgoing enum index.
        /// </summary>
        public void LoadData(string view="client")
        {
            string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            // Primes ApiOperations with the host's handle, API URL, account, user and preparer.
            // Every API call in this form is preceded by this call.
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

            List<OutgoingFile> list = ApiOperations.GetOutgoingExchange(DomainName, OutgoingFile.GetPart.ClientReadAll, "");

            //clear grid
            dgvOutgoingSummary.DataSource = null;
            // DataSource is cleared first, then rows and columns, so AutoGenerateColumns rebuilds
            // the columns from the new table and no old columns remain.
            dgvOutgoingSummary.Rows.Clear();
            dgvOutgoingSummary.Columns.Clear();
            this.dgvOutgoingSummary.AutoGenerateColumns = true;
            // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
            // sizes itself to its rows lays itself out without end.

            dtOutgoingExchange = Utility.ToDataTable(list);
            // The grid's columns follow the table's column order, and all the enum-indexed access
            // below relies on that order.
            dgvOutgoingSummary.DataSource = dtOutgoingExchange;

            //format columns
            dgvOutgoingSummary.Columns[2].DefaultCellStyle.Format = "MM/dd/yyyy hh:mm t";
            // Columns 2 and 3 are UploadDate and ExpirationDate. With hh and a single t, a 14:30
            // value shows as 02:30 P. The format only applies when the column holds DateTime
            // values.
            dgvOutgoingSummary.Columns[3].DefaultCellStyle.Format = "MM/dd/yyyy hh:mm t";

            //set headings
            dgvOutgoingSummary.Columns[(int)Outgoing.CreatedBy].HeaderText = OutgoingHeaders[(int)Outgoing.CreatedBy];
            // RecipientName is shown as "To", just as CreatedBy is shown as "From".
            dgvOutgoingSummary.Columns[(int)Outgoing.RecipientName].HeaderText = OutgoingHeaders[(int)Outgoing.RecipientName];
            dgvOutgoingSummary.Columns[(int)Outgoing.UploadDate].HeaderText = OutgoingHeaders[(int)Outgoing.UploadDate];
            dgvOutgoingSummary.Columns[(int)Outgoing.ExpirationDate].HeaderText = OutgoingHeaders[(int)Outgoing.ExpirationDate];
            dgvOutgoingSummary.Columns[(int)Outgoing.Status].HeaderText = OutgoingHeaders[(int)Outgoing.Status];
            dgvOutgoingSummary.Columns[(int)Outgoing.TotalFiles].HeaderText = OutgoingHeaders[(int)Outgoing.TotalFiles];
            dgvOutgoingSummary.Columns[(int)Outgoing.TotalKB].HeaderText = OutgoingHeaders[(int)Outgoing.TotalKB];
            dgvOutgoingSummary.Columns[(int)Outgoing.DownloadCode].HeaderText = OutgoingHeaders[(int)Outgoing.DownloadCode];

            dgvOutgoingSummary.Columns[(int)Outgoing.CreatedBy].Width = 120;
            dgvOutgoingSummary.Columns[(int)Outgoing.RecipientName].Width = 120;
            dgvOutgoingSummary.Columns[(int)Outgoing.UploadDate].Width = 125;
            dgvOutgoingSummary.Columns[(int)Outgoing.ExpirationDate].Width = 125;
            dgvOutgoingSummary.Columns[(int)Outgoing.Status].Width = 125;
            dgvOutgoingSummary.Columns[(int)Outgoing.TotalFiles].Width = 80; ;
            dgvOutgoingSummary.Columns[(int)Outgoing.TotalKB].Width = 80; ;
            dgvOutgoingSummary.Columns[(int)Outgoing.DownloadCode].Width = 100; ;
            // Columns 8 to 15 are hidden but still hold values. The selection handler,
            // LoadFileData and the buttons read ID, RecipientEmails and ClientMessage from these
            // hidden cells.
            dgvOutgoingSummary.Columns[(int)Outgoing.ID].Visible = false;
            dgvOutgoingSummary.Columns[(int)Outgoing.ClientIdentifier].Visible = false;
            dgvOutgoingSummary.Columns[(int)Outgoing.FirmID].Visible = false;
            dgvOutgoingSummary.Columns[(int)Outgoing.RecipientEmails].Visible = false;
            dgvOutgoingSummary.Columns[(int)Outgoing.ClientMessage].Visible = false;
            dgvOutgoingSummary.Columns[(int)Outgoing.LastNotifiedDate].Visible = false;
            dgvOutgoingSummary.Columns[(int)Outgoing.FolderPath].Visible = false;
            // APIAction is index 15, so the table must produce at least 16 columns or this indexer
            // throws ArgumentOutOfRangeException.
            dgvOutgoingSummary.Columns[(int)Outgoing.APIAction].Visible = false;
        }

        /// <summary>
        /// Hooks the editing ComboBox of a grid cell. The handler is removed before it is added, so
        /// a reused editing control never ends up with it attached twice.
        /// </summary>
        private void dgvClientList_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox comboBox = e.Control as ComboBox;
            if (comboBox != null)
            {
                comboBox.SelectedIndexChanged -= new EventHandler(ComboBox_SelectedIndexChanged);
                comboBox.SelectedIndexChanged += new EventHandler(ComboBox_SelectedIndexChanged);

                comboBox.SelectedItem = null;
            }
        }

        /// <summary>
        /// Shows the trimmed choice, then clears the selection. Clearing raises
        /// SelectedIndexChanged again, and the empty-name check stops that second pass when no text
        /// is left.
        /// </summary>
        private void ComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox comboBox = (ComboBox)sender;
            var name = comboBox.Text.Trim();
            if (!String.IsNullOrEmpty(name))
            {
                MessageBox.Show(name);
                // reset
                comboBox.SelectedItem = null;
            }
        }

        /// <summary>
        /// Sorts by a property named at run time through reflection. The name must match a public
        /// property exactly, or GetProperty returns null and GetValue throws. Values must be
        /// comparable with each other. The result is a new list.
        /// </summary>
        public List<ClientListSetup> SortData(List<ClientListSetup> list, string column, bool ascending)
        {
            if (ascending)
                return list.OrderBy(e => e.GetType().GetProperty(column).GetValue(e, null)).ToList();
            return list.OrderByDescending(e => e.GetType().GetProperty(column).GetValue(e, null)).ToList();
        }

        private void dgvClientList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Refilters on every keystroke.
        /// </summary>
        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            FilterAll();
        }

        /// <summary>
        /// Hides the client list and collapses rows 1 and 2, named by ClientSetupPanel, to zero
        /// height.
        /// </summary>
        private void setPanels(bool bSet)
        {
            panelClientList.Visible = bSet;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.ClientList].Height = 0;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.ClientEdit].Height = 0;
        }

        private void setPanelsDefault()
        {
            PanelTop.Visible = true;
            panelClientList.Visible = true;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.Top].SizeType = SizeType.Absolute;
            // The enum value is the height in pixels: Top gives 80, ClientList 240 and ClientEdit
            // 210. These replace the designer's 69, 275 and 249.
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.Top].Height = (int)ClientSetupPanelSize.Top;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.ClientList].SizeType = SizeType.Absolute;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.ClientList].Height = (int)ClientSetupPanelSize.ClientList;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.ClientEdit].SizeType = SizeType.Absolute;
            ZALNETECAccountSetupLayoutPanel.RowStyles[(int)ClientSetupPanel.ClientEdit].Height = (int)ClientSetupPanelSize.ClientEdit;
        }

        #region contextmenu
        /// <summary>
        /// The menu handlers here only forward to a button's PerformClick, so a menu item and its
        /// button share one code path.
        /// </summary>
        private void miEditClient_Click(object sender, EventArgs e)
        {
            btnEditExpiration.PerformClick();
        }

        private void miSendFilesMenu_Click(object sender, EventArgs e)
        {
            btnExportToExcel.PerformClick();
        }

        private void miSendOrgEmail_Click(object sender, EventArgs e)
        {
            btnResendNotification.PerformClick();
        }

        private void miResetPassword_Click(object sender, EventArgs e)
        {
            btnResendNotification.PerformClick();
        }

        private void miDeleteFiles_Click(object sender, EventArgs e)
        {
            btnEditExpiration.PerformClick();
        }

        private void deleteSelectedClientToolStripMenuItem_Click(object sender, EventArgs e)
        {
            btnDeleteOutgoingExchange.PerformClick();
        }

        #endregion

        /// <summary>
        /// Must run only once, because a second call would throw on the duplicate keys in
        /// dictZALNETECSite.
        /// </summary>
        private void LoadCombos()
        {
            // Keeps cbPreparer_SelectedIndexChanged and cbStatus_SelectedIndexChanged from
            // filtering while the DataSources are assigned below.
            bIsLoading = true;
            //load cb
            var strList = LoadPrepList() ?? new List<string>();
            strList.Insert(0, "All Preparers");
            BindingSource source = new BindingSource();
            source.DataSource = strList;

            cbPreparer.DataSource = source;

            // Keys and values are the same text. FilterAll uses the Key, and matches "All" without
            // regard to case.
            dictZALNETECSite.Add("All", "All");
            dictZALNETECSite.Add("Pending Download", "Pending Download");
            dictZALNETECSite.Add("Partial Download", "Partial Download");
            dictZALNETECSite.Add("Downloaded", "Downloaded");
            cbStatus.DataSource = null;
            cbStatus.DataSource = new BindingSource(dictZALNETECSite, null);
            // The items are KeyValuePair<string,string>, which is why FilterAll casts SelectedItem
            // to that type.
            cbStatus.DisplayMember = "Value";
            cbStatus.ValueMember = "Key";
            bIsLoading = false;
        }

        /// <summary>
        /// Column 6 is TotalKB. Its cells are parsed as Int32 so 95 sorts before 120, which a text
        /// compare would reverse. Text that is not an integer throws FormatException, and a null
        /// value throws NullReferenceException.
        /// </summary>
        private void dgvClientList_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            if (e.Column.Index == 6)
            {
                e.SortResult = Int32.Parse(e.CellValue1.ToString()).CompareTo(Int32.Parse(e.CellValue2.ToString()));
                e.Handled = true;
            }
        }
        #region "OUTGOING summary and details"
        private void dgvOutgoingSummary_SelectionChanged(object sender, EventArgs e)
        {
            // MultiSelect is false, so there is at most one selected row; the break makes sure
            // only one LoadFileData call is made.
            foreach (DataGridViewRow row in dgvOutgoingSummary.SelectedRows)
            {
                var CreatedBy = row.Cells[9].Value.ToString();
                // Cells[8] is the hidden ID column in the Outgoing enum.
                var ID = row.Cells[8].Value.ToString();

                LoadFileData(ID, row);
                break;
            }
        }

        private System.Collections.Generic.Dictionary<string, string> dictAccessed = new System.Collections.Generic.Dictionary<string, string>();
        /// <summary>
        /// Status choices for cbStatus, filled once by LoadCombos.
        /// </summary>
        private System.Collections.Generic.Dictionary<string, string> dictZALNETECSite = new System.Collections.Generic.Dictionary<string, string>();

        /// <summary>
        /// Fetches the files sent in one exchange with ClientFilesSent, rebuilds the details grid
        /// the same way LoadData rebuilds the summary, then fills the side panel from the hidden
        /// cells of the given summary row.
        /// </summary>
        public void LoadFileData(string OutgoingExchangeID, DataGridViewRow ExchangeRow)
        {
            string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            List<OutgoingFileFiles> list = ApiOperations.GetOutgoingExchangeFiles(DomainName, OutgoingFile.GetPart.ClientFilesSent, OutgoingExchangeID);

            //clear list
            dgvOutgoingDetails.DataSource = null;
            dgvOutgoingDetails.Rows.Clear();
            dgvOutgoingDetails.Columns.Clear();
            this.dgvOutgoingDetails.AutoGenerateColumns = true;
            // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
            // sizes itself to its rows lays itself out without end.

            // Assign to datatable
            dtOutgoingExchangeFiles = Utility.ToDataTable(list);
            dgvOutgoingDetails.DataSource = dtOutgoingExchangeFiles;

            //format columns
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.DownloadDate].DefaultCellStyle.Format = "MM/dd/yyyy HH:mm tt";

            //set headings
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.FileName].HeaderText = OutgoingFilesHeaders[(int)OutgoingFiles.FileName];
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.DownLoadedBy].HeaderText = OutgoingFilesHeaders[(int)OutgoingFiles.DownLoadedBy];
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.DownloadDate].HeaderText = OutgoingFilesHeaders[(int)OutgoingFiles.DownloadDate];
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.ExpirationDate].HeaderText = OutgoingFilesHeaders[(int)OutgoingFiles.ExpirationDate];
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.TotalKB].HeaderText = OutgoingFilesHeaders[(int)OutgoingFiles.TotalKB];

            dgvOutgoingDetails.Columns[(int)OutgoingFiles.FileName].Width = 150;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.DownLoadedBy].Width = 120;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.DownloadDate].Width = 120;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.ExpirationDate].Width = 120;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.TotalKB].Width = 92;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.FilePathLocation].Visible = false;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.MetaID].Visible = false;
            dgvOutgoingDetails.Columns[(int)OutgoingFiles.ExchangeID].Visible = false;

            // These cells come from the summary row, not from the files list. A cell whose Value
            // is null throws here, while DBNull gives an empty string.
            string CML = ExchangeRow.Cells[(int)Outgoing.ClientMessage].Value.ToString();
            txtMessage.Text = CML;
            string ETo = ExchangeRow.Cells[(int)Outgoing.RecipientEmails].Value.ToString();
            txtMailTo.Text = ETo;
            var DC = ExchangeRow.Cells[(int)Outgoing.DownloadCode].Value.ToString();
            labelDownloadCode.Text = DC;
        }

        /// <summary>
        /// Adds the domain name and posts the change. A notice is shown only when
        /// PostOutgoingExchange returns NoChange, with the text chosen by APIAction; any other
        /// status shows nothing here.
        /// </summary>
        private void CallWebAPIForExchange(OutgoingFile oOutgoingFile)
        {
            // Each caller returns early when CurrentCell is null, so this read always has a
            // current cell.
            var pos = dgvOutgoingSummary.CurrentCell.RowIndex;

                string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                oOutgoingFile.DomainName = DomainName;

                ApiOperations.ClientEditStatus status = ApiOperations.PostOutgoingExchange(oOutgoingFile);
                if (status == ApiOperations.ClientEditStatus.NoChange)
                {
                    switch (oOutgoingFile.APIAction)
                    {
                        case OutgoingFile.GetPart.ClientEditExp:
                            frmLanraFen.Notify("File expiration updated", 2000, this);
                            break;
                        case OutgoingFile.GetPart.ClientDelete:
                            frmLanraFen.Notify("Selected exchange deleted", 2000, this);
                            break;
                        case OutgoingFile.GetPart.ClientSendorgemail:
                            frmLanraFen.Notify("Notification email resent", 2000, this);
                            break;
                    }
                }
        }
        #endregion


        /// <summary>
        /// Asks for confirmation using RecipientName (Cells[1]). On Yes it posts a ClientDelete for
        /// the row's ID (Cells[8]) and reloads the grid.
        /// </summary>
        private void btnDeleteOutgoingExchange_Click(object sender, EventArgs e)
        {
            if (dgvOutgoingSummary.CurrentCell == null) return;
            var pos = dgvOutgoingSummary.CurrentCell.RowIndex;
            var CC = dgvOutgoingSummary.Rows[pos].Cells[1].Value.ToString();
            var ID = dgvOutgoingSummary.Rows[pos].Cells[8].Value.ToString();

            var messageStr = @"Are you sure you want to delete this exchange:" + Environment.NewLine + "   " + CC + Environment.NewLine + "Deleted exchanges cannot be recovered.";

            DialogResult dialogResult = MessageBox.Show(messageStr, "Delete Exchange", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (dialogResult == DialogResult.Yes)
            {
                OutgoingFile oOutgoingFile = new OutgoingFile();
                oOutgoingFile.APIAction = OutgoingFile.GetPart.ClientDelete;
                // Convert.ToInt32 throws FormatException if the ID cell does not hold integer
                // text.
                oOutgoingFile.ID = Convert.ToInt32(ID);
                CallWebAPIForExchange(oOutgoingFile);
                // The reload replaces dtOutgoingExchange, so the grid shows rows without the
                // earlier filter.
                LoadData("client");
            }
        }

        /// <summary>
        /// Cells[3] is ExpirationDate. Its display text is parsed back with the current culture to
        /// seed the FileExpiration dialog. Only an OK result posts ClientEditExp with the new date
        /// and reloads.
        /// </summary>
        private void btnEditExpiration_Click(object sender, EventArgs e)
        {
            if (dgvOutgoingSummary.CurrentCell == null) return;
            var pos = dgvOutgoingSummary.CurrentCell.RowIndex;

            var EXd = dgvOutgoingSummary.Rows[pos].Cells[3].Value.ToString();
            DateTime existDate = Convert.ToDateTime(EXd);

            FileExpiration form = new FileExpiration(existDate);
            DialogResult res = form.ShowDialog(this);
            if (res == DialogResult.Cancel)
            {
                form.Close();
            }else if(res == DialogResult.OK)
            {
                DateTime expireDate = form.expireDateOut;
                form.Close();

                // pos was captured before the modal dialog opened and is reused here to read the
                // row's ID.
                var ID = dgvOutgoingSummary.Rows[pos].Cells[8].Value.ToString();

                OutgoingFile oOutgoingFile = new OutgoingFile();
                oOutgoingFile.APIAction = OutgoingFile.GetPart.ClientEditExp;
                oOutgoingFile.ID = Convert.ToInt32(ID);
                oOutgoingFile.ExpirationDate = expireDate;
                CallWebAPIForExchange(oOutgoingFile);
                LoadData("client");
            }
        }

        /// <summary>
        /// Resends the notice for the current row, but refuses an expired exchange. No reload
        /// follows, unlike delete and edit.
        /// </summary>
        private void btnResendNotification_Click(object sender, EventArgs e)
        {
            if (dgvOutgoingSummary.CurrentCell == null) return;
            var pos = dgvOutgoingSummary.CurrentCell.RowIndex;

            var EXd = dgvOutgoingSummary.Rows[pos].Cells[3].Value.ToString();
            DateTime existDate = Convert.ToDateTime(EXd);

            // DateTime.Today is midnight, so an expiration at today's midnight or earlier is
            // blocked, while one at 15:00 today still passes.
            if(existDate <= DateTime.Today) 
            {
                MessageBox.Show("This exchange has expired. Edit the expiration date before re-sending notification.", "Guest Exchange", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            var ID = dgvOutgoingSummary.Rows[pos].Cells[8].Value.ToString();
            // By the Outgoing enum, Cells 11, 12 and 1 are RecipientEmails, ClientMessage and
            // RecipientName.
            var RE = dgvOutgoingSummary.Rows[pos].Cells[11].Value.ToString();
            var CM = dgvOutgoingSummary.Rows[pos].Cells[12].Value.ToString();
            var RN = dgvOutgoingSummary.Rows[pos].Cells[1].Value.ToString();

            OutgoingFile oOutgoingFile = new OutgoingFile();
            oOutgoingFile.APIAction = OutgoingFile.GetPart.ClientSendorgemail;
            oOutgoingFile.ID = Convert.ToInt32(ID);
            oOutgoingFile.RecipientEmails = RE;
            oOutgoingFile.ClientMessage = CM;
            oOutgoingFile.RecipientName = RN;

            CallWebAPIForExchange(oOutgoingFile);
        }

        private void miDeleteExchange_Click(object sender, EventArgs e)
        {
            btnDeleteOutgoingExchange.PerformClick();
        }

        /// <summary>
        /// Reads the preparer login IDs from the first item of the PreplistSent result. It returns
        /// null when the result is null or empty, and LoadCombos turns that null into an empty
        /// list.
        /// </summary>
        public List<string> LoadPrepList()
        {
            string DomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            List<IncomingFile> list = ApiOperations.GetIncomingExchange(DomainName, IncomingFile.GetPart.PreplistSent, "");
            if (list != null)
            {
                if (list.Count > 0)
                {
                    return list[0].PreplistLoginIDs;
                }
            }
            return null;
        }
        private void cbPreparer_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Skips the work while LoadCombos is binding.
            if (bIsLoading) return;
            string p = cbPreparer.SelectedItem.ToString();
            FilterAll();
        }
        private void cbStatus_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading) return;
            FilterAll();
        }

        /// <summary>
        /// Builds one DataView RowFilter from the search text, the preparer and the status, joined
        /// with "and". With search "smi" and both combos on All, it is "(CreatedBy LIKE '%smi%' or
        /// RecipientName LIKE '%smi%' or RecipientEmails LIKE '%smi%') and CreatedBy &lt;&gt; ''
        /// and Status  &lt;&gt; '' ".
        /// </summary>
        private void FilterAll()
        {
            // SelectedItem is a KeyValuePair because cbStatus is bound to the dictionary.
            string assignedStatus = ((KeyValuePair<string, string>)cbStatus.SelectedItem).Key;
            string strStatus = "";
            if (assignedStatus.ToLower() == "all")
            {
                // "All" keeps only rows whose Status is not empty text.
                strStatus = string.Format("Status  <> '' ", assignedStatus);
            }
            else
            {
                // Picking "Partial Download" gives "Status LIKE '%Partial Download%' ". The key is
                // a fixed string from LoadCombos and is not passed through CleanSearchString.
                strStatus = string.Format("Status LIKE '%{0}%' ", assignedStatus);
            }

            string assigned = cbPreparer.SelectedItem.ToString();
            string strPreparer = "";
            // Matches the "All Preparers" entry that LoadCombos inserts at index 0, without regard
            // to case.
            if (assigned.ToLower() == "all preparers")
            {
                assigned = "all";
                strPreparer = string.Format("CreatedBy <> '' ", assigned);
            }
            else
            {
                strPreparer = string.Format("CreatedBy LIKE '%{0}%' ", Utility.CleanSearchString(assigned));
            }

            // Text made only of spaces passes this check but trims to nothing, which gives LIKE
            // '%%' on all three columns.
            if (!String.IsNullOrEmpty(textBox1.Text))
            {   //use textbox search
                string strTextbox = string.Format("(CreatedBy LIKE '%{0}%' or RecipientName LIKE '%{0}%' or RecipientEmails LIKE '%{0}%')", Utility.CleanSearchString(textBox1.Text.Trim()));
                dtOutgoingExchange.DefaultView.RowFilter = strTextbox + " and " + strPreparer + " and " + strStatus;
            }
            else
            {
                dtOutgoingExchange.DefaultView.RowFilter = strPreparer + " and " + strStatus;
            }
        }

        private void label9_Click(object sender, EventArgs e)
        {

        }

        #region ENUMS
        /// <summary>
        /// The member values are row indexes of ZALNETECAccountSetupLayoutPanel.
        /// </summary>
        private enum ClientSetupPanel
        {
            Top,
            ClientList,
            ClientEdit,
            FilesExpirations,
            RequestDomainChange
        }
        /// <summary>
        /// Pixel heights for the layout rows of the same name. setPanelsDefault applies only Top,
        /// ClientList and ClientEdit.
        /// </summary>
        private enum ClientSetupPanelSize
        {
            Top = 80,
            ClientList = 240,
            ClientEdit = 210,
            FilesExpirations = 320,
            RequestDomainChange = 275
        }

        /// <summary>
        /// Each member's value is both a column index in the summary grid and an index into
        /// OutgoingHeaders. The order must match the table's column order, and the hard-coded
        /// Cells[1], [3], [8], [11] and [12] use the same numbering.
        /// </summary>
        public enum Outgoing
        {
            CreatedBy=0, 
            RecipientName,
            UploadDate,
            ExpirationDate,
            Status,
            TotalFiles,
            TotalKB,
            DownloadCode,
            ID,
            ClientIdentifier,
            FirmID,
            RecipientEmails,
            ClientMessage,
            LastNotifiedDate,
            FolderPath,
            /// <summary>
            /// Index 15, the last column, hidden by LoadData.
            /// </summary>
            APIAction,
        }

        /// <summary>
        /// Each member's value is both a column index in the details grid and an index into
        /// OutgoingFilesHeaders, so the order must match the file table's columns.
        /// </summary>
        public enum OutgoingFiles
        {
            FileName, 
            DownLoadedBy,
            DownloadDate,
            ExpirationDate,
            TotalKB,
            MetaID,
            FilePathLocation,
            ExchangeID,
        }
        #endregion
    }
}

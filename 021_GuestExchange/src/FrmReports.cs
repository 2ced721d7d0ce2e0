/*
 * Shows activity records fetched from an API in a grid, for either clients or employees, and lets
 * the user narrow them by search text and action type. The two-argument constructor sets the
 * layout row heights and fills both combos, but loads no data. Data arrives when the "For" combo
 * changes or when a caller invokes the public LoadData: it fetches a list through ApiOperations,
 * turns it into dtReportList and binds the grid to it. The search box and the action combo then
 * filter that table's DefaultView. Clicking a File location cell passes the row's S3Key and Name
 * to ObroLin.DLLTalk.Trigger.
 */
using MVCWEBAPI.Models;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using System.Data;
using ApiServices;
using ApiServices.Models;

namespace GuestExchange
{
    public partial class FrmReports : DockContent
    {
        /// <summary>
        /// LoadData reads this through dynamic, so the object must expose oApiGlobals, oConnect,
        /// Handle and BaseApiUrl at run time; otherwise the runtime binder throws.
        /// </summary>
        public object frmLanraFen { get; set; }
        public string sResultCL;
        AccountSettings oAccountSettings { get; set; }
        DockContent oGuestExchange { get; set; }
        EmployeeListSetup reportModel { get; set; }
        BindingSource bindingSource1 = new BindingSource();
        /// <summary>
        /// LoadData replaces this table on every successful load, and ApplyFilter sets RowFilter on
        /// its DefaultView, which the bound grid displays.
        /// </summary>
        DataTable dtReportList = new DataTable();
        /// <summary>
        /// Assigning a combo's DataSource raises SelectedIndexChanged; while this flag is true,
        /// both combo handlers return at once instead of filtering or reloading.
        /// </summary>
        bool bIsLoading = false;
        /// <summary>
        /// Indexed by ReportColumns values, so its order must match that enum's order.
        /// </summary>
        string[] ReportColumnsHeaders = {"Name", "File Action", "Date/Time", "File name", "File location",  "ID", "ActionLoginID", "Description", "FirmID", "TransType", "SearchDate", "S3Key"};
        Dictionary<string, string> dictClientTransType = new Dictionary<string, string>();
        Dictionary<string, string> dictEmployeeTransType = new Dictionary<string, string>();
        Dictionary<string, string> dictLoginType = new Dictionary<string, string>();
        public enum ReportColumns
        {
            Name = 0,
            Action,
            Datetime,
            FileName,
            FileLocation,
            ID,
            ActionLoginID,
            Description,
            FirmID,
            TransType,
            SearchDate,
            S3Key         
        }

        /// <summary>
        /// Row indexes in SFPReportLayoutPanel: the designer places PanelTop in row 0 and
        /// panelReportList in row 1.
        /// </summary>
        private enum ReportPanel
        {
            Top = 0,
            ReportList
        }
        /// <summary>
        /// Pixel heights for layout rows; setPanelsDefault reads Top and ReortList.
        /// </summary>
        private enum ReportPanelSize
        {
            Top = 80,
            ReortList = 450, 
            EmployeeEdit = 300,
            FilesExpirations = 320,
            RequestDomainChange = 275
        }
        /// <summary>The window that holds the tab (030's CalneLix opens it as its Reports tab).</summary>
        public FrmReports(object frmLanraFenIn, DockContent oGuestExchangeIn)
        {
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oGuestExchange = oGuestExchangeIn;

            setPanelsDefault();
            LoadCombos();
        }
        /// <summary>
        /// This constructor leaves the combos unbound and frmLanraFen null, so ApplyFilter and
        /// LoadData need the two-argument constructor.
        /// </summary>
        public FrmReports()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The dictionaries are fields that are only added to, so this must run once per instance.
        /// Each combo item is a KeyValuePair&lt;string, string&gt;: it shows Value and returns Key.
        /// </summary>
        private void LoadCombos()
        {
            dictLoginType.Add("Client", "Clients");
            dictLoginType.Add("Firm", "Employees"); 

            dictClientTransType.Add(" ", "Select");
            dictClientTransType.Add("File Upload", "File Upload");
            dictClientTransType.Add("File Download", "File Download");
            dictClientTransType.Add("File Delete", "File Delete");
            dictClientTransType.Add("File Rename", "File Rename");
            dictClientTransType.Add("Folder Delete", "Folder Delete");
            // The "" key yields Action LIKE '%%', which matches every non-null action. The " " key
            // for "Select" is trimmed before filtering, so it also matches every non-null action. The
            // keys must stay distinct, since Dictionary.Add throws on a duplicate.
            dictClientTransType.Add("", "All");

            dictEmployeeTransType.Add(" ", "Select");
            dictEmployeeTransType.Add("ClientLoginEdit", "Edit Client");
            dictEmployeeTransType.Add("ClientLoginDele", "Delete Client");
            dictEmployeeTransType.Add("FirmLoginCreate", "Create Employee");
            dictEmployeeTransType.Add("FirmLoginEdit", "Edit Employee");
            dictEmployeeTransType.Add("FirmLoginDelete", "Delete Employee");
            dictEmployeeTransType.Add("", "All");

            // Keeps the combo handlers from firing while the data sources below are reassigned.
            bIsLoading = true;

            cbDefaultClientView.DataSource = null;
            cbAction.DataSource = null;

            cbDefaultClientView.DataSource = new BindingSource(dictLoginType, null);
            cbDefaultClientView.DisplayMember = "Value";
            cbDefaultClientView.ValueMember = "Key";

            cbAction.DataSource = new BindingSource(dictClientTransType, null);
            cbAction.DisplayMember = "Value";
            cbAction.ValueMember = "Key";

            bIsLoading = false;

        }
        private void miEditClient_Click(object sender, EventArgs e)
        {
            btnOpenFileLocation.PerformClick();
        }

        private void btnOpenFileLocation_Click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Replaces the designer's row heights of 100 and 360 with 80 and 450, both absolute.
        /// </summary>
        private void setPanelsDefault()
        {           
            
            PanelTop.Visible = true;
            panelReportList.Visible = true;

            SFPReportLayoutPanel.RowStyles[(int)ReportPanel.Top].SizeType = SizeType.Absolute;
            SFPReportLayoutPanel.RowStyles[(int)ReportPanel.Top].Height = (int)ReportPanelSize.Top;

            SFPReportLayoutPanel.RowStyles[(int)ReportPanel.ReportList].SizeType = SizeType.Absolute;
            SFPReportLayoutPanel.RowStyles[(int)ReportPanel.ReportList].Height = (int)ReportPanelSize.ReortList;

        }

        private void label3_Click(object sender, EventArgs e)
        {

        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            ApplyFilter();
        }

        /// <summary>
        /// Builds a DataView RowFilter expression. For example, search "smith" with action "File
        /// Upload" gives "(Name LIKE '%smith%' or Filepath LIKE '%smith%' ... ) and (Action LIKE
        /// '%File Upload%' )". The cast needs cbAction to have a selected item.
        /// </summary>
        private void ApplyFilter()
        {
            string searchValue = textBox1.Text.Trim(); 
            string searchAction = ((KeyValuePair<string, string>)cbAction.SelectedItem).Key.Trim();
            string searchAction1 = string.Format("Action LIKE '%{0}%' ", searchAction);
            string filter1 = string.Format("Name LIKE '%{0}%' or Filepath LIKE '%{0}%'  or Filename LIKE '%{0}%'  or searchdate LIKE '%{0}%'", Utility.CleanSearchString(textBox1.Text.Trim()));
            string CombinedFilter = "(" + filter1 + ") and (" + searchAction1 + ")";

            dtReportList.DefaultView.RowFilter = CombinedFilter;
        }

        /// <summary>
        /// A view key of "Client" selects the client action list. Any other key, here "Firm",
        /// selects the employee list and is passed on unchanged to LoadData.
        /// </summary>
        private void cbDefaultClientView_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading)
                return;

            string view = ((KeyValuePair<string, string>)cbDefaultClientView.SelectedItem).Key;
            // The action list is swapped under the flag, so cbAction's handler doesn't filter
            // against a half-replaced list before LoadData runs.
            bIsLoading = true;
            cbAction.DataSource = new BindingSource(view.ToLower() == "client" ? dictClientTransType : dictEmployeeTransType, null);
            bIsLoading = false;
            LoadData(view);

        }
        /// <summary>
        /// The heading label is updated even when the API returns null; in that case the grid keeps
        /// its previous rows.
        /// </summary>
        public void LoadData(String view = "client")
        { 
          // The base API call is set from the host's login data before each fetch.
          string sUserDomain = ((dynamic)frmLanraFen).oApiGlobals.LoggedInUserDomainName;
            ApiOperations.SetBaseApiCall(((dynamic)frmLanraFen).Handle,
                                         ((dynamic)frmLanraFen).BaseApiUrl,
                                         ((dynamic)frmLanraFen).oConnect.AccountNumber,
                                         ((dynamic)frmLanraFen).oApiGlobals.oUserToken.UserName,
                                         ((dynamic)frmLanraFen).oConnect.loggedInPreparer);

            List<ReportList> postResponseItem = ApiOperations.GetReportList(sUserDomain, view);
            if (postResponseItem != null)
            {
                // DataSource is cleared first because a data-bound DataGridView throws on
                // Rows.Clear.
                dgvReportList.DataSource = null;
                dgvReportList.Rows.Clear();
                dgvReportList.Columns.Clear();

                foreach (ReportList item in postResponseItem)
                {
                    bindingSource1.Add(item);
                }

                dgvReportList.AutoGenerateColumns = true;
                // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
                // sizes itself to its rows lays itself out without end.

                dtReportList = Utility.ToDataTable(postResponseItem); ;
                // The new table has no RowFilter, so the text and action already chosen take
                // effect again only on their next change.
                dgvReportList.DataSource = dtReportList;

                // Header text is taken from ReportColumnsHeaders by the same index that picks the
                // column.
                dgvReportList.Columns[(int)ReportColumns.Name].HeaderText = ReportColumnsHeaders[(int)ReportColumns.Name];
                dgvReportList.Columns[(int)ReportColumns.Action].HeaderText = ReportColumnsHeaders[(int)ReportColumns.Action];
                dgvReportList.Columns[(int)ReportColumns.Datetime].HeaderText = ReportColumnsHeaders[(int)ReportColumns.Datetime];
                dgvReportList.Columns[(int)ReportColumns.FileName].HeaderText = ReportColumnsHeaders[(int)ReportColumns.FileName];
                dgvReportList.Columns[(int)ReportColumns.FileLocation].HeaderText = ReportColumnsHeaders[(int)ReportColumns.FileLocation];
                dgvReportList.Columns[(int)ReportColumns.SearchDate].HeaderText = ReportColumnsHeaders[(int)ReportColumns.SearchDate];

                dgvReportList.Columns[(int)ReportColumns.Name].Width = 175;
                dgvReportList.Columns[(int)ReportColumns.Action].Width = 75;
                dgvReportList.Columns[(int)ReportColumns.Datetime].Width = 130;
                dgvReportList.Columns[(int)ReportColumns.FileName].Width = 200;
                dgvReportList.Columns[(int)ReportColumns.FileLocation].Width = 400;


                // The ID and other lookup columns stay in the table for filtering and for the
                // click handler, but are hidden from view.
                dgvReportList.Columns[(int)ReportColumns.ID].Visible = false;
                dgvReportList.Columns[(int)ReportColumns.ActionLoginID].Visible = false;
                dgvReportList.Columns[(int)ReportColumns.Description].Visible = false;
                dgvReportList.Columns[(int)ReportColumns.FirmID].Visible = false;
                dgvReportList.Columns[(int)ReportColumns.TransType].Visible = false;

                dgvReportList.Columns[(int)ReportColumns.SearchDate].Visible = false;
                dgvReportList.Columns[(int)ReportColumns.S3Key].Visible = false;

                // Styling is per row, so it has to run again after each rebind.
                BuildLinks();
            }
            if (view.ToLower() == "client")
            {
                lblClientList.Text = "File Reports for Clients";
            }
            else
            {
                lblClientList.Text = "File Reports for Employees";
            }
        }

        /// <summary>
        /// Rows whose S3Key contains "Users/Clients" get their File location cell underlined and
        /// blue, so it looks like a link. All other rows keep the default style.
        /// </summary>
        private void BuildLinks()
        {
            foreach (DataGridViewRow row in dgvReportList.Rows)
            {
                string filepath = row.Cells[(int)ReportColumns.S3Key].Value.ToString();
                if (filepath.Contains("Users/Clients"))
                {
                    row.Cells[(int)ReportColumns.FileLocation].Style.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Underline, GraphicsUnit.Point, ((byte)(0)));
                    row.Cells[(int)ReportColumns.FileLocation].Style.ForeColor = Color.Blue;
                }
            }
        }

        /// <summary>
        /// The balloon tooltip is attached on focus and on hover. ShowAlways lets it appear even
        /// when the form is not active.
        /// </summary>
        private void textBox1_Enter(object sender, EventArgs e)
        {
            string srh = "Text entered here will search text in columns:  Name, Date/Time, File name and File location ";
            ToolTip searchtipValid = new ToolTip();
            searchtipValid.IsBalloon = true;
            searchtipValid.InitialDelay = 0;
            searchtipValid.ShowAlways = true;

            searchtipValid.SetToolTip(textBox1, srh);
        }

        private void textBox1_MouseHover(object sender, EventArgs e)
        {
            string srh = "Text entered here will search text in columns:  Name, Date/Time, File name and File location ";
            ToolTip searchtipValid = new ToolTip();
            searchtipValid.IsBalloon = true;
            searchtipValid.InitialDelay = 0;
            searchtipValid.ShowAlways = true;

            searchtipValid.SetToolTip(textBox1, srh);
        }

        /// <summary>
        /// Passes the grid itself, not dtReportList, to Utility.LoadExcel.
        /// </summary>
        private void btnExcel_Click(object sender, EventArgs e)
        {
            Utility.LoadExcel(dgvReportList);
        }

        private void cbAction_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading)
                return;

            ApplyFilter();
        }

        /// <summary>
        /// The handler reads CurrentCell and CurrentRow rather than e. A click on any File location
        /// cell with a value fires the trigger, whether or not BuildLinks styled it as a link.
        /// </summary>
        private void dgvReportList_CellClick(object sender, DataGridViewCellEventArgs e)
        {

            if ((dgvReportList.CurrentCell != null) && dgvReportList.CurrentCell.ColumnIndex.Equals((int)ReportColumns.FileLocation))
            {
                if ((dgvReportList.CurrentCell != null) && (dgvReportList.CurrentCell.Value != null))
                {
                    string sFieldValue = dgvReportList.CurrentCell.Value.ToString();
                    string rowClientCompanyName = dgvReportList.CurrentRow.Cells[(int)ReportColumns.Name].Value.ToString();

                    string s3Key = dgvReportList.CurrentRow.Cells[(int)ReportColumns.S3Key].Value.ToString();

                    // Sends "frmreports", the row's S3Key and its Name column.
                    ObroLin.DLLTalk.Trigger("frmreports", s3Key, rowClientCompanyName);

                }
            }
        }

        /// <summary>
        /// Binding, including after LoadData sets DataSource, raises this event; restyling here
        /// keeps the link look on the rows the grid rebuilds.
        /// </summary>
        private void dgvReportList_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            BuildLinks();
        }
    }
}

/*
 * Shows the client portal list in a dockable panel and switches between the list view and a
 * new-client edit view. The constructor sets the default panel layout and loads the combo boxes,
 * but the grid stays empty until LoadData runs. LoadData reads the account settings, fetches the
 * clients through the API, sorts them by portal name and binds them as a DataTable held in
 * dtClientList. It then sets column headers from ClientColumnsHeaders by position and hides the
 * trailing columns. The view switches by showing or hiding panels and by changing the row heights
 * of ZALNETECAccountSetupLayoutPanel.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using LanraFen;
using MVCWEBAPI.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace CalneLix
{

    public partial class FrmClientSetup : DockContent
    {
        /// <summary>
        /// Because this is dynamic, members such as oApiGlobals, BaseApiUrl and oConnect are
        /// resolved at run time, so a missing member throws when it is used, not at compile time.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        private ApiServices.Models.AccountSettings oAccountSettings { get; set; }
        private CalneLix oCalneLix { get; set; }
        private ApiServices.Models.EditClientPortalModel editClientModel { get; set; }

        /// <summary>
        /// InitializeComponent must run first, because setPanelsDefault and LoadCombos use the
        /// controls it creates.
        /// </summary>
        public FrmClientSetup(object frmLanraFenIn,  CalneLix oCalneLixIn)
        {
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oCalneLix = oCalneLixIn;
            setPanelsDefault();
            
            LoadCombos();
        }
        public void LoadData(string view = "client")
        {
            string LoggedInUserDomainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;



            // Account settings are loaded before the grid is built, and chkShowOrganizer shows or
            // hides both the organizer email label and its button.
            oAccountSettings = Utility.LoadAccountSettings(LoggedInUserDomainName, frmLanraFen);
            labelShowOraganizerEmail.Visible = oAccountSettings.chkShowOrganizer;
            btnSendOrganizerEmail.Visible = oAccountSettings.chkShowOrganizer;
            // Runs before GetClientListSetup and passes the host form's handle, base URL, account
            // number, user name and preparer, all read dynamically from frmLanraFen.
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            List<ClientListSetup> clientList  = ApiServices.ApiOperations.GetClientListSetup(LoggedInUserDomainName, "");
            // The DataSource is cleared first because DataGridView throws if Rows.Clear is called
            // while the grid is data-bound.
            dgvClientList.DataSource = null;
            dgvClientList.Rows.Clear();
            dgvClientList.Columns.Clear();
            // Columns are generated from the DataTable's columns, so the indexes used below follow
            // the column order that ToDataTable produces for ClientListSetup.
            dgvClientList.AutoGenerateColumns = true;
            dgvClientList.AutoSize = true;

            //order list by client portal name
            List<ClientListSetup> s = clientList.OrderBy(o => o.ClientPortalName).ToList();

            // Kept in a field so the bound table lives beyond this call.
            dtClientList = Utility.ToDataTable<ClientListSetup>(s);



            //set custom grid settings
            dgvClientList.DataSource = dtClientList;

            // Headers are matched by position: columns 0 to 3 and the last header, index 10
            // ("Site"), are copied. This needs at least eleven grid columns, or indexing throws
            // ArgumentOutOfRangeException.
            dgvClientList.Columns[0].HeaderText = ClientColumnsHeaders[0];
            dgvClientList.Columns[1].HeaderText = ClientColumnsHeaders[1];
            dgvClientList.Columns[2].HeaderText = ClientColumnsHeaders[2];
            dgvClientList.Columns[3].HeaderText = ClientColumnsHeaders[3];
            dgvClientList.Columns[ClientColumnsHeaders.Length - 1].HeaderText = ClientColumnsHeaders[ClientColumnsHeaders.Length - 1];

            // Pixel widths are set only for the four leading columns.
            dgvClientList.Columns[0].Width = 340;
            dgvClientList.Columns[2].Width = 290;
            dgvClientList.Columns[1].Width = 91;
            dgvClientList.Columns[3].Width = 130;

            // Columns 4 to 10 are hidden, so of the eleven headers only the first four show.
            // Column 10 is hidden too, even though it was given a header above.
            dgvClientList.Columns[4].Visible = false;
            dgvClientList.Columns[5].Visible = false;
            dgvClientList.Columns[6].Visible = false;
            dgvClientList.Columns[7].Visible = false;
            dgvClientList.Columns[8].Visible = false;
            dgvClientList.Columns[9].Visible = false;
            dgvClientList.Columns[10].Visible = false;
            // FindStringExact returns -1 if "All" is not in the list, and that index clears the
            // selection.
            cbAccessed.SelectedIndex = cbAccessed.FindStringExact("All");
        }
        /// <summary>
        /// Editing controls are reused between cells, so the handler is removed before it is added
        /// again; otherwise each edit would attach one more copy and fire it repeatedly.
        /// </summary>
        private void dgvClientList_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox cb = e.Control as ComboBox;
            if (cb != null)
            {
                cb.SelectedIndexChanged -= ComboBox_SelectedIndexChanged;
                cb.SelectedIndexChanged += ComboBox_SelectedIndexChanged;
                cb.SelectedItem = null;
            }
        }
        /// <summary>
        /// Setting SelectedItem to null below changes the index again and re-enters this handler.
        /// The empty-text check is what stops that second pass from showing a message once the text
        /// is cleared.
        /// </summary>
        private void ComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cb = (ComboBox)sender;
            string ops = cb.Text.Trim();

            if (!string.IsNullOrEmpty(ops))
            {
                MessageBox.Show(ops);
                cb.SelectedItem = null;
            }
        }
        /// <summary>
        /// Sorts by a property named at run time through reflection, for example SortData(list,
        /// "Email", true). An unknown name makes GetProperty return null, and GetValue then throws
        /// NullReferenceException. A new list is returned and the input is left in its order.
        /// </summary>
        public List<ClientListSetup> SortData(List<ClientListSetup> list, string column, bool ascending)
        {
            return ascending
                ? list.OrderBy(e => e.GetType().GetProperty(column).GetValue(e)).ToList()
                : list.OrderByDescending(e => e.GetType().GetProperty(column).GetValue(e)).ToList();
        }
        private BindingSource bindingSource1 = new BindingSource();


        SortableBindingList<ClientListSetup> sortedClientListSetup = null;

        System.Data.DataTable dtClientList = new System.Data.DataTable();

        /// <summary>
        /// Holds eleven entries, one for each generated grid column; the "notvisible" entries at
        /// indexes 4 to 9 belong to the columns LoadData hides.
        /// </summary>
        string[] ClientColumnsHeaders = new string[] { "Name", "Folder Size (KB)", "Email", "Accessed", "notvisible", "notvisible", "notvisible", "notvisible", "notvisible", "notvisible", "Site" };
        Dictionary<string, string> dictAccessed = new Dictionary<string, string>();
        Dictionary<string, string> dictZALNETECSite = new Dictionary<string, string>();
        private bool bFromClient = false;
        int _previousIndex;
        bool _sortDirection;
        private string cFolder;
        public string sResultCL;
        private string ClientPortalName;
        bool bIsLoading = false;

        private IContainer components = null;
        private Panel MessagesPadding;
        private Panel MessagesPanel;
        private TableLayoutPanel ZALNETECAccountSetupLayoutPanel;
        private Panel panelClientList;
        internal Panel PanelTop;
        private Button btnAddNewClient;
        private Label lblClientList;
        private TextBox textBox1;
        private DataGridView dgvClientList;
        private Panel panelGridMenu;
        private Button btnSendOrganizerEmail;
        private Button btnSendFilesEmail;
        private Button btnResetPassword;
        private Button btnDeleteFiles;
        private Panel panelEditClient;
        private Label lblClientEditNew;
        private GroupBox groupBoxEmailLink;
        private CheckBox chkSendActEmail;
        private RadioButton rdbTradZALNETEC;
        private RadioButton rdbLanraFen;
        private Button ButtonCancel;
        internal TextBox FirstTXT;
        private CheckBox chkSendOrganizer;
        internal TextBox LastTXT;
        internal TextBox EmailTXT;
        internal Label label1;
        internal Label Label13;
        internal TextBox SSNTXT;
        internal TextBox ClientPortalNameTXT;
        internal Label Label12;
        internal GroupBox GroupBox1;
        internal Label Label4;
        internal TextBox EntityTXT;
        internal Label Label10;
        internal Label label2;
        private Button btnOk;
        internal Label Label9;
        internal TextBox UsernameTXT;
        private Panel panelLeft;
        private Panel panelRight;
        private Button btnEditCLient;
        private Label label3;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem miEditClient;
        private ToolStripMenuItem miDeleteFiles;
        private ToolStripMenuItem miResetPassword;
        private ToolStripMenuItem miSendFilesMenu;
        private ToolStripMenuItem miSendOrgEmail;
        private Label MessageLabel;
        private ToolStripMenuItem deleteSelectedClientToolStripMenuItem;
        private Button btnDeleteClient;
        private Label label6;
        private ComboBox cbAccessed;
        private Label labelShowOraganizerEmail;
        private Label label8;
        private Label label7;
        private Label label14;
        private Button btnTestBatchClientCreate;
        private Panel panel1;
        private Label label11;
        private Label label15;
        private Button btnExcel;
        private Button buttonSendBillNotification;
        private Label label16;

        #region "BUTTON CLICKS"

        /// <summary>
        /// Header clicks (row index -1) and the new-row placeholder are ignored before the column
        /// index is cast to ClientColumns. The cast works for any integer, so an index outside the
        /// enum simply matches no case.
        /// </summary>
        private void dgvClientList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == dgvClientList.NewRowIndex || e.RowIndex < 0)
                return;
            ClientColumns columnIndex = (ClientColumns)e.ColumnIndex;
            switch (columnIndex)
            {
                case ClientColumns.PortalName:
                    break;
                case ClientColumns.FolderSize:
                    break;
                case ClientColumns.Email:
                    break;
                case ClientColumns.Accessed:
                    break;
                case ClientColumns.UserLoginID:
                    break;
                case ClientColumns.FirstName:
                    break;
                case ClientColumns.LastName:
                    break;
                case ClientColumns.LoginIDName:
                    break;
                case ClientColumns.PassWord:
                    break;
            }
        }
        /// <summary>
        /// The filter is applied again on every change to the search text.
        /// </summary>
        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            ApplyFilter();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {

        }

        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            
        }
        /// <summary>
        /// setPanels(false) hides everything and zeroes rows 1 and 2, and then only the edit panels
        /// are shown again. Row 1 stays at zero, so the client list stays collapsed while the form
        /// is open.
        /// </summary>
        private void btnAddNewClient_Click(object sender, EventArgs e)
        {
            setPanels(false);
            panelEditClient.Visible = true;
            panelLeft.Visible = true;
            panelRight.Visible = true;
            ZALNETECAccountSetupLayoutPanel.RowStyles[2].Height = 275f;
            lblClientEditNew.Text = "Create ZALNETEC Client";
            int idx = this.dgvClientList.CurrentCell != null ? this.dgvClientList.CurrentCell.RowIndex : -1;
            LoadClientData("");

        }

        #endregion
        /// <summary>
        /// Row 1 is switched to a fixed height: 175 when the layout's horizontal scrollbar is
        /// visible, otherwise 475.
        /// </summary>
        public void SetGridOnResize()
        {
            if (ZALNETECAccountSetupLayoutPanel.HorizontalScroll.Visible)
            {
                ZALNETECAccountSetupLayoutPanel.RowStyles[1].SizeType = SizeType.Absolute;
                ZALNETECAccountSetupLayoutPanel.RowStyles[1].Height = 175f;
            }
            else
            {
                ZALNETECAccountSetupLayoutPanel.RowStyles[1].SizeType = SizeType.Absolute;
                ZALNETECAccountSetupLayoutPanel.RowStyles[1].Height = 475f;
            }
        }
        /// <summary>
        /// Hides or shows all four panels together and collapses rows 1 and 2 to zero height,
        /// leaving their SizeType unchanged; callers then show only the parts they need.
        /// </summary>
        private void setPanels(bool bSet)
        {
            panelClientList.Visible = bSet;
            panelEditClient.Visible = bSet;
            panelLeft.Visible = bSet;
            panelRight.Visible = bSet;
            ZALNETECAccountSetupLayoutPanel.RowStyles[1].Height = 0f;
            ZALNETECAccountSetupLayoutPanel.RowStyles[2].Height = 0f;
        }
        /// <summary>
        /// Restores the list view: the top row is fixed at 70 pixels, row 1 takes 88 percent and
        /// row 2 takes 0 percent. Percent rows share only the space left after the absolute row, so
        /// the edit area collapses.
        /// </summary>
        private void setPanelsDefault()
        {
            PanelTop.Visible = true;
            panelClientList.Visible = true;
            panelEditClient.Visible = false;
            panelLeft.Visible = false;
            panelRight.Visible = false;
            ZALNETECAccountSetupLayoutPanel.RowStyles[0].SizeType = SizeType.Absolute;
            ZALNETECAccountSetupLayoutPanel.RowStyles[0].Height = 70f;
            ZALNETECAccountSetupLayoutPanel.RowStyles[1].SizeType = SizeType.Percent;
            ZALNETECAccountSetupLayoutPanel.RowStyles[1].Height = 88f;
            ZALNETECAccountSetupLayoutPanel.RowStyles[2].SizeType = SizeType.Percent;
            ZALNETECAccountSetupLayoutPanel.RowStyles[2].Height = 0f;

        }
    }
}

using System;
using System.Windows.Forms;
using LanraFen;

namespace CalneLix
{
    public class FrmEpayHistory : WeifenLuo.WinFormsUI.Docking.DockContent
    {
        public string sResultCL;

        #region Variable Declaration
        private System.Windows.Forms.Panel MessagesPadding;
        private System.Windows.Forms.Panel MessagesPanel;
        private System.Windows.Forms.TableLayoutPanel SFPReportLayoutPanel;

        private System.Windows.Forms.Panel panelReportList;
        private System.Windows.Forms.DataGridView dgvEpayHistory;
        private System.Windows.Forms.Panel panelGridMenu;       
        private System.Windows.Forms.Button btnExcel;

        internal System.Windows.Forms.Panel PanelTop;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbPayYear;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbPayStatus;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.Label lblClientList;
        private System.Windows.Forms.Button btnResendBillNotification;

        
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem tsCancelBill;
        private System.Windows.Forms.ToolStripMenuItem tsResendBillNotification;
        private System.Windows.Forms.Button buttonCancelBill;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label7;
        public dynamic frmLanraFen { get; set; }
        private ApiServices.Models.AccountSettings oAccountSettings { get; set; }
        private CalneLix oCalneLix { get; set; }
        private MVCWEBAPI.Models.EpayScreenModel EpayScreenModel { get; set; }

        System.Windows.Forms.BindingSource bindingSource1 = new System.Windows.Forms.BindingSource();
        System.Data.DataTable dtEpayHistory = new System.Data.DataTable();

        bool bIsLoading = false;

        string[] ReportColumnsHeaders = new string[]
        {
            "Name","Date Sent","Amount","Date Paid","Status","Memo","ID","FirmID","UserID","Description","EPayStatusValue", "AmountValue"
        };

        enum ReportPanel
        {
            Top = 0,
            EpayHistoryList = 1
        };

        enum ReportPanelSize
        {
            Top = 70,
            ReortList = 450,
            EmployeeEdit = 300,
            FilesExpirations = 320,
            RequestDomainChange = 275
        }

        public enum ReportColumns
        {
            Name = 0,
            DateSent = 1,
            AmountValue = 2,
            DatePaid = 3,
            Status = 4,
            Memo = 5,
            ID = 6,
            FirmID = 7,
            UserID = 8,
            Description = 9,
            EPayStatusValue = 10,
            Amount = 11
        }

        System.Collections.Generic.Dictionary<string, string> dictPayStatus = new System.Collections.Generic.Dictionary<string, string>();
        System.Collections.Generic.Dictionary<string, string> dictYear = new System.Collections.Generic.Dictionary<string, string>();

        private System.ComponentModel.IContainer components = null;
        #endregion

        public FrmEpayHistory(object frmLanraFenIn, CalneLix oCalneLixIn)
        {
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oCalneLix = oCalneLixIn;

            setPanelsDefault();
            LoadCombos();
        }

        public FrmEpayHistory()
        {
            InitializeComponent();
        }

        private void setPanelsDefault()
        {
            this.PanelTop.Visible = true;
            this.panelReportList.Visible = true;

            SFPReportLayoutPanel.RowStyles[(int)ReportPanel.Top].SizeType = System.Windows.Forms.SizeType.Absolute;
            SFPReportLayoutPanel.RowStyles[(int)ReportPanel.Top].Height = (int)ReportPanelSize.Top;
        }

        private void LoadCombos()
        {
            dictPayStatus.Add("", "All");
            dictPayStatus.Add("Sent", "Sent");
            dictPayStatus.Add("Paid", "Paid");
            dictPayStatus.Add("Cancelled", "Cancelled");

            dictYear.Add("", "All");
            dictYear.Add("2017", "2017");
            dictYear.Add("2018", "2018");
            dictYear.Add("2019", "2019");
            dictYear.Add("2020", "2020");
            dictYear.Add("2021", "2021");

            this.bIsLoading = true;

            this.cbPayStatus.DataSource = null;
            this.cbPayYear.DataSource = null;

            cbPayStatus.DataSource = new System.Windows.Forms.BindingSource(dictPayStatus, null);
            cbPayStatus.DisplayMember = "Value";
            cbPayStatus.ValueMember = "Key";

            cbPayYear.DataSource = new System.Windows.Forms.BindingSource(dictYear, null);
            cbPayYear.DisplayMember = "Value";
            cbPayYear.ValueMember = "Key";

            this.bIsLoading = false;
        }

        private void btnResendBillNotification_Click(object sender, EventArgs e)
        {
            if (dgvEpayHistory.RowCount == 0)
            {
                return;
            }
            int rowIndex = dgvEpayHistory.CurrentCell.RowIndex;
            string userID = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.UserID].Value.ToString();

            if (userID != null)
            {
                string LoggedInUser = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

                string sUserID = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.UserID].Value.ToString();
                string CompanyName = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Name].Value.ToString();
                string BillID = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.ID].Value.ToString();
                string sMemo = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Memo].Value.ToString();
                string sStatus = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Status].Value.ToString().ToLower();
                string amountToPay = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Amount].Value.ToString().ToLower();
                int iFirmID = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

                if (CompanyName.ToLower().Contains("client deleted"))
                {
                    MessageBox.Show("You can't resend a bill notification for a deleted client",
                                               "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                if (sStatus != "cancelled" && sStatus != "paid")
                {
                    ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                    MVCWEBAPI.Models.EpayGetModel oEpay = new MVCWEBAPI.Models.EpayGetModel();
                    oEpay.action = "";
                    oEpay.FirmId = iFirmID;
                    oEpay.UserID = Convert.ToInt32(userID);                    
                    oEpay.amountToPay =  amountToPay;
                    string response = ApiServices.ApiOperations.ResendBillNotification(oEpay);
                    oCalneLix.Notify("Notification has been sent", 2000, this);
                }
                else
                {
                    MessageBox.Show("Cannot Resend notification on cancelled and paid bills",
                                               "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            }
        }

        private void btnExcel_Click(object sender, EventArgs e)
        {
            if (dgvEpayHistory.RowCount == 0)
            {
                return;
            }

            if (Utility.CheckTableCount(dgvEpayHistory, "EpayHistory"))
                return;

            Utility.LoadExcel(dgvEpayHistory);
            LoadData("client");
            ApplyFilter();
        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {
            ApplyFilter();
        }

        #region Filter
        void ApplyFilter()
        {
            string sSearch = textBox1.Text.Trim();
            string sPayCode = ((System.Collections.Generic.KeyValuePair<string, string>)cbPayStatus.SelectedItem).Key;

            string sStatusFilter = "";
            switch (sPayCode.ToLower())
            {
                case "all":
                    sStatusFilter = "EPayStatusValue > -1";
                    break;
                case "not paid":
                    sStatusFilter = "EPayStatusValue = 0";
                    break;
                case "sent":
                    sStatusFilter = "EPayStatusValue = 1";
                    break;
                case "paid":
                    sStatusFilter = "EPayStatusValue = 2";
                    break;
                case "cancelled":
                    sStatusFilter = "EPayStatusValue = 3";
                    break;
                default:
                    sStatusFilter = "EPayStatusValue > -1";
                    break;
            }

            string sFilter = String.Format("Names LIKE '%{0}%' or Memo LIKE '%{0}%'  or Amount LIKE '%{0}%' or CONVERT(DateSent, 'System.String') LIKE '%{0}%'  or CONVERT(DatePaid, 'System.String') LIKE '%{0}%' ", Utility.CleanSearchString(sSearch));

            string filter = "(" + sFilter + ") and (" + sStatusFilter + ")";
            dtEpayHistory.DefaultView.RowFilter = filter;
        }
        #endregion

        public void LoadData(string view = "client")
        {
            string LoggedInUser = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

            int FirmID = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
            MVCWEBAPI.Models.EpayGetModel oEpayGet = new MVCWEBAPI.Models.EpayGetModel();
            oEpayGet.action = "firmusers";
            oEpayGet.FirmId = FirmID;

            System.Collections.Generic.List<MVCWEBAPI.Models.EpayScreenModel> oEpayHistory = ApiServices.ApiOperations.GetEpayHistoryList(oEpayGet);

            if (oEpayHistory != null)
            {                
                dgvEpayHistory.DataSource = null;
                dgvEpayHistory.Rows.Clear();
                dgvEpayHistory.Columns.Clear();
                dgvEpayHistory.AutoGenerateColumns = true;

                // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
                // sizes itself to its rows lays itself out without end.

                dtEpayHistory = Utility.ToDataTable(oEpayHistory);
                dgvEpayHistory.DataSource = dtEpayHistory;

                dgvEpayHistory.Columns[(int)ReportColumns.Amount].DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight;

                dgvEpayHistory.Columns[(int)ReportColumns.Name].HeaderText = ReportColumnsHeaders[(int)ReportColumns.Name];
                dgvEpayHistory.Columns[(int)ReportColumns.DateSent].HeaderText = ReportColumnsHeaders[(int)ReportColumns.DateSent];
                dgvEpayHistory.Columns[(int)ReportColumns.AmountValue].HeaderText = ReportColumnsHeaders[(int)ReportColumns.AmountValue];
                dgvEpayHistory.Columns[(int)ReportColumns.DatePaid].HeaderText = ReportColumnsHeaders[(int)ReportColumns.DatePaid];
                dgvEpayHistory.Columns[(int)ReportColumns.Status].HeaderText = ReportColumnsHeaders[(int)ReportColumns.Status];
                dgvEpayHistory.Columns[(int)ReportColumns.Memo].HeaderText = ReportColumnsHeaders[(int)ReportColumns.Memo];

                dgvEpayHistory.Columns[(int)ReportColumns.AmountValue].DefaultCellStyle.Format = "c" ;

                dgvEpayHistory.Columns[(int)ReportColumns.Name].Width = 175;
                dgvEpayHistory.Columns[(int)ReportColumns.DateSent].Width = 150;
                dgvEpayHistory.Columns[(int)ReportColumns.AmountValue].Width = 100;
                dgvEpayHistory.Columns[(int)ReportColumns.DatePaid].Width = 150;
                dgvEpayHistory.Columns[(int)ReportColumns.Status].Width = 60;
                dgvEpayHistory.Columns[(int)ReportColumns.Memo].Width = 400;

                dgvEpayHistory.Columns[(int)ReportColumns.ID].Visible = false;
                dgvEpayHistory.Columns[(int)ReportColumns.UserID].Visible = false;
                dgvEpayHistory.Columns[(int)ReportColumns.FirmID].Visible = false;
                dgvEpayHistory.Columns[(int)ReportColumns.Description].Visible = false;
                dgvEpayHistory.Columns[(int)ReportColumns.EPayStatusValue].Visible = false;
                dgvEpayHistory.Columns[(int)ReportColumns.Amount].Visible = false;

            }

            if (view.ToLower() == "client")
            {
                lblClientList.Text = "Billing Report";
            }
            else
            {
                lblClientList.Text = "File Reports for Employees";
            }
        }

        private void buttonCancelBill_Click(object sender, EventArgs e)
        {
            if (dgvEpayHistory.RowCount == 0)
            {
                return;
            }
            string LoggedInUser = frmLanraFen.oApiGlobals.LoggedInUserDomainName;

            int rowIndex = dgvEpayHistory.CurrentCell.RowIndex;
            string userID = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.UserID].Value.ToString();
            string CompanyName =  dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Name].Value.ToString();
            string BillID =  dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.ID].Value.ToString();
            string sMemo =  dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Memo].Value.ToString();            
            int iFirmID = frmLanraFen.oApiGlobals.LoggedInUserFirmID;

            if (CompanyName.ToLower().Contains("client deleted"))
            {
                MessageBox.Show("You can't cancel a bill for a deleted client",
                                           "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                string sStatus = dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.Status].Value.ToString().ToLower();
                if (sStatus != "paid")
                {
                    ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                    MVCWEBAPI.Models.EpayScreenModel EpayScreenModel = new MVCWEBAPI.Models.EpayScreenModel();
                    EpayScreenModel.ID = Convert.ToInt32(BillID);
                    EpayScreenModel.FirmId = iFirmID;
                    EpayScreenModel.DatePaid = null;
                    EpayScreenModel.DateSent = DateTime.Now;
                    EpayScreenModel.AmountValue = Convert.ToDecimal(dgvEpayHistory.Rows[rowIndex].Cells[(int)ReportColumns.AmountValue].Value);
                    EpayScreenModel.UserID = Convert.ToInt32(userID);
                    EpayScreenModel.Names = CompanyName;
                    EpayScreenModel.Memo = sMemo;
                    EpayScreenModel.EPayStatusValue = Utility.BillStatusDict.GetValue("Cancelled");
                    MVCWEBAPI.Models.EpayScreenModel response = ApiServices.ApiOperations.PostUpdateEpayHistory(EpayScreenModel);

                    LoadData("client");
                    ApplyFilter();

                    oCalneLix.Notify("Bill is cancelled", 2000, this);
                }
                else
                {
                    MessageBox.Show("You can't cancel a bill that has already been paid",
                                               "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            }
        }

        private void cbPayStatus_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading)
                return;

            ApplyFilter();
        }

        private void textBox1_TextChanged_1(object sender, EventArgs e)
        {
            ApplyFilter();
        }

        public void setTextSearch(string searchtext)
        {
            textBox1.Text = searchtext;
            ApplyFilter();
        }

        private void dgvEpayHistory_ColumnHeaderMouseClick(object sender, System.Windows.Forms.DataGridViewCellMouseEventArgs e)
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.MessagesPadding = new System.Windows.Forms.Panel();
            this.MessagesPanel = new System.Windows.Forms.Panel();
            this.SFPReportLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelReportList = new System.Windows.Forms.Panel();
            this.dgvEpayHistory = new System.Windows.Forms.DataGridView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsCancelBill = new System.Windows.Forms.ToolStripMenuItem();
            this.tsResendBillNotification = new System.Windows.Forms.ToolStripMenuItem();
            this.panelGridMenu = new System.Windows.Forms.Panel();
            this.label7 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.buttonCancelBill = new System.Windows.Forms.Button();
            this.btnResendBillNotification = new System.Windows.Forms.Button();
            this.btnExcel = new System.Windows.Forms.Button();
            this.PanelTop = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.cbPayYear = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cbPayStatus = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.lblClientList = new System.Windows.Forms.Label();
            this.MessagesPadding.SuspendLayout();
            this.MessagesPanel.SuspendLayout();
            this.SFPReportLayoutPanel.SuspendLayout();
            this.panelReportList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvEpayHistory)).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.panelGridMenu.SuspendLayout();
            this.PanelTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // MessagesPadding
            // 
            this.MessagesPadding.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPadding.Controls.Add(this.MessagesPanel);
            this.MessagesPadding.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPadding.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MessagesPadding.Location = new System.Drawing.Point(0, 0);
            this.MessagesPadding.Margin = new System.Windows.Forms.Padding(1);
            this.MessagesPadding.Name = "MessagesPadding";
            this.MessagesPadding.Padding = new System.Windows.Forms.Padding(6);
            this.MessagesPadding.Size = new System.Drawing.Size(861, 665);
            this.MessagesPadding.TabIndex = 18;
            // 
            // MessagesPanel
            // 
            this.MessagesPanel.AutoScroll = true;
            this.MessagesPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.MessagesPanel.Controls.Add(this.SFPReportLayoutPanel);
            this.MessagesPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MessagesPanel.Location = new System.Drawing.Point(6, 6);
            this.MessagesPanel.Name = "MessagesPanel";
            this.MessagesPanel.Size = new System.Drawing.Size(849, 653);
            this.MessagesPanel.TabIndex = 0;
            // 
            // SFPReportLayoutPanel
            // 
            this.SFPReportLayoutPanel.AutoScroll = true;
            this.SFPReportLayoutPanel.AutoSize = true;
            this.SFPReportLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.SFPReportLayoutPanel.ColumnCount = 3;
            this.SFPReportLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18F));
            this.SFPReportLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57F));
            this.SFPReportLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.SFPReportLayoutPanel.Controls.Add(this.panelReportList, 0, 1);
            this.SFPReportLayoutPanel.Controls.Add(this.PanelTop, 0, 0);
            this.SFPReportLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SFPReportLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.SFPReportLayoutPanel.Name = "SFPReportLayoutPanel";
            this.SFPReportLayoutPanel.RowCount = 2;
            this.SFPReportLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75F));
            this.SFPReportLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 360F));
            this.SFPReportLayoutPanel.Size = new System.Drawing.Size(849, 653);
            this.SFPReportLayoutPanel.TabIndex = 0;
            // 
            // panelReportList
            // 
            this.panelReportList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPReportLayoutPanel.SetColumnSpan(this.panelReportList, 3);
            this.panelReportList.Controls.Add(this.dgvEpayHistory);
            this.panelReportList.Controls.Add(this.panelGridMenu);
            this.panelReportList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelReportList.Location = new System.Drawing.Point(3, 78);
            this.panelReportList.Name = "panelReportList";
            this.panelReportList.Size = new System.Drawing.Size(843, 572);
            this.panelReportList.TabIndex = 2;
            // 
            // dgvEpayHistory
            // 
            this.dgvEpayHistory.AllowUserToAddRows = false;
            this.dgvEpayHistory.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
            this.dgvEpayHistory.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvEpayHistory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvEpayHistory.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvEpayHistory.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvEpayHistory.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvEpayHistory.Location = new System.Drawing.Point(0, 0);
            this.dgvEpayHistory.MultiSelect = false;
            this.dgvEpayHistory.Name = "dgvEpayHistory";
            this.dgvEpayHistory.ReadOnly = true;
            this.dgvEpayHistory.RowHeadersVisible = false;
            this.dgvEpayHistory.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvEpayHistory.Size = new System.Drawing.Size(841, 493);
            this.dgvEpayHistory.TabIndex = 0;
            this.dgvEpayHistory.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvEpayHistory_ColumnHeaderMouseClick);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsCancelBill,
            this.tsResendBillNotification});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(198, 48);
            // 
            // tsCancelBill
            // 
            this.tsCancelBill.Name = "tsCancelBill";
            this.tsCancelBill.Size = new System.Drawing.Size(197, 22);
            this.tsCancelBill.Text = "Cancel Bill";
            // 
            // tsResendBillNotification
            // 
            this.tsResendBillNotification.Name = "tsResendBillNotification";
            this.tsResendBillNotification.Size = new System.Drawing.Size(197, 22);
            this.tsResendBillNotification.Text = "Resend Bill Notification";
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.panelGridMenu.Controls.Add(this.label7);
            this.panelGridMenu.Controls.Add(this.label5);
            this.panelGridMenu.Controls.Add(this.buttonCancelBill);
            this.panelGridMenu.Controls.Add(this.btnResendBillNotification);
            this.panelGridMenu.Controls.Add(this.btnExcel);
            this.panelGridMenu.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelGridMenu.Location = new System.Drawing.Point(0, 493);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new System.Drawing.Size(841, 77);
            this.panelGridMenu.TabIndex = 1;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(51, 12);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(56, 13);
            this.label7.TabIndex = 49;
            this.label7.Text = "Cancel Bill";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(167, 12);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(116, 13);
            this.label5.TabIndex = 48;
            this.label5.Text = "Resend Bill Notification";
            // 
            // buttonCancelBill
            // 
            this.buttonCancelBill.Location = new System.Drawing.Point(40, 28);
            this.buttonCancelBill.Name = "buttonCancelBill";
            this.buttonCancelBill.Size = new System.Drawing.Size(75, 23);
            this.buttonCancelBill.TabIndex = 15;
            this.buttonCancelBill.Text = "Cancel";
            this.buttonCancelBill.UseVisualStyleBackColor = true;
            this.buttonCancelBill.Click += new System.EventHandler(this.buttonCancelBill_Click);
            // 
            // btnResendBillNotification
            // 
            this.btnResendBillNotification.Location = new System.Drawing.Point(187, 28);
            this.btnResendBillNotification.Name = "btnResendBillNotification";
            this.btnResendBillNotification.Size = new System.Drawing.Size(75, 23);
            this.btnResendBillNotification.TabIndex = 14;
            this.btnResendBillNotification.Text = "Resend";
            this.btnResendBillNotification.UseVisualStyleBackColor = true;
            this.btnResendBillNotification.Click += new System.EventHandler(this.btnResendBillNotification_Click);
            // 
            // btnExcel
            // 
            this.btnExcel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExcel.Location = new System.Drawing.Point(715, 28);
            this.btnExcel.Name = "btnExcel";
            this.btnExcel.Size = new System.Drawing.Size(103, 23);
            this.btnExcel.TabIndex = 13;
            this.btnExcel.Text = "E&xport to Excel";
            this.btnExcel.UseVisualStyleBackColor = true;
            this.btnExcel.Click += new System.EventHandler(this.btnExcel_Click);
            // 
            // PanelTop
            // 
            this.PanelTop.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.SFPReportLayoutPanel.SetColumnSpan(this.PanelTop, 3);
            this.PanelTop.Controls.Add(this.label2);
            this.PanelTop.Controls.Add(this.cbPayYear);
            this.PanelTop.Controls.Add(this.label1);
            this.PanelTop.Controls.Add(this.cbPayStatus);
            this.PanelTop.Controls.Add(this.label3);
            this.PanelTop.Controls.Add(this.textBox1);
            this.PanelTop.Controls.Add(this.lblClientList);
            this.PanelTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.PanelTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.PanelTop.Location = new System.Drawing.Point(3, 3);
            this.PanelTop.Name = "PanelTop";
            this.PanelTop.Size = new System.Drawing.Size(843, 69);
            this.PanelTop.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(495, 37);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(32, 13);
            this.label2.TabIndex = 48;
            this.label2.Text = "Year:";
            this.label2.Visible = false;
            // 
            // cbPayYear
            // 
            this.cbPayYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPayYear.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbPayYear.FormattingEnabled = true;
            this.cbPayYear.Location = new System.Drawing.Point(531, 34);
            this.cbPayYear.Name = "cbPayYear";
            this.cbPayYear.Size = new System.Drawing.Size(130, 21);
            this.cbPayYear.TabIndex = 47;
            this.cbPayYear.Visible = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(284, 36);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(40, 13);
            this.label1.TabIndex = 46;
            this.label1.Text = "Status:";
            // 
            // cbPayStatus
            // 
            this.cbPayStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbPayStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cbPayStatus.FormattingEnabled = true;
            this.cbPayStatus.Location = new System.Drawing.Point(330, 33);
            this.cbPayStatus.Name = "cbPayStatus";
            this.cbPayStatus.Size = new System.Drawing.Size(130, 21);
            this.cbPayStatus.TabIndex = 45;
            this.cbPayStatus.SelectedIndexChanged += new System.EventHandler(this.cbPayStatus_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(3, 37);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(44, 13);
            this.label3.TabIndex = 44;
            this.label3.Text = "Search:";
            // 
            // textBox1
            // 
            this.textBox1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBox1.Location = new System.Drawing.Point(53, 34);
            this.textBox1.Name = "textBox1";
            this.textBox1.Size = new System.Drawing.Size(190, 20);
            this.textBox1.TabIndex = 43;
            this.textBox1.TextChanged += new System.EventHandler(this.textBox1_TextChanged_1);
            // 
            // lblClientList
            // 
            this.lblClientList.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblClientList.Location = new System.Drawing.Point(3, 2);
            this.lblClientList.Name = "lblClientList";
            this.lblClientList.Size = new System.Drawing.Size(231, 19);
            this.lblClientList.TabIndex = 21;
            this.lblClientList.Text = "Billing Report";
            this.lblClientList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FrmEpayHistory
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(861, 665);
            this.Controls.Add(this.MessagesPadding);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "FrmEpayHistory";
            this.Text = "FrmEpayHistory";
            this.MessagesPadding.ResumeLayout(false);
            this.MessagesPanel.ResumeLayout(false);
            this.MessagesPanel.PerformLayout();
            this.SFPReportLayoutPanel.ResumeLayout(false);
            this.panelReportList.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvEpayHistory)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.panelGridMenu.ResumeLayout(false);
            this.panelGridMenu.PerformLayout();
            this.PanelTop.ResumeLayout(false);
            this.PanelTop.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion

    }
}

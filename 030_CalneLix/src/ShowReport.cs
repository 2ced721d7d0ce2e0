/*
 * Shows a list of ClientResult items in a read-only grid inside a dialog that closes with one
 * button. The constructor builds the controls, stores the list and calls LoadData. LoadData turns
 * the list into a DataTable, binds it, and sets header texts and widths by column position.
 * Closing sets ReturnValue1 to "closed" and DialogResult to OK for the caller.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using LanraFen;

namespace CalneLix
{
    public class ShowReport : Form
    {
        #region local datamembers
        BindingSource bindingSource1 = new BindingSource();
        SortableBindingList<MVCWEBAPI.Models.ClientListSetup> sortedClientListSetup = null;
        DataTable dtClientList = new DataTable();
        string cFolder = "";
        bool bFromClient = false;

        public string sResultCL = "";
        bool bIsLoading = false;
        string ClientPortalName = "";
        /// <summary>
        /// Header texts are applied by position 0 to 4, the same order as the ClientColumns values.
        /// </summary>
        string[] ClientColumnsHeaders = new string[] { "Name", "Portal Name", "User Login Name", "Email", "Status Result" };

        #endregion

        #region public enums
        public enum ClientColumns
        {
            Name = 0,
            PortalName,
            UserName,
            Email,
            StatusResult
        }
        #endregion

        public object frmLanraFen { get; set; }
        private AccountSettings oAccountSettings { get; set; }
        private CalneLix oCalneLix { get; set; }
        private EditClientPortalModel editClientModel { get; set; }
        public string ReturnValue1 { get; set; }
        public string ReturnValue2 { get; set; }
        private int _previousIndex = 0;
        private bool _sortDirection = true;
        List<ClientResult> oClientListSetup = null;
        public ShowReport(List<ClientResult> oclientlistsetup)
        {
            InitializeComponent();
            oClientListSetup = oclientlistsetup;
            LoadData();
        }


        #region Load data
        /// <summary>
        /// Rebuilds the grid from scratch on each call. Columns come from auto-generation over the
        /// DataTable, so the index-based header and width steps need at least five columns in the
        /// table, or indexing them throws.
        /// </summary>
        public void LoadData()
        {
            // The data source is unbound first because clearing the rows of a data-bound grid
            // throws.
            dgvClientList.DataSource = null;
            dgvClientList.Rows.Clear();
            dgvClientList.Columns.Clear();
            dgvClientList.AutoGenerateColumns = true;
            // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
            // sizes itself to its rows lays itself out without end.

            dtClientList = Utility.ToDataTable(oClientListSetup);
            dgvClientList.DataSource = dtClientList;

            dgvClientList.Columns[0].HeaderText = ClientColumnsHeaders[0];
            dgvClientList.Columns[1].HeaderText = ClientColumnsHeaders[1];
            dgvClientList.Columns[2].HeaderText = ClientColumnsHeaders[2];
            dgvClientList.Columns[3].HeaderText = ClientColumnsHeaders[3];
            dgvClientList.Columns[4].HeaderText = ClientColumnsHeaders[4];

            dgvClientList.Columns[0].Width = 255;
            dgvClientList.Columns[1].Width = 250;
            dgvClientList.Columns[2].Width = 130;
            dgvClientList.Columns[3].Width = 140;
            dgvClientList.Columns[4].Width = 330;
        }
        #endregion
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // The button's own DialogResult is Cancel, but this handler runs after it and
            // overwrites it with OK. Escape reaches the same handler through CancelButton.
            ReturnValue1 = "closed";
            ReturnValue2 = "";
            DialogResult = DialogResult.OK;
            this.Close();
        }

        #region Windows Form Designer generated code
        private IContainer components = null;
        private DataGridView dgvClientList;
        private Panel panelGridMenu;
        private Button btnCancel;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The grid fills the space above a 37-pixel bottom panel. Close is anchored to the panel's
        /// right edge. ControlBox is off, so the title bar has no close button.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle alternatingRowStyle = new DataGridViewCellStyle();
            this.dgvClientList = new DataGridView();
            this.panelGridMenu = new Panel();
            this.btnCancel = new Button();
            ((ISupportInitialize)(this.dgvClientList)).BeginInit();
            this.panelGridMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvClientList
            // 
            this.dgvClientList.AllowUserToAddRows = false;
            this.dgvClientList.AllowUserToDeleteRows = false;
            alternatingRowStyle.BackColor = Color.LightGray;
            this.dgvClientList.AlternatingRowsDefaultCellStyle = alternatingRowStyle;
            this.dgvClientList.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvClientList.Dock = DockStyle.Fill;
            this.dgvClientList.EditMode = DataGridViewEditMode.EditOnEnter;
            this.dgvClientList.Location = new Point(0, 0);
            this.dgvClientList.MultiSelect = false;
            this.dgvClientList.Name = "dgvClientList";
            this.dgvClientList.ReadOnly = true;
            this.dgvClientList.RowHeadersVisible = false;
            this.dgvClientList.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvClientList.Size = new Size(845, 475);
            this.dgvClientList.TabIndex = 2;
            // 
            // panelGridMenu
            // 
            this.panelGridMenu.Controls.Add(this.btnCancel);
            this.panelGridMenu.Dock = DockStyle.Bottom;
            this.panelGridMenu.Location = new Point(0, 475);
            this.panelGridMenu.Name = "panelGridMenu";
            this.panelGridMenu.Size = new Size(845, 37);
            this.panelGridMenu.TabIndex = 3;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(758, 6);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 46;
            this.btnCancel.Text = "&Close";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // ShowReport
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(845, 512);
            this.ControlBox = false;
            this.Controls.Add(this.dgvClientList);
            this.Controls.Add(this.panelGridMenu);
            this.MinimizeBox = false;
            this.Name = "ShowReport";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "ZALNETEC Client Report";
            ((ISupportInitialize)(this.dgvClientList)).EndInit();
            this.panelGridMenu.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}

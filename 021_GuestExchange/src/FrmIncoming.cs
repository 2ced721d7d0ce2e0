/*
 * Shows incoming guest exchanges in a dockable window. LoadData fetches the exchange list through
 * ApiServices and binds it to the upper grid, and selecting a row there calls LoadFileData to fill
 * the lower grid with that exchange's files and the sender and message labels. The status and
 * preparer combos and the search box all route into FilterAll, which rebuilds one RowFilter on the
 * summary table's DefaultView. Delete and download actions collect IDs or paths from the selected
 * rows, post or fetch through the API, then reload the summary. Each ApiOperations request is
 * preceded by SetBaseApiCall with values read from frmLanraFen, and the Incoming and IncomingFiles
 * enums supply the column indexes that cells are read by.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MVCWEBAPI.Models;
using ObroLin;
using WeifenLuo.WinFormsUI.Docking;
using ApiServices;
using System.Drawing;

namespace GuestExchange
{
    public partial class FrmIncoming : DockContent
    {      
        public string sResultCL;
        /// <summary>
        /// Typed dynamic, so every member read through it (oApiGlobals, oConnect, BaseApiUrl,
        /// Notify) is resolved at run time; a missing member fails only when that line executes.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        ApiServices.Models.AccountSettings oAccountSettings { get; set; }
        GuestExchange oGuestExchange { get; set; }
        ApiServices.Models.EditClientPortalModel editClientModel { get; set; }
        private BindingSource bindingSource1 = new BindingSource();        
        /// <summary>
        /// Backs the summary grid; LoadData replaces it with a new table on each load, and
        /// FilterAll sets the RowFilter on its DefaultView.
        /// </summary>
        DataTable dtIncomingExchange = new DataTable();
        DataTable dtIncomingExchangeFiles = new DataTable();
        /// <summary>
        /// Set true only while LoadCombos binds the combos, so the SelectedIndexChanged events
        /// raised by that binding return without filtering.
        /// </summary>
        bool bIsLoading = false;
        string[] IncomingHeaders = { "From", "To", "Uploaded", "Status", "Total Files", "Size (kb)", "ID", "FirmID", "SenderEmail", "RecipientEmail", "PreparerMessage", "FolderPath", "noheader" };
        /// <summary>
        /// Only the first five entries become header texts in LoadFileData; indexes 5 to 7 name
        /// columns that are hidden there.
        /// </summary>
        string[] OutgoingFilesHeaders = { "Name", "Downloaded by", "Downloaded", "Expires", "Size (KB)", "MetaID", "FilePathLocation", "ExchangeID" };

        Dictionary<string, string> dictAccessed = new Dictionary<string, string>();
        /// <summary>
        /// Status choices for cbStatus; each key equals its display text, and FilterAll puts the
        /// key into a LIKE pattern. Because it is a Dictionary, calling LoadCombos a second time on
        /// the same form would throw on the duplicate keys.
        /// </summary>
        Dictionary<string, string> dictSFPSite = new Dictionary<string, string>();
        /// <summary>
        /// Keeps the host form and GuestExchange object, then sizes the layout rows and fills the
        /// combos.
        /// </summary>
        public FrmIncoming(object frmLanraFenIn, GuestExchange oGuestExchangeIn)
        {
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oGuestExchange = oGuestExchangeIn;
            // LoadCombos calls the API through frmLanraFen, so the two assignments above must
            // come first.
            setPanelsDefault();
            // LoadCombos makes an API call, so the form already fetches the preparer list here,
            // before the grid is first loaded.
            LoadCombos();


        }

        /// <summary>
        /// Fetches every incoming exchange for the logged-in user's domain and rebinds the summary
        /// grid from scratch; the view argument is not read.
        /// </summary>
        public void LoadData(string view = "client")
        {
            try
            {
                string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                List<IncomingFile> oPList = ApiServices.ApiOperations.GetIncomingExchange(domainName, IncomingFile.GetPart.GetExchange, "");
                // With no list returned the method leaves the grid as it was, including any rows
                // from an earlier load.
                if (oPList == null) { return; }
              
                //initialize the grid control                    
                dgvIncomingSummary.DataSource = null;
                // DataSource is cleared first because Rows.Clear is not allowed on a bound grid;
                // clearing the columns then lets AutoGenerateColumns rebuild them from the new
                // table.
                dgvIncomingSummary.Rows.Clear();
                dgvIncomingSummary.Columns.Clear();
                dgvIncomingSummary.AutoGenerateColumns = true;
                // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
                // sizes itself to its rows lays itself out without end.
                
                dtIncomingExchange = Utility.ToDataTable(oPList);
                // Binding with rows present can raise SelectionChanged, which selects the first
                // exchange and loads its files.
                dgvIncomingSummary.DataSource = dtIncomingExchange;
                // Column 2 is UploadDate; the format shows month/day/year and a 12-hour time with
                // AM/PM.
                dgvIncomingSummary.Columns[2].DefaultCellStyle.Format = "MM/dd/yyyy hh:mm tt";
                dgvIncomingSummary.Columns[0].HeaderText = "From";
                dgvIncomingSummary.Columns[1].HeaderText = "To";
                dgvIncomingSummary.Columns[5].HeaderText = "Size(KB)";
                dgvIncomingSummary.Columns[0].Width  = 200;
                dgvIncomingSummary.Columns[1].Width  = 170;
                dgvIncomingSummary.Columns[2].Width  = 130;
                dgvIncomingSummary.Columns[3].Width  = 130;
                dgvIncomingSummary.Columns[4].Width  = 60;
                dgvIncomingSummary.Columns[5].Width  = 60;
                // Columns 6 to 15 follow the Incoming enum (ID through PrepList) and stay in the
                // table for filtering and cell reads but are hidden; the table must have at least
                // 16 columns or these lines throw into the catch below.
                dgvIncomingSummary.Columns[6].Visible = false;
                dgvIncomingSummary.Columns[7].Visible = false;
                dgvIncomingSummary.Columns[8].Visible = false;
                dgvIncomingSummary.Columns[9].Visible = false;
                dgvIncomingSummary.Columns[10].Visible = false;
                dgvIncomingSummary.Columns[11].Visible = false;
                dgvIncomingSummary.Columns[12].Visible = false;
                dgvIncomingSummary.Columns[13].Visible = false;
                dgvIncomingSummary.Columns[14].Visible = false;
                dgvIncomingSummary.Columns[15].Visible = false;
            }
            catch (Exception ex)
            {
                // Both messages are shown when an inner exception exists, since the outer message
                // alone often just wraps the API failure.
                if (ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + ex.Message + " " + ex.InnerException.Message);
                }
                else
                {
                    MessageBox.Show("Something happened:"  + ex.Message);
                }
            }


        }

        /// <summary>
        /// Attaches the selection handler to a combo editing control; the removal before the add
        /// keeps the handler from stacking when the grid reuses the same control for another cell.
        /// </summary>
        private void dgvClientList_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox comboBox = e.Control as ComboBox;
            if (comboBox != null)
            {
                comboBox.SelectedIndexChanged -= new EventHandler(ComboBox_SelectedIndexChanged);
                comboBox.SelectedIndexChanged += new EventHandler(ComboBox_SelectedIndexChanged);
                // Clearing the selection makes the next pick always raise SelectedIndexChanged,
                // even when the same item is chosen again.
                comboBox.SelectedItem = null;
                
            }
        }

        //This event occurs when you select anything in the Combo-Box of the cell, changes when you scroll the Combo-Box.
        private void ComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing SelectedItem below raises this event again with empty text, and the
            // IsNullOrEmpty check stops that second pass from showing a blank message.
            ComboBox combo = (ComboBox)sender;
            string queryResult = combo.Text.Trim();
            if (!string.IsNullOrEmpty(queryResult))
            {
                MessageBox.Show(queryResult);
                combo.SelectedItem = null;
            }

        }

        /// <summary>
        /// Sorts by a property chosen by name at run time through reflection; column must name a
        /// public property of ClientListSetup exactly, otherwise GetProperty returns null and the
        /// sort throws on the first comparison.
        /// </summary>
        public List<ClientListSetup> SortData(List<ClientListSetup> list, string column, Boolean ascending)
        {
            if (ascending)
            {
                //sort by a column
                return list.OrderBy(e => e.GetType().GetProperty(column).GetValue(e)).ToList();

            }
            else
            {
                //sort by a column descending
                return list.OrderByDescending((e => e.GetType().GetProperty(column).GetValue(e))).ToList();
            }

        }


        private void dgvClientList_CellClick(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Shows or hides the client list panel and collapses layout rows 1 and 2 to zero height
        /// whatever bSet is.
        /// </summary>
        void setPanels(bool bSet)
        {
            panelClientList.Visible = bSet;
            SFPAccountSetupLayoutPanel.RowStyles[1].Height = 0;
            SFPAccountSetupLayoutPanel.RowStyles[2].Height = 0;

        }
        /// <summary>
        /// Restores the three layout rows to fixed pixel heights from ClientSetupPanelSize,
        /// replacing the 69, 320 and 204 set in the designer.
        /// </summary>
        void setPanelsDefault()
        {
            PanelTop.Visible = true;
            panelClientList.Visible = true;
            //set up the panel heights using constants
            //top panel            
            SFPAccountSetupLayoutPanel.RowStyles[0].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[0].Height = (int)ClientSetupPanelSize.Top;

            //clientlist panel
            SFPAccountSetupLayoutPanel.RowStyles[1].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[1].Height = (int)ClientSetupPanelSize.ClientList;

            //client edit panel
            SFPAccountSetupLayoutPanel.RowStyles[2].SizeType = SizeType.Absolute;
            SFPAccountSetupLayoutPanel.RowStyles[2].Height = (int)ClientSetupPanelSize.ClientEdit;

        }
        /// <summary>
        /// Row heights in pixels, cast to int when assigned; only Top, ClientList and ClientEdit
        /// are used in this form.
        /// </summary>
        private enum ClientSetupPanelSize
        {
            Top = 80,
            ClientList = 240,
            ClientEdit = 210,
            FilesExpirations = 320,
            RequestDomainChange = 275
        }

        private enum ClientSetupPanel
        {
            Top,
            ClientList,
            ClientEdit,
            FilesExpirations,
            RequestDomainChange
        }

        private void miSendFilesMenu_Click(object sender, EventArgs e)
        {
            // Routes the menu click through the button so both share one handler.
            btnExportToExcel.PerformClick();
        }

        private void miSendOrgEmail_Click(object sender, EventArgs e)
        {
            
        }

        private void miDeleteFiles_Click(object sender, EventArgs e)
        {
            btnDeleteFiles.PerformClick();
        }

        private void deleteSelectedClientToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }
      
        /// <summary>
        /// Fills the preparer combo from the API list with "All Preparers" first, then the status
        /// combo from dictSFPSite. bIsLoading brackets the binding because assigning DataSource
        /// raises SelectedIndexChanged.
        /// </summary>
        private void LoadCombos()
        {           
            bIsLoading = true;
            //preparers
            List<string> preplist = LoadPrepList() ?? new List<string>();
            // When LoadPrepList returns null the combo still gets a one-item list, so FilterAll
            // always finds a selected item.
            preplist.Insert(0, "All Preparers");
            BindingSource bindingSource = new BindingSource();
            bindingSource.DataSource = preplist;
            cbPreparer.DataSource = bindingSource;

            dictSFPSite.Add("All", "All");
            dictSFPSite.Add("New", "New");
            dictSFPSite.Add("Partial Download", "Partial Download");
            dictSFPSite.Add("Downloaded", "Downloaded");
            dictSFPSite.Add("Expired", "Expired");          
            cbStatus.DataSource = null;
            // A BindingSource over the dictionary yields KeyValuePair items, which is why
            // FilterAll casts SelectedItem to KeyValuePair<string, string>.
            cbStatus.DataSource = new BindingSource(dictSFPSite, null);
            cbStatus.DisplayMember = "Value";
            cbStatus.ValueMember = "Key";

            bIsLoading = false;
        }
                
        private void cbAccessed_SelectedIndexChanged(object sender, EventArgs e)
        {
            
        }

        private void cbSFPSite_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void dgvClientList_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {           

        }

        private void dgvOutgoingSummary_SelectionChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Loads the files of one exchange into the lower grid and fills the From and Message
        /// labels from the given summary row; the row's cells are read by Incoming enum index.
        /// </summary>
        public void LoadFileData(string IncomingExchangeID, DataGridViewRow ExchangeRow)
        {
            string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

            //retrieve the files of the selected exchange
            List<MVCWEBAPI.Models.OutgoingFileFiles> oExFiles = ApiServices.ApiOperations.GetIncomingExchangeFiles(domainName, OutgoingFile.GetPart.GetUploadedFilesByExchangeID, IncomingExchangeID);

            //end of wed api call

            if (oExFiles == null)
            {               
                // On a null result only the file buttons change; the file grid and labels keep
                // whatever the previous exchange showed.
                DisableFileButtons(false);
            }
            else
            {
                // An empty list still rebinds the grid below, so its columns appear with no rows
                // while delete and download are disabled.
                if (oExFiles.Count == 0)
                {                   
                    DisableFileButtons(false);
                }
                else
                {                    
                    DisableFileButtons(true);
                }
                //initialize the grid control
                dgvOutgoingDetails.DataSource = null;
                dgvOutgoingDetails.Rows.Clear();
                dgvOutgoingDetails.Columns.Clear();
                dgvOutgoingDetails.AutoGenerateColumns = true;
                // No AutoSize: the grid fills its panel (Dock = Fill), and under Mono a grid that both fills and
                // sizes itself to its rows lays itself out without end.
                dtIncomingExchangeFiles = Utility.ToDataTable(oExFiles);

                dgvOutgoingDetails.DataSource = dtIncomingExchangeFiles;
                // Column 2 is DownloadDate, shown with the same month/day/year and 12-hour time
                // format as the summary grid.
                dgvOutgoingDetails.Columns[2].DefaultCellStyle.Format = "MM/dd/yyyy hh:mm tt";
                dgvOutgoingDetails.Columns[0].HeaderText = OutgoingFilesHeaders[0];
                dgvOutgoingDetails.Columns[1].HeaderText = OutgoingFilesHeaders[1];
                dgvOutgoingDetails.Columns[2].HeaderText = OutgoingFilesHeaders[2];
                dgvOutgoingDetails.Columns[3].HeaderText = OutgoingFilesHeaders[3];
                dgvOutgoingDetails.Columns[4].HeaderText = OutgoingFilesHeaders[4];
                // DisplayedCells sizes each visible column to the rows currently on screen, not to
                // the whole table.
                dgvOutgoingDetails.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells;
                dgvOutgoingDetails.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells;
                dgvOutgoingDetails.Columns[2].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells;
                dgvOutgoingDetails.Columns[3].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells;
                dgvOutgoingDetails.Columns[4].AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells;
                // MetaID, FilePathLocation and ExchangeID stay in the table because the delete and
                // download handlers read them by IncomingFiles index.
                dgvOutgoingDetails.Columns[6].Visible = false;
                dgvOutgoingDetails.Columns[5].Visible = false;
                dgvOutgoingDetails.Columns[7].Visible = false;
                // Value.ToString throws if the cell is null; PreparerMessage is column 10 and
                // SenderName column 0 of the summary row.
                string labelMessageText = ExchangeRow.Cells[(int)Incoming.PreparerMessage].Value.ToString();
                labelMessage.Text = labelMessageText;
                string lableToText = ExchangeRow.Cells[(int)Incoming.SenderName].Value.ToString();
                labelTo.Text = lableToText;
            }
        }

        /// <summary>
        /// Unbinds and empties the file grid and blanks both labels; FilterAll calls this when no
        /// exchange passes the filter.
        /// </summary>
        private void ClearFileGridAndData()
        {
            dgvOutgoingDetails.DataSource = null;
            dgvOutgoingDetails.Rows.Clear();
            dgvOutgoingDetails.Columns.Clear();

            string labelMessageText =  "";
            labelMessage.Text = labelMessageText;
            string lableToText = "";
            labelTo.Text = lableToText;
        }

        /// <summary>
        /// True enables and false disables, despite the name; covers the exchange button as well as
        /// both file buttons.
        /// </summary>
        private void DisableAllButtons(bool bSet)
        {
            btnDeleteExchange.Enabled = bSet;
            btnDeleteFiles.Enabled = bSet;
            btnDownloadFiles.Enabled = bSet;
        }

        /// <summary>
        /// Same convention as DisableAllButtons but leaves the Delete Exchange button alone.
        /// </summary>
        private void DisableFileButtons(bool bSet)
        {
            btnDeleteFiles.Enabled = bSet;
            btnDownloadFiles.Enabled = bSet;

        }
        /// <summary>
        /// Loads a simple preparer list of logins and returns it 
        /// </summary>
        /// <returns></returns>
        public List<string> LoadPrepList()
        {
            string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

            //retrieve the preparer list
            List<MVCWEBAPI.Models.IncomingFile> oBillingData = ApiServices.ApiOperations.GetIncomingExchange(domainName, IncomingFile.GetPart.PrepListADA, "");

            if(oBillingData != null)
            {
                if(oBillingData.Count > 0)
                {
                    return oBillingData[0].PreplistLoginIDs;
                }
            }
            
            return null;
        }

        /// <summary>
        /// calls the apiservice class for incoming exchange services
        /// </summary> the part value tells the web api controller which 
        /// opertaion to send 
        /// <param name="oIncomingFile"></param>
        private void CallWebAPIForExchange(MVCWEBAPI.Models.IncomingFile oIncomingFile)
        {
            // Every action posted here carries the user's domain, filled in just before the post,
            // so callers set only the action and its arguments.
            string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

            oIncomingFile.DomainName = domainName;

            //post the requested action for the exchange
            ApiServices.ApiOperations.ClientEditStatus ClientEditStatus = ApiServices.ApiOperations.PostIncomingExchange(oIncomingFile);

            //end of wed api call
            if (ClientEditStatus == ApiServices.ApiOperations.ClientEditStatus.APISuccess)
            {
                // A notice is shown only on APISuccess; any other status returns without a
                // message, and the callers reload the grid either way.
                switch (oIncomingFile.APIAction) {
                    // DeleteFolder is the action used for deleting selected files, so its notice
                    // speaks of files.
                    case IncomingFile.GetPart.DeleteFolder:
                        frmLanraFen.Notify("File(s) deleted", 2000, this);
                        break;
                    case IncomingFile.GetPart.DeleteExchange:
                        frmLanraFen.Notify("Selected exchange deleted", 2000, this);
                        break;
                    case IncomingFile.GetPart.UpdateExchange:
                        frmLanraFen.Notify("File(s) downloaded", 2000, this);   
                        break;
                    default: break;
                }
            }
        }


        private void btnDeleteOutgoingExchange_Click(object sender, EventArgs e)
        {          

        }

        private void btnEditExpiration_Click(object sender, EventArgs e)
        {
        }

        private void btnResendNotification_Click(object sender, EventArgs e)
        {
        }



        /// <summary>
        /// The summary grid has MultiSelect off, so there is at most one selected row; the break
        /// makes that explicit and loads files for that row only.
        /// </summary>
        private void dgvIncomingSummary_SelectionChanged(object sender, EventArgs e)
        {
            foreach (DataGridViewRow r in dgvIncomingSummary.SelectedRows)
            {
                // Cell 6 is the exchange ID, passed as a string to the files request.
                string id = r.Cells[(int)Incoming.ID].Value.ToString();
                LoadFileData(id, r);
                break;
            }
        }

        /// <summary>
        /// Deletes the selected files of the current exchange after a Yes/No confirmation, sending
        /// their MetaIDs as one pipe-joined list.
        /// </summary>
        private void btnDeleteFiles_Click(object sender, EventArgs e)
        {
            string sFileList = "";
            foreach (DataGridViewRow r in dgvOutgoingDetails.SelectedRows)
            {
                string MetaID = r.Cells[(int)IncomingFiles.MetaID].Value.ToString();
                // Each ID is followed by a pipe, so rows with MetaIDs 11 and 12 give "11|12|" with
                // a trailing separator.
                sFileList = sFileList + MetaID + "|";
            }
            if (!string.IsNullOrEmpty(sFileList))
            {
                string message = "Are you sure you want to delete the selected file(s)?" + System.Environment.NewLine
                    + "Deleted files and folders cannot be recovered.";
                DialogResult result = MessageBox.Show(message, "Delete File(s)", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (result == DialogResult.Yes)
                {
                    var IfOutgoing = new IncomingFile();
                    IfOutgoing.APIAction = IncomingFile.GetPart.DeleteFolder;
                    IfOutgoing.FileIDList = sFileList;
                    // The post goes out with only APIAction and FileIDList set here;
                    // CallWebAPIForExchange adds the domain.
                    CallWebAPIForExchange(oIncomingFile: IfOutgoing);

                    // Reloading rebinds the summary grid, which reselects a row and refreshes the
                    // file grid through SelectionChanged.
                    LoadData("client");
                }
            }
            else
            {
                MessageBox.Show("Select file(s) to delete.", "Guest Exchange", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Asks for a target folder, turns each selected file row into a download entry with a
        /// local path and storage key, gets temporary credentials for the key prefix, downloads,
        /// then reloads and refilters the summary.
        /// </summary>
        private void btnDownloadFiles_Click(object sender, EventArgs e)
        {
            List<Utility.DownLoadModel> oDownLoadModelList = new List<Utility.DownLoadModel>();
            FolderBrowserDialog folderBrowserDialog1 = new FolderBrowserDialog();
            folderBrowserDialog1.Description = "Please select a folder to save dowloaded file to.";
            string pathSave = "";
            DialogResult result = folderBrowserDialog1.ShowDialog();
            if (result == DialogResult.OK)
            {
                pathSave = folderBrowserDialog1.SelectedPath;
            }
            else
            {
                // Cancelling the folder dialog downloads nothing and just reapplies the current
                // filter.
                FilterAll();
                return;
            }
            string S3KeyPart = "";
            foreach (DataGridViewRow r in dgvOutgoingDetails.SelectedRows)
            {
                // Backslashes become forward slashes so the path can be joined into a storage key;
                // a stored path of \123\abc\ becomes /123/abc/.
                string strPathLocation = r.Cells[(int)IncomingFiles.FilePathLocation].Value.ToString().Replace("\\", "/");
                string strName = r.Cells[(int)IncomingFiles.FileName].Value.ToString();

                //get the store location from teh grid, keeping the file inside the chosen folder
                string localPath = GetLocalStorePath(pathSave, strName);
                // Rows whose name fails the folder check in GetLocalStorePath are skipped silently
                // rather than stopping the whole download.
                if (localPath == null) { continue; }
                string StoreLocation = Utility.getNextFileName(localPath);
                //get the key location from the grid
                string S3DownloadKey = "firms" + strPathLocation + strName;

                //store the S3 Key Part here just to get the firmsKeyPart
                S3KeyPart = strPathLocation;


                Utility.DownLoadModel oDownLoadModel = new Utility.DownLoadModel();
                oDownLoadModel.StoreLocation = StoreLocation;
                oDownLoadModel.S3DownloadKey = S3DownloadKey;
                oDownLoadModel.S3FileName = strName;
                oDownLoadModelList.Add(oDownLoadModel);

            }

            // When every row was skipped, or none was selected, nothing is requested and no notice
            // appears.
            if (oDownLoadModelList.Count > 0)
            {
                string strFirmsKeyPart = S3KeyPart;
                string userName = frmLanraFen.oApiGlobals.LoggedInUserUserName;
                ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
                string domainName = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
                ApiServices.ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber, frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);

                ApiServices.Models.S3TempCredentialsModel model = ApiServices.ApiOperations.GetTempCredentials(strFirmsKeyPart, userName);
                // Without credentials the method returns before downloading, notifying or
                // reloading.
                if(model == null) { return; }
                ObroLin.S3Utilities oS3Utilities = new ObroLin.S3Utilities(model.s3TempCredentials, model.s3bucket);
                // The checkbox is hidden in the designer, so unless it is shown elsewhere this
                // passes false.
                string stringFilesDownloaded = Utility.DownloadFileS3(oDownLoadModelList, oS3Utilities, chkboxShowFileDownload.Checked);

                frmLanraFen.Notify("File(s) downloaded", 2000, this);
                // FilterAll has to follow LoadData because the freshly built table carries no
                // RowFilter, so the combos and search box would otherwise stop applying.
                LoadData(view: "client");
                FilterAll();
            }
        }

        /// <summary>
        /// Builds folder\name and returns it only when that path resolves to a file directly inside
        /// folder; otherwise returns null. Path.GetFileName drops any directory part, so "a/b.pdf"
        /// becomes "b.pdf", and a name ending in a separator yields "" and returns null.
        /// </summary>
        private static string GetLocalStorePath(string folder, string fileName)
        {
            string localName = Path.GetFileName(fileName);
            if (string.IsNullOrEmpty(localName)) { return null; }
            // For folder C:\Out and name report.pdf the target is C:\Out\report.pdf, whose
            // resolved directory C:\Out matches.
            string target = folder + @"\" + localName;
            string targetDir = Path.GetDirectoryName(Path.GetFullPath(target));
            // Two comparisons cover a drive root: for C:\ the trimmed form is "C:" but
            // GetDirectoryName gives "C:\", which matches the untrimmed form. A name of ".."
            // resolves to the parent, whose directory does not match, so it returns null.
            if (!string.Equals(targetDir, Path.GetFullPath(folder).TrimEnd('\\', '/'), StringComparison.OrdinalIgnoreCase)
                && !string.Equals(targetDir, Path.GetFullPath(folder), StringComparison.OrdinalIgnoreCase))
            {
                return null;
            }
            return target;
        }

        private void btnDeleteExchange_Click(object sender, EventArgs e)
        {
            //delete all of the files for this exchange and this exchange itself
            if (dgvIncomingSummary.CurrentCell == null)
            {
            }
            else
            {
                // Uses the current cell's row rather than SelectedRows, so the exchange deleted is
                // the one holding the focus cell.
                int r = dgvIncomingSummary.CurrentCell.RowIndex;
                string Sender = dgvIncomingSummary.Rows[r].Cells[(int)Incoming.SenderName].Value.ToString();
                string ID = dgvIncomingSummary.Rows[r].Cells[(int)Incoming.ID].Value.ToString();
                string message = "Are you sure you want to delete this exchange:"
                    + System.Environment.NewLine + "   "
                    + Sender + System.Environment.NewLine + "Deleted exchanges cannot be recovered.";

                DialogResult result = MessageBox.Show(message, "Delete Exchange", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (result == DialogResult.Yes)
                {
                    //deleteexchange   
                    var IfOutgoing = new IncomingFile();
                    IfOutgoing.APIAction = IncomingFile.GetPart.DeleteExchange;
                    // Convert.ToInt32 throws if the ID cell is not a whole number.
                    IfOutgoing.ID = Convert.ToInt32(ID);
                    CallWebAPIForExchange(oIncomingFile: IfOutgoing);

                    LoadData("client");
                }
            }

        }

        private void miDeleteExchange_Click(object sender, EventArgs e)
        {
            // Menu items forward to the buttons so confirmation and API logic live in one place.
            btnDeleteExchange.PerformClick();
        }

        private void miDeleteFiles_Click_1(object sender, EventArgs e)
        {
            btnDeleteFiles.PerformClick();
        }

        private void miDownloadFiles_Click(object sender, EventArgs e)
        {
            btnDownloadFiles.PerformClick();
        }


        #region combos
        private void cbPreparer_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Skips events raised while LoadCombos binds the combo.
            if (bIsLoading) { return; }
            string cbText = cbPreparer.SelectedItem.ToString();
            FilterAll();
        }


        private void cbStatus_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bIsLoading) { return; }
            FilterAll();
        }

        /// <summary>
        /// Combines the search text, preparer and status choice into one RowFilter on the summary
        /// table's DefaultView, then clears the file side and disables buttons if nothing remains.
        /// With search "abc", preparer prep1 and status New the filter is (SenderName LIKE '%abc%'
        /// or RecipientLoginID LIKE '%abc%') and RecipientLoginID LIKE '%prep1%' and Status LIKE
        /// '%New%'.
        /// </summary>
        private void FilterAll()
        {
            // Returns before touching the combos when no data is loaded yet, which is the case
            // during construction.
            if (dtIncomingExchange.Rows.Count == 0) { return; }
            //statusfilter
            string cbKey = ((KeyValuePair<string, string>)cbStatus.SelectedItem).Key;
            string htmlcbKey = "";
            if (cbKey.ToLower() == "all")
            {
                // The "All" choice becomes a non-empty test, so rows whose Status is empty are
                // left out even under All.
                htmlcbKey = string.Format("Status  <> '' ", cbKey);
            }
            else
            {
                // LIKE with wildcards matches anywhere in the text, so the key "Downloaded" also
                // keeps any status containing that word.
                htmlcbKey = string.Format("Status LIKE '%{0}%' ", cbKey); 
            }

            string cbPrepKey = cbPreparer.SelectedItem.ToString();
            string htmlcbPrepKey = "";
            if (cbPrepKey.ToLower() == "all preparers")
            {
                cbPrepKey = "all";
                // The non-empty test likewise drops rows with an empty RecipientLoginID when All
                // Preparers is chosen.
                htmlcbPrepKey = string.Format("RecipientLoginID <> '' ", cbPrepKey);
            }
            else
            {
                htmlcbPrepKey = string.Format("RecipientLoginID LIKE '%{0}%' ", Utility.CleanSearchString(cbPrepKey));

            }

            if (!string.IsNullOrEmpty(textBox1.Text))
            {
                // The search text is trimmed and passed through Utility.CleanSearchString before
                // being placed inside the quoted LIKE patterns, and it is matched against both
                // sender name and recipient login.
                string htmlFindKey = string.Format("(SenderName LIKE '%{0}%' or RecipientLoginID LIKE '%{0}%')", Utility.CleanSearchString(textBox1.Text.Trim()));
                dtIncomingExchange.DefaultView.RowFilter = htmlFindKey + " and " + htmlcbPrepKey + " and " + htmlcbKey;
            }
            else
            {
                //finally, only search one or all
                dtIncomingExchange.DefaultView.RowFilter = htmlcbPrepKey + " and " + htmlcbKey;
            }

            //this is where we clear out the two grids if the number of rows drops to 0
            if (dtIncomingExchange.DefaultView.Count == 0)
            {
                // With no visible rows the file grid would still show the last exchange, so it is
                // emptied here.
                ClearFileGridAndData();
                DisableAllButtons(false);
            }
            else
            {
                DisableAllButtons(true);
            }
        }
        #endregion combos

        private void textBox1_TextChanged_1(object sender, EventArgs e)
        {
            // Refilters on every keystroke; the filter is rebuilt from all three inputs each time.
            FilterAll();
        }
    }

    public partial class FrmIncoming
    {
        /// <summary>
        /// Column indexes of the summary grid; the order has to match the columns the grid receives
        /// from the exchange list, because cells are read by these numbers.
        /// </summary>
        public enum Incoming
        {
            SenderName,//0
            RecipientLoginID,//1
            UploadDate,//2
            Status,//3
            TotalFiles,//4
            TotalKB,//5
            ID,//6
            FirmID,//7
            SenderEmail,//8
            RecipientEmail,//9
            PreparerMessage,//10
            FolderPath,//11
            APIAction,//12
            DomainName,//13
            FileIDList,//14
            PrepList//15            
        }
    }

    public partial class FrmIncoming
    {
        /// <summary>
        /// Column indexes of the file grid; MetaID, FilePathLocation and FileName are read by these
        /// numbers in the delete and download handlers, so the order must match the file list's
        /// columns.
        /// </summary>
        public enum IncomingFiles
        {
            FileName,//0
            DownLoadedBy,//1
            DownloadDate,//2
            ExpirationDate,//3
            TotalKB,//4
            MetaID,//5
            FilePathLocation,//6
            ExchangeID//7           
        }
    }
}

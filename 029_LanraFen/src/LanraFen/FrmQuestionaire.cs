/*
 * Lets the user pick fillable PDFs and web-form questionnaires returned by the API and send copies
 * into the selected client's area for ApplicationState.TAXYEAR. On Load, two list calls fill two
 * grids. Each row holds a display name, a Send checkbox, a View button and two hidden keys: the
 * listed source key, and a client destination key built from the logged-in domain name and the
 * selected client portal name. View either downloads a PDF using temporary credentials or fetches
 * and shows form HTML. Send gathers the checked rows, asks before overwriting client copies that
 * already exist, checks the firm's Questionnaires feature flag, requests the copy in one call and
 * then unticks both grids. Each group of ApiOperations calls is preceded by SetBaseApiCall, which
 * takes its values from the shared main form in ApplicationState.
 */
using ObroLin;
using System;
using System.Windows.Forms;
using System.IO;
using System.Linq;
using System.Collections.Generic;
using ApiServices.Models;

namespace LanraFen
{
    /// <summary>
    /// Dialog holding both grids. InitializeComponent creates the PDF grid hidden and disabled, and
    /// docks the web-form grid to fill the space above the bottom button panel.
    /// </summary>
    public class FrmQuestionaire: Form
    {
        private System.Windows.Forms.DataGridView QuestionaireGRID;
        private System.Windows.Forms.Button SendBTN;
        private System.Windows.Forms.Button CancelBTN;
        /// <summary>
        /// The designer adds the PDF, Send, Preview, s3key and s3keyclient columns in that order,
        /// and the five-value arrays passed to Rows.Add depend on it. Reordering the columns would
        /// put keys into the wrong cells.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn PDF;
        private System.Windows.Forms.DataGridViewCheckBoxColumn Send;
        private System.Windows.Forms.DataGridViewButtonColumn Preview;
        /// <summary>
        /// Hidden column holding the listed item's own key. View uses it as the download source,
        /// and Send copies it into S3KeyFillable.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn s3key;
        /// <summary>
        /// Hidden column holding the destination key under the client's Documents from Preparer
        /// folder. Send uses it for the existence check and for S3KeyFillableClient.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn s3keyclient;
        private System.Windows.Forms.DataGridView dgvViewWebForms;
        private System.Windows.Forms.Panel panel1;
        /// <summary>
        /// The web-form grid's columns mirror the PDF grid, with WF-suffixed names. The handlers
        /// look cells up by these name strings, so renaming a column also means changing those
        /// lookups.
        /// </summary>
        private System.Windows.Forms.DataGridViewTextBoxColumn Webforms;
        private System.Windows.Forms.DataGridViewCheckBoxColumn SendWF;
        private System.Windows.Forms.DataGridViewButtonColumn PreviewWF;
        private System.Windows.Forms.DataGridViewTextBoxColumn s3keyWF;
        private System.Windows.Forms.DataGridViewTextBoxColumn s3keyclientWF;
        /// <summary>
        /// Designer container, disposed in Dispose when disposing is true.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public FrmQuestionaire()
        {
            InitializeComponent();
        }
        public List<ApiServices.Models.FolderContentModel> oFolderContentList { get; set; }
        /// <summary>
        /// Raw result of the fillable-PDF list call, replaced on each GetQuestionareList run. Grid
        /// rows are copied from it rather than bound to it.
        /// </summary>
        public List<ApiServices.Models.FolderContentModel> oFilablepdfsList { get; set; }
        /// <summary>
        /// Raw result of the web-form list call. A null here means the call returned null, and the
        /// web-form grid is hidden.
        /// </summary>
        public List<ApiServices.Models.FolderContentModel> oWebformsList { get; set; }

        /// <summary>
        /// Also reached by pressing Escape, because the designer sets this button as the form's
        /// CancelButton.
        /// </summary>
        private void CancelBTN_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// The PDF list loads first, and GetWebFormList may then grow QuestionaireGRID by the
        /// web-form grid's height when it hides that grid.
        /// </summary>
        private void FrmQuestionaire_Load(object sender, EventArgs e)
        {
            GetQuestionareList();
            GetWebFormList();
        }

        /// <summary>
        /// Fills QuestionaireGRID from the fillablepdfs/ listing. Each kept item gets a client key
        /// built from the logged-in domain name, the selected client portal name and the item's
        /// file name.
        /// </summary>
        private void GetQuestionareList()
        {
            // Sets the shared API call context (window handle, base URL, account, token user name,
            // preparer) before the list request.
            ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
            string ClientDomain = ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName;
            string appendedPath = "fillablepdfs/";
            // Example: domain D and portal C give firms/D/Users/Clients/C/Documents from
            // Preparer/, and the file name is appended per row.
            string s3KeyClient = "firms/" + ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserDomainName + "/Users/Clients/" +
                ClientDomain + "/Documents from Preparer/";
            oFilablepdfsList = ApiServices.ApiOperations.GetFillablePdfsList( appendedPath);

            // Clearing first means a repeated load does not duplicate rows.
            QuestionaireGRID.Rows.Clear();
            foreach (var item in oFilablepdfsList)
            {
                // Entries whose Name equals their full S3Key get no row. The web-form loop applies
                // the same test.
                if (item.Name != item.S3Key)
                {
                    // Example: S3Key fillablepdfs/W4.pdf shows as W4 in the grid and yields client
                    // key firms/D/Users/Clients/C/Documents from Preparer/W4.pdf.
                    string fileName =  Path.GetFileNameWithoutExtension(item.S3Key);
                    string sFileName = Path.GetFileName(item.S3Key);
                    string s3KeyClientFilled = s3KeyClient + sFileName;

                    // Values go by position: name, unticked Send, button text View, source key,
                    // client key.
                    QuestionaireGRID.Rows.Add(new object[] { fileName, false, "View", item.S3Key, 
                        s3KeyClientFilled });
                }
            }
        }

        /// <summary>
        /// Fills dgvViewWebForms from the webformlist/ listing, with client keys under the portal's
        /// AFF/webforms/ folder. If the list is missing or too short, it hides the grid instead.
        /// </summary>
        private void GetWebFormList()
        {
            ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.BaseApiUrl, 
                ApplicationState.frmLanraFen.oConnect.AccountNumber, 
                ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, 
                ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
            string ClientDomain = ApplicationState.frmLanraFen.oApiGlobals.SelectedClientPortalName;
            string appendedPath = "webformlist/";
            // Example: domain D and portal C give firms/D/Users/Clients/C/AFF/webforms/ as the
            // prefix for each row's client key.
            string s3KeyClient = "firms/" + ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserDomainName + "/Users/Clients/" +
                ClientDomain + "/AFF/webforms/";
            oWebformsList = null;
            oWebformsList = ApiServices.ApiOperations.GetWebFormList(appendedPath);
            if (oWebformsList != null)
            {
                // A list with zero or one entries hides and disables the grid and adds its height
                // plus 5 pixels to QuestionaireGRID. It returns before Rows.Clear, so no rows are
                // rebuilt.
                if (oWebformsList.Count <= 1)
                {
                    dgvViewWebForms.Visible = false;
                    dgvViewWebForms.Enabled = false;
                    QuestionaireGRID.Height = QuestionaireGRID.Height + dgvViewWebForms.Height + 5;
                    return;
                }
            }
            else
            {
                // A null list is handled the same way as a short one: the grid is hidden and
                // disabled, QuestionaireGRID grows, and the method returns.
                dgvViewWebForms.Visible = false;
                dgvViewWebForms.Enabled = false;
                QuestionaireGRID.Height = QuestionaireGRID.Height + dgvViewWebForms.Height + 5;
                return;
            }
            // Reached only when the list has at least two entries. Only entries whose Name differs
            // from their S3Key become rows.
            dgvViewWebForms.Rows.Clear();
            foreach (var item in oWebformsList)
            {
                if (item.Name != item.S3Key)
                {
                    string fileName = Path.GetFileNameWithoutExtension(item.S3Key);
                    string sFileName = Path.GetFileName(item.S3Key);
                    string s3KeyClientFilled = s3KeyClient + sFileName;

                    // Same five-value layout as the PDF grid, matching the Webforms, SendWF,
                    // PreviewWF, s3keyWF and s3keyclientWF order.
                    dgvViewWebForms.Rows.Add(new object[] { fileName, false, "View", item.S3Key,
                        s3KeyClientFilled });
                }
            }
        }
        /// <summary>
        /// Handles View clicks on the PDF grid. Header clicks arrive with RowIndex -1, and
        /// NewRowIndex is also -1 because adding rows is turned off, so both checks stop those
        /// clicks.
        /// </summary>
        private void QuestionaireGRID_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == QuestionaireGRID.NewRowIndex || e.RowIndex < 0)
                return;
            // Columns are found by name, so this keeps working if the designer column order
            // changes.
            if (e.ColumnIndex == QuestionaireGRID.Columns["Preview"].Index)
            {
                var s3KeyClient = QuestionaireGRID.Rows[e.RowIndex].Cells[QuestionaireGRID.Columns["s3keyclient"].Index].Value.ToString();
                // Despite its name, s3KeyClientFilled reads the hidden s3key column (the source
                // key). That value is used both to request credentials and as the download key.
                var s3KeyClientFilled = QuestionaireGRID.Rows[e.RowIndex].Cells[QuestionaireGRID.Columns["s3key"].Index].Value.ToString();

                // GetTempFileName creates an empty .tmp file and returns its path. The download
                // target is the same path with .tmp replaced by .pdf.
                string dwnTempFileName = System.IO.Path.GetTempFileName();
                dwnTempFileName = dwnTempFileName.Replace(".tmp", ".pdf");
                string s3keyfillable = s3KeyClientFilled;
                string userName = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserUserName;
                
                ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.BaseApiUrl, 
                    ApplicationState.frmLanraFen.oConnect.AccountNumber,
                    ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                // Temporary credentials are requested for the source key and the logged-in user
                // name. A null result ends the click without any message.
                ApiServices.Models.S3TempCredentialsModel tempCreds = ApiServices.ApiOperations.GetTempCredentialsFillable(s3keyfillable, userName);
                if (tempCreds == null)
                {
                    return;
                }

                // Builds an S3 helper from the temporary credentials and bucket, then passes
                // DownloadFileS3 a one-entry list pairing the source key with the temp .pdf path.
                ObroLin.S3Utilities s3Utilities = new ObroLin.S3Utilities(tempCreds.s3TempCredentials, tempCreds.s3bucket);
                List<S3UploadDownload.DownLoadModel> DownLoadList = new List<S3UploadDownload.DownLoadModel>();
                DownLoadList.Add(new S3UploadDownload.DownLoadModel { StoreLocation = dwnTempFileName, S3DownloadKey = s3KeyClientFilled });

                string status = S3UploadDownload.DownloadFileS3(DownLoadList, s3Utilities, true);
            }
            else if (e.ColumnIndex == QuestionaireGRID.Columns["Send"].Index)
            {

            }
        }

        /// <summary>
        /// Uploads local files into the folder named by CurrentTableS3Key, then refreshes the files
        /// table. An empty list does nothing at all.
        /// </summary>
        private void UploadFiles(List<string> FileListSend, string CurrentTableS3Key)
        {
            UploadData FileData = null;
            if (FileListSend.Count > 0)
            {
                ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, 
                    ApplicationState.frmLanraFen.oConnect.AccountNumber, 
                    ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, 
                    ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                string currentlLoadedFolderS3Key = CurrentTableS3Key;
                // Plain concatenation with no separator, so the key needs a leading slash.
                // Example: /D/Users/Clients/C/ becomes firmsD/... without one, and
                // firms/D/Users/Clients/C/ with one.
                string fullblockPath = "firms" + currentlLoadedFolderS3Key;
                string userName = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserUserName;
                // If no credentials come back, the method returns before uploading or refreshing.
                ApiServices.Models.S3TempCredentialsModel tempCreds = ApiServices.ApiOperations.GetTempCredentials(fullblockPath, userName);

                if (tempCreds == null)
                {
                    return;
                }
                S3Utilities s3Utilities = new S3Utilities(tempCreds.s3TempCredentials, tempCreds.s3bucket);
                bool isAFF = false;
                // The same full path is passed as both path arguments, with isAFF false and
                // helpers built from the temporary credentials.
                FileData = ApplicationState.frmFiles.UploadFileS3(FileListSend, fullblockPath,
                    ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserDomainName, fullblockPath, isAFF, s3Utilities);
                if (FileData!=null)
                {
                    if (FileData.Status!=-1)
                    {
                    }
                }

                // The refresh lists the folder again using the key without the firms prefix. It
                // runs whatever FileData status came back.
                ApplicationState.frmFiles.PopulateSFPTable(ApplicationState.frmFiles.GetS3FolderContent(currentlLoadedFolderS3Key));
            }

        }
        /// <summary>
        /// Builds one FillablePDF per ticked row from both grids, asking before overwriting
        /// existing client copies. It checks the Questionnaires feature, sends everything in one
        /// copy request, then unticks both grids.
        /// </summary>
        private void SendBTN_Click(object sender, EventArgs e)
        {
            List<FillablePDF> fillablePDFList = new List<FillablePDF>();
            ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.frmLanraFen.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber, ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
            // Walks every row of QuestionaireGRID, including when that grid is hidden. A row is
            // built first and dropped at the checkbox test if unticked.
            foreach (DataGridViewRow cell in QuestionaireGRID.Rows)
            {
                FillablePDF fillablePDF = new FillablePDF();
                string s3keyClient = cell.Cells["s3keyclient"].Value.ToString();
                string s3keyFillable = cell.Cells["s3key"].Value.ToString();
                fillablePDF.S3KeyFillableClient = s3keyClient;
                fillablePDF.S3KeyFillable = s3keyFillable;
                // EditedFormattedValue reflects the box as currently shown, including an
                // uncommitted edit in the current cell. This lets a tick made just before pressing
                // Send count.
                bool chkBoxValue = (bool)cell.Cells["Send"].EditedFormattedValue;
                string fileName;
                if (!chkBoxValue)
                {
                    continue;
                }
                else
                {
                    fileName = Path.GetFileName(s3keyClient);
                    // The existence check inserts the tax year after /AFF/webforms/. Example:
                    // .../AFF/webforms/x.pdf becomes .../AFF/webforms/Y/x.pdf for year Y. A key
                    // without that segment is checked unchanged.
                    string checkDocExistsS3Key = s3keyClient.Replace("/AFF/webforms/", "/AFF/webforms/" + ApplicationState.TAXYEAR + "/");

                    // If the key exists, the user is asked per file. Answering No leaves that row
                    // out, while the other rows still go.
                    bool docExit = ApiServices.ApiOperations.DoesS3KeyExist(checkDocExistsS3Key);
                    if (docExit)
                    {
                        DialogResult dialogResult = MessageBox.Show("This file already exist on Secure File Pro: " + fileName + ". Do you wish to overwrite this file?", "File already exists", MessageBoxButtons.YesNo);
                        if (dialogResult == DialogResult.Yes)
                        {
                            fillablePDFList.Add(fillablePDF);
                        }
                    }
                    else
                    {
                        fillablePDFList.Add(fillablePDF);
                    }

                }
            }
            // Same selection for the web-form grid, reading the WF-suffixed columns.
            foreach (DataGridViewRow row in dgvViewWebForms.Rows)
            {
                FillablePDF fillablePDF = new FillablePDF();
                string s3keyClient = row.Cells["s3keyclientWF"].Value.ToString();
                string s3keyFillable = row.Cells["s3keyWF"].Value.ToString();
                fillablePDF.S3KeyFillableClient = s3keyClient;
                fillablePDF.S3KeyFillable = s3keyFillable;
                bool chkBoxValue = (bool)row.Cells["SendWF"].EditedFormattedValue;
                string fileName;
                if (!chkBoxValue)
                {
                    continue;
                }
                else
                {
                    fileName = Path.GetFileName(s3keyClient);
                    string checkDocExistsS3Key = s3keyClient.Replace("/AFF/webforms/", "/AFF/webforms/" + ApplicationState.TAXYEAR + "/");
                    // Multi-page forms are checked under their first page name. Example:
                    // .../AFF/webforms/Care (Multi Page).html becomes
                    // .../AFF/webforms/Y/Care_page_1.html.
                    checkDocExistsS3Key = checkDocExistsS3Key.Replace(" (Multi Page)", "_page_1");
                    bool docExit = ApiServices.ApiOperations.DoesS3KeyExist(checkDocExistsS3Key);
                    if (docExit)
                    {
                        DialogResult dialogResult = MessageBox.Show("This file already exist on Secure File Pro: " + fileName + ". Do you wish to overwrite this file?", "File already exists", MessageBoxButtons.YesNo);
                        if (dialogResult == DialogResult.Yes)
                        {
                            fillablePDFList.Add(fillablePDF);
                        }
                    }
                    else
                    {
                        fillablePDFList.Add(fillablePDF);
                    }

                }
            }

            // If nothing was ticked, or every overwrite was declined, nothing is sent and the
            // checkboxes stay as they are.
            if (fillablePDFList.Count > 0)
            {
                int firmId = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserFirmID;
                ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, 
                    ApplicationState.frmLanraFen.BaseApiUrl, 
                    ApplicationState.frmLanraFen.oConnect.AccountNumber, 
                    ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, 
                    ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                // The feature flag is checked only after the overwrite prompts. When it is off,
                // the warning returns early and the ticks are kept.
                bool connectQuestionaire = ApiServices.ApiOperations.GetConnectFeatures(firmId.ToString()).Questionnaires;
                if (!connectQuestionaire)
                {
                    MessageBox.Show("Questionnaires are disabled in SecureFilePro. To enable Questionnaires, " +
                        "click on the SFP Settings icon in the upper right corner of the SecureFilePro pane " +
                        "and check the box for Questionnaires on The Connect Features tab.",
                    "Feature disabled",MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                string taxYear = ApplicationState.TAXYEAR;
                // One request carries every selected pair plus the tax year. The reply text is the
                // only success signal.
                string copyResponseMessage = ApiServices.ApiOperations.CopyFillablePdfsByYear(fillablePDFList, taxYear);
                // Success means the reply contains sent successfully, ignoring case. Any other
                // reply is shown to the user word for word.
                if (copyResponseMessage.ToLower().Contains("sent successfully"))
                {
                    ApplicationState.frmLanraFen.Notify("Files Sent", 2000, this);
                }
                else
                {
                    MessageBox.Show(copyResponseMessage, "Questionnaires", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                // Both grids are unticked after either outcome of the copy request.
                foreach (DataGridViewRow row in QuestionaireGRID.Rows)
                {
                    DataGridViewCheckBoxCell chk = (DataGridViewCheckBoxCell)QuestionaireGRID.Rows[row.Index].Cells["Send"];
                    chk.Value = chk.FalseValue;
                }
                foreach (DataGridViewRow row in dgvViewWebForms.Rows)
                {
                    DataGridViewCheckBoxCell chk = (DataGridViewCheckBoxCell)dgvViewWebForms.Rows[row.Index].Cells["SendWF"];
                    chk.Value = chk.FalseValue;
                }
            }
        }
        /// <summary>
        /// Handles View clicks on the web-form grid. The same RowIndex guards skip header clicks.
        /// </summary>
        private void dgvViewWebForms_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == dgvViewWebForms.NewRowIndex || e.RowIndex < 0)
                return;
            if (e.ColumnIndex == dgvViewWebForms.Columns["PreviewWF"].Index)
            {
                var s3KeyClient = dgvViewWebForms.Rows[e.RowIndex].Cells[dgvViewWebForms.Columns["s3keyclientWF"].Index].Value.ToString();
                // As in the PDF grid, s3KeyClientFilled reads the source key column (s3keyWF), and
                // that value is sent to GetHtmlForm.
                var s3KeyClientFilled = dgvViewWebForms.Rows[e.RowIndex].Cells[dgvViewWebForms.Columns["s3keyWF"].Index].Value.ToString();

                string userName = ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserUserName;

                ApiServices.ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.BaseApiUrl, 
                    ApplicationState.frmLanraFen.oConnect.AccountNumber,
                    ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, 
                    ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
                string s3keyfillable = s3KeyClientFilled;
                // A null or empty HTML reply opens nothing. Otherwise a WebBrowser built from the
                // HTML is created and shown.
                string formHtml = ApiServices.ApiOperations.GetHtmlForm(s3keyfillable);
                if (!string.IsNullOrEmpty(formHtml))
                {
                    WebBrowser webBrowser = new WebBrowser(formHtml);
                    webBrowser.Show();
                }
            }
            else if (e.ColumnIndex == dgvViewWebForms.Columns["SendWF"].Index)
            {

            }
        }

        /// <summary>
        /// Returns the same fixed HTML page on every call: inline CSS and one static table of
        /// labelled text inputs. Nothing from the grids or the API is inserted.
        /// </summary>
        public string LoadHTML()
        {
            System.Text.StringBuilder htmlString = new System.Text.StringBuilder();
            htmlString.Append("<!DOCTYPE html>");
            htmlString.Append("<html>");
            htmlString.Append("<head>");
            htmlString.Append("    <meta charset=\"utf-8\" />");
            htmlString.Append("    <title>Questionnaire View</title>");
            htmlString.Append("    <style>th, td{");
            htmlString.Append("    vertical-align: middle !important;");
            htmlString.Append("}");
            htmlString.Append(".genericformTableHeader {");
            htmlString.Append("    width: 50%;");
            htmlString.Append("}");
            htmlString.Append("#completeCheck{");
            htmlString.Append("    box-shadow: 2px 2px 3px 1px #cccccf;");
            htmlString.Append("    border-radius: 5px;");
            htmlString.Append("    bottom: 0;");
            htmlString.Append("    z-index: 1;");
            htmlString.Append("    background: #fff;");
            htmlString.Append("    width: 100%;");
            htmlString.Append("    margin-top: 5px;");
            htmlString.Append("}");
            htmlString.Append("body {");
            htmlString.Append("  padding : 10px ; ");
            htmlString.Append("}");
            htmlString.Append(".rightButtons{");
            htmlString.Append("    float: right;");
            htmlString.Append("}");
            htmlString.Append("span.submitButton {");
            htmlString.Append("    font-size: 22px;");
            htmlString.Append("    display: table;");
            htmlString.Append("    margin-left: auto;");
            htmlString.Append("    margin-right: auto;");
            htmlString.Append("    padding-bottom  : 10px;");
            htmlString.Append("    /*border: 1px solid red;*/");
            htmlString.Append("}");
            htmlString.Append(".labelOnly{");
            htmlString.Append("    font-size: small;");
            htmlString.Append("    padding-left: 30px;");
            htmlString.Append("}");
            htmlString.Append(".buttonRow {");
            htmlString.Append("    display: flex;");
            htmlString.Append("    padding-bottom: 30px;");
            htmlString.Append("}");
            htmlString.Append(".pageNumbers{");
            htmlString.Append("    font-size: small;");
            htmlString.Append("    text-align: center;");
            htmlString.Append("    margin: auto;");
            htmlString.Append("}");
            htmlString.Append("/* remove border radius for the tab */");
            htmlString.Append(".container {");
            htmlString.Append("    margin-top: 10px;");
            htmlString.Append("    padding-right:5px;");
            htmlString.Append("    padding-left:5px;");
            htmlString.Append("}");
            htmlString.Append("input[type=text], input[type=email], input[type=date] textarea {");
            htmlString.Append("  -webkit-transition: all 0.30s ease-in-out;");
            htmlString.Append("  -moz-transition: all 0.30s ease-in-out;");
            htmlString.Append("  /*-ms-transition: all 0.30s ease-in-out;*/");
            htmlString.Append("  -o-transition: all 0.30s ease-in-out;");
            htmlString.Append("  outline: none;");
            htmlString.Append("  padding: 3px 0px 3px 3px;");
            htmlString.Append("  margin: 5px 1px 3px 0px;");
            htmlString.Append("  border: 2px solid #DDDDDD;");
            htmlString.Append("}");

            htmlString.Append("/*Lots of Css to try and trun the checkboxes into switches.*/");
            // These rules draw a checkbox as a sliding toggle. The inset box-shadow fills the
            // track, and the :after box is the knob, which moves from left 1px to 20px when
            // checked.
            htmlString.Append("input.apple-switch {");
            htmlString.Append("   position: relative;");
            htmlString.Append("    -webkit-appearance: none;");
            htmlString.Append("    outline: none;");
            htmlString.Append("    width: 50px;");
            htmlString.Append("    height: 30px;");
            htmlString.Append("    background-color: #fff;");
            htmlString.Append("    border: 1px solid #D9DADC;");
            htmlString.Append("    border-radius: 50px;");
            htmlString.Append("    box-shadow: inset -20px 0 0 0 #fff;");
            htmlString.Append("    margin-right: auto;");
            htmlString.Append("    margin-left: auto;");
            htmlString.Append("}");
            htmlString.Append("    input.apple-switch:after {");
            htmlString.Append("        content: \"\");");
            htmlString.Append("        position: absolute;");
            htmlString.Append("        top: 1px;");
            htmlString.Append("        left: 1px;");
            htmlString.Append("        background: transparent;");
            htmlString.Append("        width: 26px;");
            htmlString.Append("        height: 26px;");
            htmlString.Append("        border-radius: 50%;");
            htmlString.Append("        box-shadow: 2px 4px 6px rgba(0,0,0,0.2);");
            htmlString.Append("    }");
            htmlString.Append("    input.apple-switch:checked {");
            htmlString.Append("        box-shadow: inset 20px 0 0 0 #4ed164;");
            htmlString.Append("        border-color: #4ed164;");
            htmlString.Append("    }");
            htmlString.Append("    input.apple-switch:checked:after {");
            htmlString.Append("        left: 20px;");
            htmlString.Append("        box-shadow: -2px 4px 3px rgba(0,0,0,0.05);");
            htmlString.Append("    }");
            htmlString.Append("</style>");
            htmlString.Append("</head>");
            htmlString.Append("<body>");
            // The page includes no scripts, so the Angular-style attributes and ng- classes are
            // plain markup. They only matter where a CSS selector matches them.
            htmlString.Append("<genericform _ngcontent-c10=\"\" id=\"genericform\" _nghost-c11=\"\">");
            htmlString.Append("\t<div _ngcontent-c11=\"\" id=\"target\">");
            htmlString.Append("\t\t<div _ngcontent-c11=\"\" class=\"container\" id=\"exTab1\">");
            htmlString.Append("\t\t\t<div _ngcontent-c11=\"\" class=\"container\">");
            htmlString.Append("      \t<h3 _ngcontent-c11=\"\">Child and Dependent Care Expensesprior</h3>");
            htmlString.Append("      </div>");
            htmlString.Append("      <table _ngcontent-c11=\"\" class=\"table\">");
            htmlString.Append("\t\t\t\t<tbody _ngcontent-c11=\"\">");
            htmlString.Append("        \t<tr _ngcontent-c11=\"\">");
            htmlString.Append("          \t<th _ngcontent-c11=\"\" class=\"genericformTableHeader\">Provider Information</th>");
            htmlString.Append("           <td _ngcontent-c11=\"\">");
            htmlString.Append("            </td>");
            htmlString.Append("          </tr>");
            htmlString.Append("          <tr _ngcontent-c11=\"\">");
            htmlString.Append("          \t<th _ngcontent-c11=\"\" class=\"genericformTableHeader\">SSN/EIN</th>");
            htmlString.Append("            <td _ngcontent-c11=\"\">");
            htmlString.Append("            \t<input _ngcontent-c11=\"\" onlynumber=\"true\" class=\"form-control datainput ng-untouched ng-pristine ng-valid\" name=\"inputField\" type=\"text\" id=\"ID-2\">");
            htmlString.Append("            </td>");
            htmlString.Append("          </tr>");
            htmlString.Append("          <tr _ngcontent-c11=\"\">");
            htmlString.Append("          \t<th _ngcontent-c11=\"\" class=\"genericformTableHeader\">Care Provider Name</th>");
            htmlString.Append("            <td _ngcontent-c11=\"\">");
            htmlString.Append("            \t<input _ngcontent-c11=\"\" class=\"form-control datainput ng-untouched ng-pristine ng-valid\" type=\"text\" id=\"ID-3\">");
            htmlString.Append("            </td>");
            htmlString.Append("          </tr>");
            htmlString.Append("          <tr _ngcontent-c11=\"\">");
            htmlString.Append("          \t<th _ngcontent-c11=\"\" class=\"genericformTableHeader\">Street</th>");
            htmlString.Append("            <td _ngcontent-c11=\"\">");
            htmlString.Append("            \t<input _ngcontent-c11=\"\" class=\"form-control datainput ng-untouched ng-pristine ng-valid\" type=\"text\" id=\"ID-4\">");
            htmlString.Append("            </td>");
            htmlString.Append("\t\t\t\t\t</tr>");
            htmlString.Append("\t\t\t\t</tbody>");
            htmlString.Append("      </table>");
            htmlString.Append("\t\t</div>");
            htmlString.Append("  </div>");
            htmlString.Append("</genericform>");
            htmlString.Append("</body>");
            htmlString.Append("</html>");
            // The pieces are joined with no newlines between them, so the result is one long line
            // apart from the embedded tab characters.
            return htmlString.ToString();
        }

        private void DgvViewWebForms_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }
        /// <summary>
        /// Disposes the designer container when disposing is true, then lets the base Form release
        /// its controls.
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            this.QuestionaireGRID = new System.Windows.Forms.DataGridView();
            this.PDF = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Send = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.Preview = new System.Windows.Forms.DataGridViewButtonColumn();
            this.s3key = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.s3keyclient = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.SendBTN = new System.Windows.Forms.Button();
            this.CancelBTN = new System.Windows.Forms.Button();
            this.dgvViewWebForms = new System.Windows.Forms.DataGridView();
            this.Webforms = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.SendWF = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.PreviewWF = new System.Windows.Forms.DataGridViewButtonColumn();
            this.s3keyWF = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.s3keyclientWF = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel1 = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.QuestionaireGRID)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvViewWebForms)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // QuestionaireGRID
            // 
            this.QuestionaireGRID.AllowUserToAddRows = false;
            this.QuestionaireGRID.BackgroundColor = System.Drawing.SystemColors.ControlLightLight;
            this.QuestionaireGRID.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.QuestionaireGRID.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.PDF,
            this.Send,
            this.Preview,
            this.s3key,
            this.s3keyclient});
            this.QuestionaireGRID.Enabled = false;
            this.QuestionaireGRID.Location = new System.Drawing.Point(15, 9);
            this.QuestionaireGRID.Name = "QuestionaireGRID";
            this.QuestionaireGRID.RowHeadersVisible = false;
            this.QuestionaireGRID.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.QuestionaireGRID.Size = new System.Drawing.Size(446, 203);
            this.QuestionaireGRID.TabIndex = 1;
            this.QuestionaireGRID.Visible = false;
            this.QuestionaireGRID.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.QuestionaireGRID_CellClick);
            // 
            // PDF
            // 
            this.PDF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.PDF.HeaderText = "Fillable PDFs";
            this.PDF.Name = "PDF";
            // 
            // Send
            // 
            this.Send.HeaderText = "Send";
            this.Send.Name = "Send";
            // 
            // Preview
            // 
            this.Preview.HeaderText = "Preview";
            this.Preview.Name = "Preview";
            this.Preview.Text = "View";
            this.Preview.UseColumnTextForButtonValue = true;
            this.Preview.Width = 75;
            // 
            // s3key
            // 
            this.s3key.HeaderText = "s3key";
            this.s3key.Name = "s3key";
            this.s3key.Visible = false;
            // 
            // s3keyclient
            // 
            this.s3keyclient.HeaderText = "s3keyclient";
            this.s3keyclient.Name = "s3keyclient";
            this.s3keyclient.Visible = false;
            // 
            // SendBTN
            // 
            this.SendBTN.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.SendBTN.Location = new System.Drawing.Point(302, 6);
            this.SendBTN.Name = "SendBTN";
            this.SendBTN.Size = new System.Drawing.Size(75, 24);
            this.SendBTN.TabIndex = 2;
            this.SendBTN.Text = "&Send";
            this.SendBTN.UseVisualStyleBackColor = true;
            this.SendBTN.Click += new System.EventHandler(this.SendBTN_Click);
            // 
            // CancelBTN
            // 
            this.CancelBTN.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelBTN.Location = new System.Drawing.Point(383, 6);
            this.CancelBTN.Name = "CancelBTN";
            this.CancelBTN.Size = new System.Drawing.Size(75, 24);
            this.CancelBTN.TabIndex = 3;
            this.CancelBTN.Text = "&Cancel";
            this.CancelBTN.UseVisualStyleBackColor = true;
            this.CancelBTN.Click += new System.EventHandler(this.CancelBTN_Click);
            // 
            // dgvViewWebForms
            // 
            this.dgvViewWebForms.AllowUserToAddRows = false;
            this.dgvViewWebForms.BackgroundColor = System.Drawing.SystemColors.ControlLightLight;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dgvViewWebForms.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dgvViewWebForms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvViewWebForms.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Webforms,
            this.SendWF,
            this.PreviewWF,
            this.s3keyWF,
            this.s3keyclientWF});
            this.dgvViewWebForms.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvViewWebForms.Location = new System.Drawing.Point(0, 0);
            this.dgvViewWebForms.Name = "dgvViewWebForms";
            this.dgvViewWebForms.RowHeadersVisible = false;
            this.dgvViewWebForms.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvViewWebForms.Size = new System.Drawing.Size(473, 327);
            this.dgvViewWebForms.TabIndex = 4;
            this.dgvViewWebForms.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvViewWebForms_CellClick);
            this.dgvViewWebForms.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.DgvViewWebForms_CellContentClick);
            // 
            // Webforms
            // 
            this.Webforms.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Webforms.DefaultCellStyle = dataGridViewCellStyle4;
            this.Webforms.HeaderText = "Questionnaire ";
            this.Webforms.Name = "Webforms";
            // 
            // SendWF
            // 
            this.SendWF.HeaderText = "Send";
            this.SendWF.Name = "SendWF";
            // 
            // PreviewWF
            // 
            this.PreviewWF.HeaderText = "Preview";
            this.PreviewWF.Name = "PreviewWF";
            this.PreviewWF.Text = "View";
            this.PreviewWF.UseColumnTextForButtonValue = true;
            this.PreviewWF.Width = 75;
            // 
            // s3keyWF
            // 
            this.s3keyWF.HeaderText = "s3key";
            this.s3keyWF.Name = "s3keyWF";
            this.s3keyWF.Visible = false;
            // 
            // s3keyclientWF
            // 
            this.s3keyclientWF.HeaderText = "s3keyclient";
            this.s3keyclientWF.Name = "s3keyclientWF";
            this.s3keyclientWF.Visible = false;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.CancelBTN);
            this.panel1.Controls.Add(this.SendBTN);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 327);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(473, 39);
            this.panel1.TabIndex = 5;
            // 
            // FrmQuestionaire
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CancelBTN;
            this.ClientSize = new System.Drawing.Size(473, 366);
            this.Controls.Add(this.dgvViewWebForms);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.QuestionaireGRID);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmQuestionaire";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Upload Questionnaires";
            this.Load += new System.EventHandler(this.FrmQuestionaire_Load);
            ((System.ComponentModel.ISupportInitialize)(this.QuestionaireGRID)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvViewWebForms)).EndInit();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

    }
}

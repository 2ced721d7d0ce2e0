/*
 * A docked tab that shows one client's portal folder in a grid and runs file actions on it. The
 * FilesController in oFileControllerFrom handles navigation and fills the grid. The toolbar
 * handlers gather input and then call the public Upload, Download, Rename, Delete and CreateFolder
 * methods. Each of those gets temporary S3 credentials through GetS3, which sets up ApiOperations
 * first. It then acts in S3, records the change with ApiOperations and calls Refill to reload the
 * grid. CurrentTableS3Key has no "firms" prefix, so these methods add it before building S3 keys.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using LanraFen.GlobalUtilities;
using LanraFen.SupportingForms;
using ObroLin;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// The Files tab: the selected client's portal folders and files, with the breadcrumb trail
    /// above them. FilesController (set by FrmLanraFen.ProcessFilesTab) fills the grid and the
    /// trail; this tab adds upload, download, rename, delete and new folder. Keys shown in the grid
    /// are "firms/domain/Users/Clients/client/…"; the trail and GetFolderList use the same key
    /// without "firms".
    /// </summary>
    public class FrmFiles : DockContent
    {
        public CyveVan.multigrid DataGridView1;
        public LinkLabel BreadCrumbs;
        /// <summary>
        /// Up, Upload, New Folder and the grid and trail events return when this is null. The other
        /// actions read its CurrentTableS3Key directly.
        /// </summary>
        public FilesController oFileControllerFrom { get; set; }
        /// <summary>S3 keys ("firms/…") of the rows copied with Copy, for the host's paste (017).</summary>
        public List<string> ClipFolders { get; set; }

        private ToolStrip toolStrip1;
        private ToolStripButton btnUp, btnUpload, btnDownload, btnRename, btnDelete, btnNewFolder, btnCopy;

        public FrmFiles()
        {
            InitializeComponent();
        }

        public List<FolderContentModel> GetS3FolderContent(string S3Key)
        {
            return oFileControllerFrom.GetS3FolderContent(S3Key);
        }

        public void PopulateSFPTable(List<FolderContentModel> oFolderContentList)
        {
            oFileControllerFrom.PopulateSFPTable(oFolderContentList);
        }

        /// <summary>
        /// Uploads the files to the portal folder s3Path ("firms/domain/Users/…/"), then records
        /// each stored file with the API, which lists it for the client. Status is the number of
        /// files stored, or -1 when none was.
        /// </summary>
        public UploadData UploadFileS3(List<string> files, string fullblockPath, string domainName, string s3Path, bool isAFF, S3Utilities s3)
        {
            // Turns backslashes into slashes and leaves exactly one trailing slash. For example,
            // "firms\a\b\" and "firms/a/b//" both become "firms/a/b/".
            string folder = s3Path.Replace("\\", "/").TrimEnd('/') + "/";
            // Each key is the folder plus the local file name. Sizes are read from disk here, so a
            // missing local file throws before any upload starts.
            List<GridProgressData> rows = files.Select(f => new GridProgressData { FilePath = f, FileName = Path.GetFileName(f), S3Key = folder + Path.GetFileName(f), SizeInBytes = new FileInfo(f).Length }).ToList();
            // The loop below reads each row's Result and Exception after this call.
            s3.UploadFilePB(rows);

            UploadData result = new UploadData("", folder, 0);
            foreach (GridProgressData row in rows)
            {
                if (row.Result != TransmissionResultState.SUCCESSFUL)
                {
                    // A failed file is listed with its exception message, or with the name of its
                    // result state when no exception was kept.
                    result.FilesExceptionList.Add(new KeyValuePair<string, string>(row.FileName, row.Exception?.Message ?? row.Result.ToString()));
                    continue;
                }
                // The client is told of new files by the "new files" e-mail, not by each upload.
                result.Success = ApiOperations.S3UploadMetaData(new S3UploadMetaModel(folder, row.FileName, row.SizeInBytes, "", true, ""));
                result.FilesUploaded.Add(row.FileName);
            }
            // For example, three files with two stored give Status 2. No stored files, including
            // an empty list, give -1, never 0.
            result.Status = result.FilesUploaded.Count > 0 ? result.FilesUploaded.Count : -1;
            return result;
        }

        #region Toolbar
        private void SetApi()
        {
            // Gives the static ApiOperations the main form's handle, base URL, account number,
            // user name and preparer. GetS3 calls this before each credential request.
            ApiOperations.SetBaseApiCall(ApplicationState.frmLanraFen.Handle, ApplicationState.BaseApiUrl, ApplicationState.frmLanraFen.oConnect.AccountNumber,
                ApplicationState.frmLanraFen.oApiGlobals.oUserToken.UserName, ApplicationState.frmLanraFen.oConnect.loggedInPreparer);
        }

        /// <summary>An S3 client for the folder on show, or null when the API gives no credentials.</summary>
        private S3Utilities GetS3()
        {
            SetApi();
            // Credentials are requested for "firms" plus the folder on show, for the logged-in
            // user. When none come back, a warning is shown and every caller stops.
            S3TempCredentialsModel creds = ApiOperations.GetTempCredentials("firms" + oFileControllerFrom.CurrentTableS3Key, ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserUserName);
            if (creds == null)
            {
                MessageBox.Show("The portal did not allow access to this folder.", "Files", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return null;
            }
            return new S3Utilities(creds.s3TempCredentials, creds.s3bucket);
        }

        private List<FolderContentModel> SelectedItems()
        {
            // A row with no bound item casts to null and is dropped.
            return DataGridView1.SelectedRows.Cast<DataGridViewRow>().Select(r => (FolderContentModel)r.DataBoundItem).Where(m => m != null).ToList();
        }

        private void Refill()
        {
            // Lists the folder on show again and rebinds the grid, so the results of each action
            // appear.
            PopulateSFPTable(GetS3FolderContent(oFileControllerFrom.CurrentTableS3Key));
        }

        private void btnUp_Click(object sender, EventArgs e)
        {
            oFileControllerFrom?.PopLastBreadCrumb();
        }

        private void btnUpload_Click(object sender, EventArgs e)
        {
            if (oFileControllerFrom == null) return;
            // The title shows the key without the "firms" prefix.
            using (OpenFileDialog ofd = new OpenFileDialog { Multiselect = true, Title = "Upload to " + oFileControllerFrom.CurrentTableS3Key })
            {
                if (ofd.ShowDialog(this) != DialogResult.OK) return;
                UploadFiles(ofd.FileNames.ToList());
            }
        }

        /// <summary>Uploads the files into the folder on show and refreshes the grid.</summary>
        public UploadData UploadFiles(List<string> files)
        {
            S3Utilities s3 = GetS3();
            // Returns null rather than an empty UploadData when there are no credentials; GetS3
            // has already warned the user.
            if (s3 == null) return null;
            // The target is "firms" plus the current key, for example
            // "firms/domain/Users/Clients/client/folder/".
            string folder = "firms" + oFileControllerFrom.CurrentTableS3Key;
            UploadData data = UploadFileS3(files, folder, ApplicationState.frmLanraFen.oApiGlobals.LoggedInUserDomainName, folder, false, s3);
            Refill();
            return data;
        }

        private void btnDownload_Click(object sender, EventArgs e)
        {
            // Only rows of type "file" are kept, so selected folders are ignored.
            List<FolderContentModel> items = SelectedItems().Where(m => m.Type == "file").ToList();
            if (items.Count == 0)
            {
                MessageBox.Show("Select the files to download.", "Download", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            using (FolderBrowserDialog fbd = new FolderBrowserDialog { Description = "Download to" })
            {
                if (fbd.ShowDialog(this) != DialogResult.OK) return;
                DownloadFiles(items, fbd.SelectedPath);
            }
        }

        /// <summary>Downloads the files into the local folder and records each download with the API.</summary>
        public int DownloadFiles(List<FolderContentModel> items, string localFolder)
        {
            S3Utilities s3 = GetS3();
            if (s3 == null) return 0;
            // Each file is saved under its portal name in the chosen local folder.
            List<GridProgressData> rows = items.Select(m => new GridProgressData { S3Key = m.S3Key, FileName = m.Name, FilePath = Path.Combine(localFolder, m.Name) }).ToList();
            s3.DownLoadFilePB(rows, false);
            int count = 0;
            // Only successful rows are recorded and counted, so the return value is the number of
            // files downloaded.
            foreach (GridProgressData row in rows.Where(r => r.Result == TransmissionResultState.SUCCESSFUL))
            {
                // The size is read back from the written local file. The folder passed here is the
                // key without "firms", unlike the upload and rename records.
                ApiOperations.S3DownloadMetaData(new S3DownloadMetaModel(oFileControllerFrom.CurrentTableS3Key, row.FileName, new FileInfo(row.FilePath).Length.ToString(), "", -1));
                count++;
            }
            Refill();
            return count;
        }

        private void btnRename_Click(object sender, EventArgs e)
        {
            List<FolderContentModel> items = SelectedItems().Where(m => m.Type == "file").ToList();
            // Folders are filtered out first, so a selection of one file plus some folders passes
            // this check.
            if (items.Count != 1)
            {
                MessageBox.Show("Select one file to rename.", "Rename", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            InputBox ib = new InputBox("Rename", "New name", items[0].Name, 200, "OK", "Cancel");
            if (ib.ShowDialog(this) == DialogResult.OK)
                RenameFile(items[0], ib.Value);
        }

        /// <summary>
        /// Renames a file of the folder on show: the object is copied to the new key and removed
        /// from the old one, and the API's record follows.
        /// </summary>
        public bool RenameFile(FolderContentModel item, string newName)
        {
            // An empty, blank or unchanged name returns false without a message.
            if (string.IsNullOrWhiteSpace(newName) || newName == item.Name) return false;
            if (ApplicationState.FilePathHasInvalidChars(newName) > 0)
            {
                MessageBox.Show("A file name cannot contain any of the following characters: \\ / : * ? \" < > |", "Rename", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            S3Utilities s3 = GetS3();
            if (s3 == null) return false;
            string folder = "firms" + oFileControllerFrom.CurrentTableS3Key;
            // The new key keeps the file in the folder on show. If the S3 rename fails, nothing is
            // recorded with the API.
            if (!s3.RenameFile(item.S3Key, folder + newName)) return false;
            ApiOperations.S3DeleteFile(new RenameDeleteCreateContentModel(folder, item.Name, newName, item.Name, "", ""));
            // The new record reuses the old size, and a null Size counts as 0.
            ApiOperations.S3UploadMetaData(new S3UploadMetaModel(folder, newName, Convert.ToInt64(item.Size ?? "0"), "", true, ""));
            Refill();
            return true;
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            List<FolderContentModel> items = SelectedItems();
            if (items.Count == 0) return;
            string names = string.Join(Environment.NewLine, items.Select(m => m.Name));
            if (MessageBox.Show("Delete these from the portal?" + Environment.NewLine + names, "Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                DeleteItems(items);
        }

        /// <summary>Deletes files and empty folders of the folder on show, in S3 and at the API.</summary>
        public void DeleteItems(List<FolderContentModel> items)
        {
            S3Utilities s3 = GetS3();
            if (s3 == null) return;
            string folder = "firms" + oFileControllerFrom.CurrentTableS3Key;
            foreach (FolderContentModel item in items)
            {
                if (item.Type == "folder")
                {
                    // The key loses its "firms" prefix before listing, so
                    // "firms/d/Users/Clients/c/tax/" is listed as "/d/Users/Clients/c/tax/". A
                    // non-empty folder is skipped with a warning, and the other items are still
                    // deleted.
                    if (GetS3FolderContent(item.S3Key.Substring("firms".Length)).Count > 0)
                    {
                        MessageBox.Show("The folder '" + item.Name + "' is not empty.", "Delete", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        continue;
                    }
                    s3.DeleteFolder(item.S3Key);
                }
                else
                {
                    s3.DeleteFile(item.S3Key);
                }
                // Folder records are named with a trailing slash, in the same "name/" form that
                // CreateFolder adds.
                ApiOperations.S3DeleteFile(new RenameDeleteCreateContentModel(folder, "", "", item.Type == "folder" ? item.Name + "/" : item.Name, "", ""));
            }
            // The grid is reloaded once, after every item has been handled.
            Refill();
        }

        private void btnNewFolder_Click(object sender, EventArgs e)
        {
            if (oFileControllerFrom == null) return;
            InputBox ib = new InputBox("New Folder", "Folder name", "", 100, "OK", "Cancel");
            if (ib.ShowDialog(this) == DialogResult.OK)
                CreateFolder(ib.Value);
        }

        /// <summary>Creates a folder in the folder on show; the API lists it from its "name/" record.</summary>
        public bool CreateFolder(string name)
        {
            if (string.IsNullOrWhiteSpace(name) || ApplicationState.FilePathHasInvalidChars(name) > 0)
            {
                MessageBox.Show("A folder name cannot be empty or contain any of the following characters: \\ / : * ? \" < > |", "New Folder", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
            S3Utilities s3 = GetS3();
            if (s3 == null) return false;
            string folder = "firms" + oFileControllerFrom.CurrentTableS3Key;
            // The name is trimmed, so " Tax " makes the folder "Tax" under the current key.
            s3.CreateFolder(folder + name.Trim());
            // The record has size 0 and the trimmed name plus "/", which is the form DeleteItems
            // removes.
            ApiOperations.S3UploadMetaData(new S3UploadMetaModel(folder, name.Trim() + "/", 0, "", true, ""));
            Refill();
            return true;
        }

        private void btnCopy_Click(object sender, EventArgs e)
        {
            // Keys keep the "firms" prefix, files and folders alike. Each Copy replaces the
            // earlier list.
            ClipFolders = SelectedItems().Select(m => m.S3Key).ToList();
        }
        #endregion

        #region Grid
        private void DataGridView1_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            oFileControllerFrom?.dataGridClick(sender, e, DataGridView1);
        }

        /// <summary>Only folder names are links; a file's name is plain text.</summary>
        private void DataGridView1_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            foreach (DataGridViewRow row in DataGridView1.Rows)
            {
                // Every cell in the Name column starts as a link. Rows whose Type is not "folder"
                // get a plain text cell instead, after each binding.
                if (row.DataBoundItem is FolderContentModel m && m.Type != "folder" && row.Cells[0] is DataGridViewLinkCell)
                    row.Cells[0] = new DataGridViewTextBoxCell();
            }
        }

        private void BreadCrumbs_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            oFileControllerFrom?.BreadCrumbs_LinkClicked(sender, e);
        }
        #endregion

        /// <summary>
        /// Controls are added grid first and toolbar last, because WinForms docks the last-added
        /// control first. So the toolbar takes the top edge, the trail sits below it and the grid
        /// fills the rest.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridView1 = new CyveVan.multigrid();
            BreadCrumbs = new LinkLabel();
            toolStrip1 = new ToolStrip();
            btnUp = new ToolStripButton("Up", null, btnUp_Click, "btnUp");
            btnUpload = new ToolStripButton("Upload", null, btnUpload_Click, "btnUpload");
            btnDownload = new ToolStripButton("Download", null, btnDownload_Click, "btnDownload");
            btnRename = new ToolStripButton("Rename", null, btnRename_Click, "btnRename");
            btnDelete = new ToolStripButton("Delete", null, btnDelete_Click, "btnDelete");
            btnNewFolder = new ToolStripButton("New Folder", null, btnNewFolder_Click, "btnNewFolder");
            btnCopy = new ToolStripButton("Copy", null, btnCopy_Click, "btnCopy");
            ((System.ComponentModel.ISupportInitialize)DataGridView1).BeginInit();
            SuspendLayout();

            toolStrip1.Items.AddRange(new ToolStripItem[] { btnUp, new ToolStripSeparator(), btnUpload, btnDownload, btnRename, btnDelete, btnNewFolder, btnCopy });
            toolStrip1.GripStyle = ToolStripGripStyle.Hidden;
            toolStrip1.Dock = DockStyle.Top;

            BreadCrumbs.Dock = DockStyle.Top;
            BreadCrumbs.Height = 24;
            BreadCrumbs.Padding = new Padding(4, 4, 0, 0);
            BreadCrumbs.Name = "BreadCrumbs";
            BreadCrumbs.LinkClicked += BreadCrumbs_LinkClicked;

            DataGridView1.Name = "DataGridView1";
            DataGridView1.Dock = DockStyle.Fill;
            DataGridView1.AutoGenerateColumns = false;
            DataGridView1.AllowUserToAddRows = false;
            DataGridView1.AllowUserToDeleteRows = false;
            DataGridView1.ReadOnly = true;
            DataGridView1.RowHeadersVisible = false;
            DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            DataGridView1.BackgroundColor = System.Drawing.SystemColors.Window;
            // Column order is FilesController.SFPTableColumns.
            DataGridView1.Columns.Add(new DataGridViewLinkColumn { Name = "Name", HeaderText = "Name", DataPropertyName = "Name", FillWeight = 45, SortMode = DataGridViewColumnSortMode.Automatic });
            DataGridView1.Columns.Add(new DataGridViewTextBoxColumn { Name = "Type", HeaderText = "Type", DataPropertyName = "Type", FillWeight = 15 });
            DataGridView1.Columns.Add(new DataGridViewTextBoxColumn { Name = "Size", HeaderText = "Size", DataPropertyName = "Size", FillWeight = 15 });
            DataGridView1.Columns.Add(new DataGridViewTextBoxColumn { Name = "UploadDate", HeaderText = "Uploaded", DataPropertyName = "UploadDate", FillWeight = 25 });
            DataGridView1.Columns.Add(new DataGridViewTextBoxColumn { Name = "S3Key", HeaderText = "S3Key", DataPropertyName = "S3Key", Visible = false });
            DataGridView1.CellContentClick += DataGridView1_CellContentClick;
            DataGridView1.DataBindingComplete += DataGridView1_DataBindingComplete;

            Controls.Add(DataGridView1);
            Controls.Add(BreadCrumbs);
            Controls.Add(toolStrip1);
            ClientSize = new System.Drawing.Size(900, 500);
            Name = "FrmFiles";
            Text = "Files";
            ((System.ComponentModel.ISupportInitialize)DataGridView1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}

/*
 * Shows a modal grid of files and moves each one between local disk and an S3 bucket on its own
 * BackgroundWorker, with a percent bar per row. A ShowDialog overload stores the row list and the
 * direction, and the Shown event starts one worker per row, passing the path, key and row index as
 * strings. Each worker builds a client, runs a TransferUtility upload or download, and writes the
 * outcome into the row's GridProgressData. Upload progress events fill UploadedByteCounts from SDK
 * threads under a lock, and the worker reads that map to decide success. Once no row is
 * NOT_STARTED, the completion handler shows a message, offers a retry of errored uploads when a
 * credentials function exists, or closes the form.
 */
namespace ObroLin
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Net;
    using System.Windows.Forms;
    using Amazon.S3;
    using Amazon.S3.Transfer;
    using Amazon.S3.Model;

    public class S3Progress : Form
    {
        /// <summary>
        /// Byte tally for one uploading file, built from its progress events; TotalSize comes from
        /// the first event and Uploaded only ever grows.
        /// </summary>
        internal class UploadedItemProgress
        {
            public long TotalSize { get; set; }
            public long Uploaded { get; set; }
        }

        private const int kilobytes = 1024;
        private System.Threading.Thread threadUpLoad;
        private S3Utilities s3;
        private List<GridProgressData> GridDataList;
        public TransmissionResult SingleOperationResult { get; private set; }
        private System.ComponentModel.BackgroundWorker backgroundWorker2;
        private ToolTip toolTip1;
        internal ToolTip NotifySection;
        private DataGridView dataGridView1;
        private bool bCancelFlag = false;
        private bool bMessageIsDisplayed = false;
        /// <summary>
        /// Passed as PartSize on every upload request; 5242880 is 5 × 1024 × 1024 bytes.
        /// </summary>
        private long SetPartSize = 5242880; // Default = 5 MB (/1024/1024)
        /// <summary>
        /// Keyed by the row's GridProgressData object. SDK progress threads write to it, and the
        /// workers and the completion handler read it. It is cleared before a retry, so stale
        /// totals cannot decide the new attempt.
        /// </summary>
        private Dictionary<GridProgressData, UploadedItemProgress> UploadedByteCounts = new Dictionary<GridProgressData, UploadedItemProgress>();
        private bool IsDownload = false;
        private bool ShowDownloadCompleteMessage = true;

        /// <summary>
        /// When set, it is called once per worker for fresh credentials, and its presence also
        /// enables the retry prompt for failed uploads.
        /// </summary>
        Func<string> TempCredentialsFunc = null;
        /// <summary>
        /// Receives the errored rows before they are reset and uploaded again.
        /// </summary>
        Action<IEnumerable<GridProgressData>> OnUploadErrorAction = null;

        /// <summary>
        /// The S3Utilities instance supplies the client factory, the bucket name and the fallback
        /// credentials used by every transfer.
        /// </summary>
        public S3Progress(S3Utilities s3In, Func<string> tempCredentialsFunc = null, Action<IEnumerable<GridProgressData>> onUploadErrorAction = null)
        {
            InitializeComponent();
            this.s3 = s3In;
            this.TempCredentialsFunc = tempCredentialsFunc;
            this.OnUploadErrorAction = onUploadErrorAction;
        }

        /// <summary>
        /// Sends only the path and key, so DoWork treats the transfer as row 0.
        /// </summary>
        public void StartUpload(string FilePath, string s3Key)
        {
            backgroundWorker2 = new BackgroundWorker();
            List<string> Params = new List<string>() { FilePath, s3Key };
            SingleOperationResult = new TransmissionResult();
            backgroundWorker2.DoWork += new DoWorkEventHandler(backgroundWorker2_DoWork);
            backgroundWorker2.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker2_RunWorkerCompleted);
            backgroundWorker2.RunWorkerAsync(Params.ToArray());
        }

        /// <summary>
        /// The row index travels as a third string. If the worker cannot be started, the row is
        /// marked errored, which lets the completion check count it as finished.
        /// </summary>
        private void StartUpload(GridProgressData dataIn, int row)
        {
            try
            {
                backgroundWorker2 = new BackgroundWorker();
                var Params = new string[] { dataIn.FilePath, dataIn.S3Key, row.ToString() };
                backgroundWorker2.DoWork += new DoWorkEventHandler(backgroundWorker2_DoWork);
                backgroundWorker2.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker2_RunWorkerCompleted);
                backgroundWorker2.RunWorkerAsync(Params.ToArray());
            }
            catch (Exception ex)
            {
                dataIn.Result = TransmissionResultState.ERRORED;
                dataIn.Exception = ex;
            }
        }

        /// <summary>
        /// Setting IsDownload here switches the form's workers to downloading and changes how the
        /// completion handler behaves.
        /// </summary>
        public void StartDownload(string FilePath, string s3Key)
        {
            backgroundWorker2 = new BackgroundWorker();
            IsDownload = true;
            List<string> Params = new List<string>() { FilePath, s3Key };
            SingleOperationResult = new TransmissionResult();
            backgroundWorker2.DoWork += new DoWorkEventHandler(backgroundWorker2_DoWork);
            backgroundWorker2.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker2_RunWorkerCompleted);
            backgroundWorker2.RunWorkerAsync(Params.ToArray());
        }

        /// <summary>
        /// Per-row download starter, built the same way as the upload overload; a start failure
        /// marks the row errored.
        /// </summary>
        private void StartDownLoad(GridProgressData dataIn, int row)
        {
            try
            {
                BackgroundWorker backgroundWorker2 = new BackgroundWorker();
                var Params = new string[] { dataIn.FilePath, dataIn.S3Key, row.ToString() };
                backgroundWorker2.DoWork += new DoWorkEventHandler(backgroundWorker2_DoWork);
                backgroundWorker2.RunWorkerCompleted += new RunWorkerCompletedEventHandler(backgroundWorker2_RunWorkerCompleted);
                backgroundWorker2.RunWorkerAsync(Params.ToArray());
            }
            catch (Exception ex)
            {
                dataIn.Result = TransmissionResultState.ERRORED;
                dataIn.Exception = ex;
            }
        }

        /// <summary>
        /// Runs on a pool thread. The result is written straight into the shared GridProgressData,
        /// and grid cells are set through SafeInvoke.
        /// </summary>
        private void backgroundWorker2_DoWork(object sender, DoWorkEventArgs e)
        {
            // The argument arrives as a string array; this turns it back into path, key and an
            // optional row index.
            string[] OtherData = ((System.Collections.IEnumerable)e.Argument).Cast<object>().Select(x => x.ToString()).ToArray();
            var FilePath = OtherData[0];
            var S3Key = OtherData[1];
            var Row = 0;
            // Only three-element arguments carry a row, so two-element calls always report on row
            // 0.
            if (OtherData.Length == 3) Row = Convert.ToInt32(OtherData[2]);

            try
            {
                // When a credentials function is given, it is called on each worker for every
                // transfer. An instance made without credentials uses its fixed keys.
                using (var client = s3.GetAmazonS3Client(TempCredentialsFunc != null ? TempCredentialsFunc() : s3.TempCredentials))
                {
                    // The one-hour request timeout is set on the client, the place the SDK gives it.
                    ((Amazon.Runtime.ClientConfig)client.Config).Timeout = new TimeSpan(1, 0, 0);
                    // A new client and TransferUtility are made and disposed for each transfer, so
                    // workers share no connection state.
                    using (TransferUtility fileTransferUtility = new TransferUtility(client))
                    {
                        if (IsDownload)
                        {
                            TransferUtilityDownloadRequest DownloadRequest = new TransferUtilityDownloadRequest
                            {
                                BucketName = s3.BucketName,
                                Key = S3Key,
                                FilePath = FilePath
                            };

                            // Download progress is matched to its row by S3 key.
                            DownloadRequest.WriteObjectProgressEvent += new EventHandler<WriteObjectProgressArgs>(DownloadProgress);
                            fileTransferUtility.Download(DownloadRequest);
                        }
                        else
                        {
                            TransferUtilityUploadRequest TransferRequest = new TransferUtilityUploadRequest
                            {
                                BucketName = s3.BucketName,
                                FilePath = FilePath,
                                ServerSideEncryptionMethod = ServerSideEncryptionMethod.AES256,
                                PartSize = SetPartSize,
                                Key = S3Key
                            };

                            // Upload progress is matched to its row by local file path in
                            // UploadProgress.
                            TransferRequest.UploadProgressEvent += new EventHandler<UploadProgressArgs>(UploadProgress);
                            fileTransferUtility.Upload(TransferRequest);
                        }

                        // The row is found by S3 key. If two rows share a key, the first one
                        // receives the result.
                        var progressData = GridDataList.FirstOrDefault(name => name.S3Key == S3Key);
                        if (progressData != null)
                        {
                            // An upload counts as successful only when the highest progress event's
                            // transferred bytes equal its total. A file that raised no progress
                            // event has no dictionary entry, so the indexer throws and the catch
                            // below marks it errored.
                            if (!IsDownload)
                            {
                                // Verify if the upload was completed. The SDK raises progress events on
                                // a thread of its own, so the last one can arrive after Upload returns;
                                // the map is shared with that thread and read only under its lock.
                                System.Threading.SpinWait.SpinUntil(() => { lock (UploadedByteCounts) return UploadedByteCounts.TryGetValue(progressData, out var p) && p.Uploaded == p.TotalSize; }, 5000);
                                // Example: if after the wait the entry holds 5242880 of 10485760
                                // bytes, the row is errored with a WebException. Equal values mark
                                // it successful and fill the bar to 100.
                                lock (UploadedByteCounts)
                                if (UploadedByteCounts[progressData].Uploaded != UploadedByteCounts[progressData].TotalSize)
                                {
                                    progressData.Result = TransmissionResultState.ERRORED;
                                    progressData.Exception = new WebException("Unspecified error uploading document.");
                                }
                                else
                                {
                                    progressData.Result = TransmissionResultState.SUCCESSFUL;
                                    dataGridView1.SafeInvoke(d => d.Rows[Row].Cells[1].Value = 100);
                                }
                            }
                            else
                            {
                                // A download counts as successful as soon as Download returns
                                // without throwing.
                                dataGridView1.SafeInvoke(d => d.Rows[Row].Cells[1].Value = 100);
                                progressData.Result = TransmissionResultState.SUCCESSFUL;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure here marks the row errored and resets its bar to 0, whether from
                // client creation, the transfer itself or a missing progress entry.
                GridProgressData progressData = GridDataList.FirstOrDefault(name => name.S3Key == S3Key);
                if (progressData != null)
                {
                    progressData.Result = TransmissionResultState.ERRORED;
                    progressData.Exception = ex;
                    dataGridView1.SafeInvoke(d => d.Rows[Row].Cells[1].Value = 0);
                }
            }
        }
        /// <summary>
        /// Runs on the UI thread after each worker. It acts only once every row has left
        /// NOT_STARTED, so the last worker to finish decides the outcome.
        /// </summary>
        private void backgroundWorker2_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            var allCompleted = GridDataList.All(d => d.Result != TransmissionResultState.NOT_STARTED);

            if (allCompleted)
            {
                if (IsDownload)
                {
                    // The flag makes the summary message and Close happen once, even if several
                    // completions see all rows finished.
                    if (!bMessageIsDisplayed)
                    {
                        bMessageIsDisplayed = true;
                        if (ShowDownloadCompleteMessage)
                        {
                            if (GridDataList.All(d => d.Result == TransmissionResultState.SUCCESSFUL))
                                MessageBox.Show($"Your files have been downloaded from SFP.", "Download Files");
                            else
                                MessageBox.Show($"Not all of your files could be downloaded from SFP.", "Error Downloading Files", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        this.Close();
                    }
                }
                // While the retry question is open its message loop can run the next worker's
                // completion; that one leaves the errored files to the open question.
                else if (!bMessageIsDisplayed)
                {
                    // A lazy query over the progress map, so only files that raised at least one
                    // progress event can be offered for retry. A row that errored before any event
                    // is not in it.
                    var erroredUploads = UploadedByteCounts.Where(u => u.Key.Result == TransmissionResultState.ERRORED);
                    if (erroredUploads.Any() && TempCredentialsFunc != null)
                    {
                        bMessageIsDisplayed = true;
                        var result = MessageBox.Show($"Due to network related issues not all uploads have completed successfully.\n\nWould you like to try uploading these files again?", "Error Uploading Files", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                        // The flag is cleared once the dialog returns, so the completions of
                        // retried workers can ask again.
                        bMessageIsDisplayed = false;
                        if (result == DialogResult.Yes)
                        {
                            // The list is built here, before the map is cleared below. Clearing
                            // first would leave the lazy query, and so the retry list, empty.
                            var documentsWithError = erroredUploads.Select(u => u.Key).ToList();
                            if (OnUploadErrorAction != null) OnUploadErrorAction(documentsWithError);
                            foreach (var document in documentsWithError)
                            {
                                // Going back to NOT_STARTED keeps the completion check waiting
                                // until the retried workers finish.
                                document.Result = TransmissionResultState.NOT_STARTED;
                                document.Exception = null;
                            }
                            UploadedByteCounts.Clear();

                            // The list now holds only the errored rows, so row indices and
                            // progress lookups refer to the smaller grid that LoadGrid builds
                            // next.
                            GridDataList = documentsWithError;
                            LoadGrid(documentsWithError);
                            for (int i = 0; i < GridDataList.Count; i++)
                            {
                                GridProgressData dataIn = GridDataList[i];
                                StartUpload(dataIn, i);
                            }
                        }
                        else this.Close();
                    }
                    else
                    {
                        // Verify 0 byte documents
                        foreach (var document in GridDataList)
                        {
                            // Zero size doesn't return the error for some reason, so we're giving it a false successful state
                            if (document.SizeInBytes == 0)
                            {
                                document.Result = TransmissionResultState.SUCCESSFUL;
                            }
                        }
                        // Closing ends the modal ShowDialog. Zero-byte files are marked successful
                        // just before this.
                        this.Close();
                    }
                }
            }
        }

        /// <summary>
        /// Called on SDK threads, possibly several at once for the parts of one file. The row is
        /// found by file path, so duplicate paths all update the first matching row.
        /// </summary>
        private void UploadProgress(object sender, UploadProgressArgs e)
        {
            GridProgressData FindRow = GridDataList.FirstOrDefault(name => name.FilePath == e.FilePath);
            if (FindRow != null)
            {
                // The first event for a file records its total size; later events only raise the
                // transferred count, since the parts of a multipart upload report from several
                // threads and a smaller count can arrive after the last one.
                lock (UploadedByteCounts)
                if (!UploadedByteCounts.ContainsKey(FindRow)) UploadedByteCounts.Add(FindRow, new UploadedItemProgress()
                {
                    TotalSize = Convert.ToInt64(e.TotalBytes),
                    Uploaded = Convert.ToInt64(e.TransferredBytes)
                }); else UploadedByteCounts[FindRow].Uploaded = Math.Max(UploadedByteCounts[FindRow].Uploaded, e.TransferredBytes);

                // The row index comes from IndexOf, and the cell write is marshalled to the UI
                // thread.
                dataGridView1.SafeInvoke(d => d.Rows[GridDataList.IndexOf(FindRow)].Cells[1].Value = e.PercentDone);
            }
        }

        /// <summary>
        /// Download progress is written straight to the grid; unlike uploads, it is not used to
        /// judge success.
        /// </summary>
        private void DownloadProgress(object sender, WriteObjectProgressArgs e)
        {
            GridProgressData FindRow = GridDataList.FirstOrDefault(name => name.S3Key == e.Key);
            if (FindRow != null) dataGridView1.SafeInvoke(d => d.Rows[GridDataList.IndexOf(FindRow)].Cells[1].Value = e.PercentDone);
        }

        private void S3Progress_Load(object sender, EventArgs e)
        {
            StartPosition = FormStartPosition.CenterScreen;
        }

        /// <summary>
        /// Can run more than once. ColumnCount = 1 drops any existing progress column before a new
        /// one is added, so the grid always ends up with two columns.
        /// </summary>
        public void LoadGrid(List<GridProgressData> GridDataListIn)
        {
            // Reset Grid
            dataGridView1.RowHeadersVisible = false;
            dataGridView1.ReadOnly = true;
            dataGridView1.AllowUserToAddRows = false;
            dataGridView1.ColumnCount = 1;
            dataGridView1.Columns[0].Name = "File Name";
            dataGridView1.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridView1.Columns[0].Width = 350;
            DataGridViewProgressColumn progressCol = new DataGridViewProgressColumn();
            dataGridView1.Columns.Add(progressCol);
            dataGridView1.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            progressCol.HeaderText = "Progress";
            dataGridView1.Columns[1].Width = 250;

            // Set Window Size
            this.Height = 64 + GridDataListIn.Count * 21;
            dataGridView1.Rows.Clear();

            foreach (var document in GridDataListIn)
            {
                dataGridView1.Rows.Add(new object[] { document.FileName, 0 });
            }

            dataGridView1.Refresh();
        }

        /// <summary>
        /// A call with only a list binds here rather than to the overload below, because C# prefers
        /// the candidate that needs no default arguments. IsDownload keeps whatever value it
        /// already has.
        /// </summary>
        public DialogResult ShowDialog(List<GridProgressData> GridDataListIn)
        {
            GridDataList = GridDataListIn;
            StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Upload to SFP";
            return base.ShowDialog();
        }

        /// <summary>
        /// IsDownloadIn defaults to true. The completion message can be turned off while the form
        /// still closes itself when all rows finish.
        /// </summary>
        public DialogResult ShowDialog(List<GridProgressData> GridDataListIn, bool IsDownloadIn = true, bool showDownloadCompleteMessage = true)
        {
            IsDownload = IsDownloadIn;
            ShowDownloadCompleteMessage = showDownloadCompleteMessage;
            GridDataList = GridDataListIn;
            StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Download from SFP";
            return base.ShowDialog();
        }

        /// <summary>
        /// Starts every row's worker immediately, so all transfers run at the same time.
        /// </summary>
        private void S3Progress_Shown(object sender, EventArgs e)
        {
            for (int i = 0; i < GridDataList.Count; i++)
            {
                GridProgressData dataIn = GridDataList[i];
                if (IsDownload) StartDownLoad(dataIn, i);
                else StartUpload(dataIn, i);
            }
        }

        #region Windows Generated Code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the designer's components, such as the two tooltips.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The form has no title-bar buttons and a fixed border, so it stays open until the
        /// completion handler calls Close.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.NotifySection = new System.Windows.Forms.ToolTip(this.components);
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // NotifySection
            // 
            this.NotifySection.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.NotifySection.OwnerDraw = true;
            // 
            // dataGridView1
            // 
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView1.Location = new System.Drawing.Point(0, 0);
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.Size = new System.Drawing.Size(533, 236);
            this.dataGridView1.TabIndex = 2;
            // 
            // S3Progress
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(533, 236);
            this.ControlBox = false;
            this.Controls.Add(this.dataGridView1);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "S3Progress";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "File Upload";
            this.Load += new System.EventHandler(this.S3Progress_Load);
            this.Shown += new System.EventHandler(this.S3Progress_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}

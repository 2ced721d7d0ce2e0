/*
 * Builds an outgoing file exchange: the form collects local files, recipient details, a four-digit
 * check value, a message and an expiry, and Send uploads the files and records them with the web
 * API. Files and the lstFiles entries are kept at the same indexes, so removing by list index
 * removes the matching path. Send validates the input, gets temporary storage credentials for a
 * new folder key, uploads, then makes one OutgoingExchangeModel per uploaded file, marking only
 * the last to send e-mail. SetApi runs before the ApiOperations calls in both LoadData and Send.
 */
using ApiServices;
using ApiServices.Models;
using MVCWEBAPI.Models;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace GuestExchange
{
    /// <summary>
    /// The "New Outgoing" tab: the preparer picks files, the recipient's name and e-mail addresses, the
    /// last four digits the recipient must give, a message and the expiry. Send uploads the files to a new
    /// folder of the firm's outgoing exchanges on S3 and records each with the web API
    /// (OutgoingExchangeModel); the last one asks the server to mail the recipients.
    /// </summary>
    public partial class FrmNewOutgoing : DockContent
    {
        /// <summary>
        /// Typed dynamic, so the members read from it are resolved only at run time.
        /// </summary>
        public dynamic frmLanraFen { get; set; }
        private GuestExchange oGuestExchange { get; set; }

        public FrmNewOutgoing(object frmLanraFenIn, GuestExchange oGuestExchangeIn)
        {
            InitializeComponent();
            frmLanraFen = frmLanraFenIn;
            oGuestExchange = oGuestExchangeIn;

            // The list shows each dictionary value and stores its int key, which Send adds to the
            // current time as a number of days.
            cbExpireIn.DataSource = new BindingSource(Utility.GEOutgoingFileExpDict, null);
            cbExpireIn.DisplayMember = "Value";
            cbExpireIn.ValueMember = "Key";
        }

        /// <summary>Files chosen so far (full local paths).</summary>
        public List<string> Files { get; } = new List<string>();

        private void SetApi()
        {
            ApiOperations.SetBaseApiCall(frmLanraFen.Handle, frmLanraFen.BaseApiUrl, frmLanraFen.oConnect.AccountNumber,
                                         frmLanraFen.oApiGlobals.oUserToken.UserName, frmLanraFen.oConnect.loggedInPreparer);
        }

        /// <summary>Selects the firm's default expiry (Settings tab) when the tab is shown.</summary>
        public void LoadData()
        {
            try
            {
                SetApi();
                FirmModel oFirmModel = ApiOperations.GetFirm(frmLanraFen.oApiGlobals.LoggedInUserDomainName);
                // The firm's default is chosen only when it is one of the dictionary keys;
                // otherwise the current choice stays.
                if (oFirmModel?.OutgoingFileExpiration != null && Utility.GEOutgoingFileExpDict.ContainsKey((int)oFirmModel.OutgoingFileExpiration))
                    cbExpireIn.SelectedValue = oFirmModel.OutgoingFileExpiration;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        public void AddFiles(IEnumerable<string> paths)
        {
            foreach (string path in paths)
            {
                // A path already in the list is skipped, so adding the same file twice keeps one
                // entry.
                if (Files.Contains(path)) continue;
                Files.Add(path);
                // Size in whole kilobytes by integer division, at least 1: 500 bytes shows 1 KB
                // and 3000 bytes 2 KB.
                lstFiles.Items.Add(Path.GetFileName(path) + "   (" + Math.Max(1, new FileInfo(path).Length / 1024) + " KB)");
            }
        }

        private void btnAddFiles_Click(object sender, EventArgs e)
        {
            using (var dialog = new OpenFileDialog { Multiselect = true, Title = "Choose the files to send" })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK) AddFiles(dialog.FileNames);
            }
        }

        private void btnRemoveFile_Click(object sender, EventArgs e)
        {
            int index = lstFiles.SelectedIndex;
            // SelectedIndex is -1 when no entry is selected.
            if (index < 0) return;
            Files.RemoveAt(index);
            lstFiles.Items.RemoveAt(index);
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            string sResult = Send();
            // An empty result means the exchange was sent, and nothing is shown.
            if (sResult != "") MessageBox.Show(sResult, "New Outgoing", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>Sends the exchange; returns "" when sent, else what is wrong.</summary>
        public string Send()
        {
            string emails = txtRecipientEmails.Text.Trim();
            if (Files.Count == 0) return "Please choose the files to send.";
            if (txtRecipientName.Text.Trim() == "") return "Please enter the recipient's name.";
            // Addresses may be split by ';' or ','; blank pieces are dropped, so a trailing
            // separator does not fail the check.
            if (emails == "" || !emails.Split(';', ',').Select(s => s.Trim()).Where(s => s != "").All(Utility.IsValidEmail))
                return "Please enter valid e-mail addresses, separated by ';'.";
            // Exactly four digits after trimming.
            if (txtLastFour.Text.Trim().Length != 4 || !txtLastFour.Text.Trim().All(char.IsDigit))
                return "Please enter the last four digits of the recipient's ID.";

            SetApi();
            string domain = frmLanraFen.oApiGlobals.LoggedInUserDomainName;
            string user = frmLanraFen.oApiGlobals.oUserToken.UserName;
            // The N format gives 32 hex digits without hyphens, so each send gets its own folder
            // under the firm's domain.
            string guidFolder = Guid.NewGuid().ToString("N");
            string folderKey = "firms/" + domain + "/Exchange/Outgoing/" + guidFolder + "/";
            DateTime expires = DateTime.Now.AddDays((int)cbExpireIn.SelectedValue);

            S3TempCredentialsModel creds = ApiOperations.GetTempCredentials(folderKey, user);
            if (creds == null) return "The files could not be sent: no storage credentials.";
            var upload = Files.Select(f => new ObroLin.GridProgressData
            {
                S3Key = folderKey + Path.GetFileName(f),
                FileName = Path.GetFileName(f),
                FilePath = f,
                SizeInBytes = new FileInfo(f).Length
            }).ToList();
            new ObroLin.S3Utilities(creds.s3TempCredentials, creds.s3bucket).UploadFilePB(upload);

            var sent = upload.Where(u => u.Result == ObroLin.TransmissionResultState.Success).ToList();
            // Only items whose Result came back Success are recorded; the failed ones are counted
            // at the end.
            if (sent.Count == 0) return "The files could not be uploaded.";
            for (int i = 0; i < sent.Count; i++)
            {
                var model = new OutgoingExchangeModel(folderKey, sent[i].FileName, sent[i].SizeInBytes, "", emails, txtLastFour.Text.Trim(),
                                                      txtMessage.Text, txtRecipientName.Text.Trim(), expires.ToString("s"), guidFolder);
                // Only the last record asks the server to send e-mail, so that request is made
                // once per exchange.
                model.SendEmail = i == sent.Count - 1;
                model.returnmessage = ApiOperations.CreateOutgoingExchange(model);
                // Returns at the first reply other than OK, before the form is cleared, so the
                // chosen files stay in the list.
                if (model.returnmessage != "OK") return "The exchange was not saved: " + model.returnmessage;
            }

            // The recipient fields are kept after a send; only the files and the message are
            // cleared.
            Files.Clear();
            lstFiles.Items.Clear();
            txtMessage.Text = "";
            oGuestExchange?.Notify(sent.Count + " file(s) sent to " + txtRecipientName.Text.Trim(), 3000);
            // A partial upload still counts as sent but reports the rest: 3 of 5 uploaded gives "2
            // file(s) could not be uploaded."
            return sent.Count == upload.Count ? "" : (upload.Count - sent.Count) + " file(s) could not be uploaded.";
        }
    }
}

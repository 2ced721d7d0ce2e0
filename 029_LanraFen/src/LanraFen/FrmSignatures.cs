/*
 * Lists the documents sent to the selected client for signing, read from per-document metadata
 * files in the client's portal folder. ClientS3 builds the client's key prefix, sets the API call
 * context and asks for temporary S3 credentials for that prefix; FrmMessenger reaches the client's
 * files through it as well. LoadSignableForms lists the keys under SignableFolder, deserializes
 * each metadata object, stores the list in SignableForms, then refills the grid with one row per
 * document.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using MVCWEBAPI.Models;
using ObroLin;
using SignableFormsCommon.Models;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFen
{
    /// <summary>
    /// The Signatures tab: the documents sent to the selected client for signing and how far each
    /// is signed. Each document has a metadata file "name.meta.xml" in the client's
    /// "AFF/SignableDocuments/" folder, as the upload program (028) stores them.
    /// </summary>
    public class FrmSignatures : DockContent
    {
        public const string SignableFolder = "AFF/SignableDocuments/";
        private DataGridView dataGridViewForms;

        /// <summary>The client's signable documents from the last LoadSignableForms; null before it.</summary>
        public List<SignableFormMetaAPI> SignableForms { get; private set; }

        public FrmSignatures()
        {
            InitializeComponent();
        }

        /// <summary>
        /// An S3 client for the client's portal folder ("firms/domain/Users/Clients/client/"), or
        /// null when the API gives no credentials.
        /// </summary>
        internal static S3Utilities ClientS3(string clientPortalName, out string clientPrefix)
        {
            FrmLanraFen main = ApplicationState.frmLanraFen;
            // For domain "firm1" and portal "client1" this gives
            // "firms/firm1/Users/Clients/client1/"; the out value is set even when null is
            // returned.
            clientPrefix = "firms/" + main.oApiGlobals.LoggedInUserDomainName + "/Users/Clients/" + clientPortalName + "/";
            ApiOperations.SetBaseApiCall(main.Handle, ApplicationState.BaseApiUrl, main.oConnect.AccountNumber, main.oApiGlobals.oUserToken.UserName, main.oConnect.loggedInPreparer);
            S3TempCredentialsModel creds = ApiOperations.GetTempCredentials(clientPrefix, main.oApiGlobals.LoggedInUserUserName);
            return creds == null ? null : new S3Utilities(creds.s3TempCredentials, creds.s3bucket);
        }

        /// <summary>Reads the client's signable documents and lists them.</summary>
        public void LoadSignableForms(string clientPortalName)
        {
            List<SignableFormMetaAPI> forms = new List<SignableFormMetaAPI>();
            string prefix = "";
            // With no portal name, or no credentials, the list stays empty, so the grid is cleared
            // and SignableForms becomes an empty list, not null.
            S3Utilities s3 = string.IsNullOrEmpty(clientPortalName) ? null : ClientS3(clientPortalName, out prefix);
            if (s3 != null)
            {
                // Only keys ending in ".meta.xml", in any letter case, count; other files in the
                // folder are skipped.
                foreach (string key in s3.GetS3KeyList(prefix + SignableFolder).Where(k => k.EndsWith(".meta.xml", StringComparison.OrdinalIgnoreCase)))
                {
                    byte[] bytes = s3.GetObjectS3(key);
                    // An empty object is skipped rather than passed to Deserialize.
                    if (bytes.Length == 0) continue;
                    forms.Add(new SignableFormMetaAPI { signableFormMetadata = SignableFormMetadata.Deserialize(bytes), uploadDate = "" });
                }
            }
            SignableForms = forms;

            dataGridViewForms.Rows.Clear();
            foreach (SignableFormMetaAPI form in forms)
            {
                SignableFormMetadata meta = form.signableFormMetadata;
                int total = meta.GetTotalSignatureFields();
                int signed = meta.GetSignatureFieldsSigned();
                // 2 of 3 signed shows "Sent" and 3 of 3 "Signed"; a document with no signature
                // fields (0 of 0) stays "Sent".
                string status = total > 0 && signed >= total ? "Signed" : "Sent";
                // Values go in column order Document, WantedBy, Signed, Status; no WantedBy date
                // gives an empty cell.
                dataGridViewForms.Rows.Add(meta.Name, meta.WantedBy?.ToShortDateString() ?? "", signed + " of " + total, status);
            }
        }

        private void InitializeComponent()
        {
            dataGridViewForms = new DataGridView
            {
                Name = "dataGridViewForms",
                Dock = DockStyle.Fill,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                ReadOnly = true,
                RowHeadersVisible = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
                BackgroundColor = SystemColors.Window
            };
            dataGridViewForms.Columns.Add("Document", "Document");
            dataGridViewForms.Columns.Add("WantedBy", "Wanted by");
            dataGridViewForms.Columns.Add("Signed", "Signatures");
            dataGridViewForms.Columns.Add("Status", "Status");
            Controls.Add(dataGridViewForms);
            ClientSize = new Size(900, 500);
            Name = "FrmSignatures";
            Text = "Signatures";
        }
    }
}

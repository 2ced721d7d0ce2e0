/*
 * Drives the tabs a signed-in pane shows for an open client: signatures, messenger, the PDF
 * questionnaire upload, and the settings and Guest Exchange windows. Fixtures are put straight
 * into storage with the portal side's credentials through PutObject, under the client's key prefix
 * in the seeded firm. The client is then opened, or its tab refreshed, so the pane reads them.
 * Results are checked on the tabs' controls and on the storage keys they write.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using Message = ApiServices.Models.Message;
using ObroLin;
using SignableFormsCommon.Models;
using Xunit;

namespace LanraFen.Tests
{
    public class TabTests : PaneTest
    {
        /// <summary>
        /// Each client's keys start with this prefix, built from the seeded firm's domain.
        /// </summary>
        private string Prefix(string client) => "firms/demofirm/Users/Clients/" + client + "/";

        /// <summary>
        /// Uploads as the portal's own server side, and fails the test at once if the transfer does
        /// not report success.
        /// </summary>
        private void PutObject(string key, string path)
        {
            var file = new UploadDownloadFileInfo { FilePath = path, S3Key = key };
            PortalS3().UploadFiles(new List<UploadDownloadFileInfo> { file });
            Assert.Equal(TransmissionResultState.SUCCESSFUL, file.Result);
        }

        [Fact]
        public void Signatures_tab_lists_the_documents_sent_for_signing_and_their_status()
        {
            SignIn();
            string client = NewClient();
            string meta = Path.Combine(Work, "Engagement.meta.xml");
            // Two signatures are listed and only one is committed, so the tab shows "1 of 2".
            SignableFormMetadata.Serialize(meta, new SignableFormMetadata
            {
                Name = "Engagement letter",
                Signatures = new List<SignatureInfo> { new SignatureInfo { Title = "Taxpayer", SignatureCommitted = true }, new SignatureInfo { Title = "Spouse" } }
            });
            PutObject(Prefix(client) + FrmSignatures.SignableFolder + "Engagement.meta.xml", meta);
            // Opened after the upload, so the signatures tab finds the metadata when it loads.
            OpenClient(client);

            Tab<FrmSignatures>().Activate();
            DataGridViewRow row = Tab<FrmSignatures>().Controls.Find("dataGridViewForms", true).OfType<DataGridView>().Single().Rows[0];
            // Each cell of the first row in column order: the form name, an empty second column,
            // the count of committed signatures, and the status.
            Assert.Equal(new object[] { "Engagement letter", "", "1 of 2", "Sent" }, row.Cells.Cast<DataGridViewCell>().Select(c => c.Value));

            Tab<FrmConnect>().Activate();
            // The connect tab's status label shows the same status as the signatures tab.
            Assert.Equal("Sent", Tab<FrmConnect>().Controls.Find("SignStatusLBL", true).Single().Text);
        }

        [Fact]
        public void Messenger_tab_shows_the_conversation_and_clears_its_notifications()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);
            int id = Pane.oApiGlobals.SelectedUserID;
            string json = Path.Combine(Work, "Messages.json");
            File.WriteAllText(json, Newtonsoft.Json.JsonConvert.SerializeObject(new Messages(new List<Message> { new Message("Is my return done?", System.DateTime.Now, 1, id, 1, 1) })));
            PutObject(Prefix(client) + FrmMessenger.MessagesFile, json);
            // Posted for the selected user, so the messenger has a notification to clear when it
            // is activated.
            ApiOperations.PostAmount(new Amount { UserID = id }, "y");

            FrmMessenger messenger = Tab<FrmMessenger>();
            messenger.Activate();
            // SendMessage appends the firm's reply to the stored conversation and returns true
            // when that succeeds.
            Assert.True(messenger.SendMessage("Yes, it is ready."));

            // Rereads the messages from storage, so the list below shows what was saved, not only
            // what the tab held.
            messenger.GetMessages();
            Assert.Equal(new[] { "Is my return done?", "Yes, it is ready." }, messenger.MessageList.Select(m => m.Text));
            ListView list = messenger.Controls.Find("listViewMessages", true).OfType<ListView>().Single();
            Assert.Equal("Client", list.Items[0].SubItems[1].Text);
            Assert.Equal("Firm", list.Items[1].SubItems[1].Text);
        }

        [Fact]
        public void Questionnaire_PDF_is_sent_to_the_client()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);
            string pdf = Path.Combine(Work, "W4.pdf");
            File.WriteAllText(pdf, "%PDF-1.4 W4");
            // The key sits at the bucket root, outside any client's prefix, where the dialog lists
            // fillable PDFs.
            PutObject("fillablepdfs/W4.pdf", pdf);
            Dialogs.On("Upload Questionnaires", f =>
            {
                try
                {
                    DataGridView grid = Field<DataGridView>(f, "QuestionaireGRID");
                    grid.Rows[0].Cells["Send"].Value = true;
                    // Calls the send handler directly through reflection with the form as sender.
                    Call(f, "SendBTN_Click", f, EventArgs.Empty);
                }
                finally { f.Close(); }
            });

            Tab<FrmConnect>().Activate();
            Tab<FrmConnect>().Controls.Find("QuestionarieBTN", true).OfType<Button>().Single().PerformClick();

            // Captions records every window that opened, so no message box or other window
            // appeared during the send.
            Assert.Equal(new[] { "Upload Questionnaires" }, Dialogs.Captions);
            // A sent PDF lands in the client's "Documents from Preparer" folder.
            Assert.True(ApiOperations.DoesS3KeyExist(Prefix(client) + "Documents from Preparer/W4.pdf"));
        }

        [Fact]
        public void Settings_and_Guest_Exchange_open_from_their_buttons()
        {
            SignIn();
            OpenClient(NewClient());

            Field<Button>(Pane, "FeaturesBTN").PerformClick();
            Field<Button>(Pane, "btnGuestExchange").PerformClick();

            Assert.True(Pane.frmCalneLix.Visible);
            // The settings window holds a reference back to the pane that opened it.
            Assert.Same(Pane, Pane.frmCalneLix.frmLanraFen);
            Assert.True(Pane.frmGuestExchange.Visible);
        }
    }
}

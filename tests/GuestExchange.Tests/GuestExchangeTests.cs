/*
 * Drives the Guest Exchange window's tabs through Host helpers, then reads the results back
 * through ApiOperations and S3Utilities. Most tests sign in with Host.SignIn and share the seeded
 * demofirm data, so new names come from Host.Unique and grid rows are found by cell text rather
 * than position. Private button and selection handlers are called by name through Host.Call. Modal
 * prompts are answered ahead of time with PaneSession.Answer, keyed on the dialog title. OwnPortal
 * starts a separate node portal on a free port for the test that uploads and deletes incoming
 * files.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using ApiServices;
using MVCWEBAPI.Models;
using ObroLin;
using Xunit;

namespace GuestExchange.Tests
{
    /// <summary>The jobs of the Guest Exchange window (021) against the portal and S3 stand-ins.</summary>
    public class GuestExchangeTests
    {
        /// <summary>
        /// True when any cell in any row shows the text; Convert.ToString turns null cell values
        /// into empty strings.
        /// </summary>
        private static bool GridHas(DataGridView grid, string text) =>
            grid.Rows.Cast<DataGridViewRow>().Any(r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == text));

        [Fact]
        public void New_outgoing_uploads_the_files_and_creates_the_exchange()
        {
            var host = Host.SignIn();
            string recipient = Host.Unique("Guest ");
            string file = Path.Combine(Path.GetTempPath(), Host.Unique("return-") + ".pdf");
            File.WriteAllText(file, "%PDF-1.4 test");
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmNewOutgoing>(window);
                // Send returns an error message, or an empty string on success; a two-digit last
                // four is refused with a message containing "last four".
                tab.AddFiles(new[] { file });
                Host.Field<TextBox>(tab, "txtRecipientName").Text = recipient;
                Host.Field<TextBox>(tab, "txtRecipientEmails").Text = "guest@example.org";
                Host.Field<TextBox>(tab, "txtLastFour").Text = "12";
                Assert.Contains("last four", tab.Send());
                Host.Field<TextBox>(tab, "txtLastFour").Text = "1234";
                Assert.Equal("", tab.Send());
                // A successful send empties the tab's file list.
                Assert.Empty(tab.Files);
            }
            // The exchange is found by its unique recipient. Its single file is then downloaded
            // with temporary credentials for FolderPath, proving the upload reached FolderPath
            // plus the file name.
            var exchange = ApiOperations.GetOutgoingExchange("demofirm", OutgoingFile.GetPart.ClientReadAll, "").Single(x => x.RecipientName == recipient);
            var files = ApiOperations.GetOutgoingExchangeFiles("demofirm", OutgoingFile.GetPart.ClientFilesSent, exchange.ID.ToString());
            Assert.Equal(Path.GetFileName(file), files.Single().FileName);
            var creds = ApiOperations.GetTempCredentials(exchange.FolderPath, "preparer1");
            var local = Path.Combine(Path.GetTempPath(), Host.Unique("dl-") + ".pdf");
            var item = new UploadDownloadFileInfo { S3Key = exchange.FolderPath + Path.GetFileName(file), FilePath = local };
            new S3Utilities(creds.s3TempCredentials, creds.s3bucket).DownloadFiles(new System.Collections.Generic.List<UploadDownloadFileInfo> { item });
            Assert.Equal(TransmissionResultState.Success, item.Result);
            Assert.Equal("%PDF-1.4 test", File.ReadAllText(local));
        }

        [Fact]
        public void Incoming_and_outgoing_summaries_list_the_exchanges_and_their_files()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var incoming = Host.Tab<FrmIncoming>(window);
                var exchanges = Host.Field<DataGridView>(incoming, "dgvIncomingSummary");
                // Accepts the seeded incoming exchange whether the grid shows the sender's email
                // or name.
                Assert.True(GridHas(exchanges, "guest@example.org") || GridHas(exchanges, "Guest Sender"));
                // The selection handler is called directly after the current cell moves to row 0,
                // and it fills the detail grid.
                exchanges.CurrentCell = exchanges.Rows[0].Cells[0];
                Host.Call(incoming, "dgvIncomingSummary_SelectionChanged", exchanges, EventArgs.Empty);
                Assert.True(GridHas(Host.Field<DataGridView>(incoming, "dgvOutgoingDetails"), "w2.pdf"));

                var outgoing = Host.Tab<FrmOutgoing>(window);
                var sent = Host.Field<DataGridView>(outgoing, "dgvOutgoingSummary");
                Assert.True(GridHas(sent, "Guest Receiver"));
                // On the outgoing tab, moving CurrentCell to the Guest Receiver row is enough for
                // its return.pdf to appear in the details grid.
                sent.CurrentCell = sent.Rows.Cast<DataGridViewRow>().First(r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == "Guest Receiver")).Cells[0];
                Assert.True(GridHas(Host.Field<DataGridView>(outgoing, "dgvOutgoingDetails"), "return.pdf"));
            }
        }

        [Fact]
        public void Settings_are_saved_on_change()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmGESettings>(window);
                var expireIn = Host.Field<ComboBox>(tab, "cbOutgoingExpireIn");
                int before = expireIn.SelectedIndex;
                // Switches between indexes 3 and 1, so the selection always changes and the change
                // handler saves it; the expected value is the Key of the selected KeyValuePair.
                expireIn.SelectedIndex = before == 3 ? 1 : 3;
                int expected = ((System.Collections.Generic.KeyValuePair<int, string>)expireIn.SelectedItem).Key;
                Assert.Equal(expected, ApiOperations.GetFirm("demofirm").OutgoingFileExpiration);
                // Restores the original choice, or index 0 when nothing was selected
                // (SelectedIndex -1).
                expireIn.SelectedIndex = Math.Max(before, 0);
            }
        }

        [Fact]
        public void Another_module_closes_the_window()
        {
            var host = Host.SignIn();
            var window = Host.Open(host);
            // A message for another listener leaves the window open; "close settings" from topmenu
            // closes it once DoEvents runs the queued work.
            DLLTalk.Trigger("frmlanrafen", "refreshlist", "");
            Assert.False(window.IsDisposed);
            DLLTalk.Trigger("topmenu", "close settings", "");
            Application.DoEvents();
            Assert.True(window.IsDisposed || !window.Visible);
        }

        [Fact]
        public void A_downloaded_file_that_exists_gets_the_next_number()
        {
            string dir = Path.Combine(Path.GetTempPath(), Host.Unique("ge-"));
            Directory.CreateDirectory(dir);
            string name = Path.Combine(dir, "w2.pdf");
            // A name that does not exist yet comes back unchanged; with w2.pdf and w2(1).pdf
            // taken, the next free name is w2(2).pdf.
            Assert.Equal(name, Utility.getNextFileName(name));
            File.WriteAllText(name, "1");
            File.WriteAllText(Path.Combine(dir, "w2(1).pdf"), "2");
            Assert.Equal(Path.Combine(dir, "w2(2).pdf"), Utility.getNextFileName(name));
        }

        [Fact]
        public void Outgoing_exchange_expiry_is_edited_the_notice_resent_and_the_exchange_deleted()
        {
            var host = Host.SignIn();
            string recipient = Host.Unique("Receiver ");
            string guid = Guid.NewGuid().ToString("N");
            // The exchange is created directly through the API with a fresh GUID folder and a
            // unique recipient, expiring five days out, so the window lists it when it opens.
            Assert.Equal("OK", ApiOperations.CreateOutgoingExchange(new ApiServices.Models.OutgoingExchangeModel(
                "firms/demofirm/Exchange/Outgoing/" + guid + "/", "a.pdf", 10, "", "r@example.org", "1234", "hi", recipient, DateTime.Now.AddDays(5).ToString("s"), guid)));
            // Reads the stored exchange again on each call and returns null once it has been
            // deleted.
            Func<OutgoingFile> stored = () => ApiOperations.GetOutgoingExchange("demofirm", OutgoingFile.GetPart.ClientReadAll, "").SingleOrDefault(x => x.RecipientName == recipient);
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmOutgoing>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvOutgoingSummary");
                // The handlers act on the current row, so the row is selected again before each
                // button.
                Action select = () => grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == recipient)).Cells[0];

                select();
                // The Edit Expiration dialog is answered with a date 20 days out and OK; the
                // stored date is compared as a local date only.
                using (SfpTests.PaneSession.Answer("Edit Expiration", f => { ((FileExpiration)f).SelectedDate = DateTime.Today.AddDays(20); SfpTests.PaneSession.Press(f, "OK"); }))
                    Host.Call(tab, "btnEditExpiration_Click", tab, EventArgs.Empty);
                Assert.Equal(DateTime.Today.AddDays(20), stored().ExpirationDate.Value.ToLocalTime().Date);

                select();
                Host.Call(tab, "btnResendNotification_Click", tab, EventArgs.Empty);
                Assert.NotNull(stored().LastNotifiedDate);

                select();
                using (SfpTests.PaneSession.Answer("Delete Exchange", f => SfpTests.PaneSession.Press(f, "Yes")))
                    Host.Call(tab, "btnDeleteOutgoingExchange_Click", tab, EventArgs.Empty);
                Assert.Null(stored());
            }
        }

        [Fact]
        public void Outgoing_exchange_buttons_do_nothing_when_the_filter_hides_every_exchange()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmOutgoing>(window);
                Host.Field<TextBox>(tab, "textBox1").Text = Host.Unique("no such recipient ");
                // A filter that matches no recipient leaves no current cell. Each handler is then
                // called, and the test passes as long as none of them throws.
                Assert.Null(Host.Field<DataGridView>(tab, "dgvOutgoingSummary").CurrentCell);
                foreach (string handler in new[] { "btnDeleteOutgoingExchange_Click", "btnEditExpiration_Click", "btnResendNotification_Click" })
                    Host.Call(tab, handler, tab, EventArgs.Empty);
            }
        }

        /// <summary>
        /// A portal stand-in of the test's own (the seeded exchanges are shared with other tests), signed in
        /// as the pane would be; stopped when disposed.
        /// </summary>
        private sealed class OwnPortal : IDisposable
        {
            private readonly Process node;
            public readonly SfpPaneHost.PaneHost Host;

            public OwnPortal()
            {
                // A listener on port 0 gets a free port from the OS; the port is released and
                // passed to the node server through SFP_API_PORT.
                var probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                int port = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
                string server = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(OwnPortal).Assembly.Location), "../../../../../stubs/SfpPortal/server.js"));
                var start = new ProcessStartInfo("node", "\"" + server + "\"") { UseShellExecute = false, RedirectStandardOutput = true };
                start.EnvironmentVariables["SFP_API_PORT"] = port.ToString();
                node = Process.Start(start);
                // Reading one line blocks until the server writes its first output, before any
                // request is made.
                node.StandardOutput.ReadLine();
                Host = new SfpPaneHost.PaneHost("http://127.0.0.1:" + port + "/api/", "12345", "PREP1");
                string failed = Host.SignIn("preparer1", "Secret#1");
                // SignIn returns null on success, otherwise the failure text used in the assertion
                // message.
                Assert.True(failed == null, "sign-in: " + failed);
                Host.CreateControl();
            }

            public void Dispose() => node.Kill();
        }

        [Fact]
        public void Incoming_files_are_downloaded_numbered_and_deleted()
        {
            string dir = Path.Combine(Path.GetTempPath(), Host.Unique("ge-in-"));
            Directory.CreateDirectory(dir);
            // A local w2.pdf already exists, so the download must land as w2(1).pdf and leave this
            // file unchanged.
            File.WriteAllText(Path.Combine(dir, "w2.pdf"), "kept");
            using (var portal = new OwnPortal())
            using (var window = Host.Open(portal.Host))
            {
                var tab = Host.Tab<FrmIncoming>(window);
                var files = Host.Field<DataGridView>(tab, "dgvOutgoingDetails");
                Func<string, DataGridViewRow> row = name => files.Rows.Cast<DataGridViewRow>().First(r => Convert.ToString(r.Cells[0].Value) == name);

                // The guest's file, where the portal says it is (below the firms root).
                var w2 = ApiOperations.GetIncomingExchangeFiles("demofirm", OutgoingFile.GetPart.GetUploadedFilesByExchangeID, "500").Single(f => f.FileName == "w2.pdf");
                // The storage key is "firms", then the portal's path with backslashes turned into
                // slashes, then the file name; the guest's content is uploaded there before the
                // download.
                string key = "firms" + w2.FilePathLocation.Replace("\\", "/") + w2.FileName;
                var creds = ApiOperations.GetTempCredentials(w2.FilePathLocation, "preparer1");
                string source = Path.Combine(dir, "upload.tmp");
                File.WriteAllText(source, "W-2 from the guest");
                new S3Utilities(creds.s3TempCredentials, creds.s3bucket).UploadFiles(new System.Collections.Generic.List<UploadDownloadFileInfo> { new UploadDownloadFileInfo { S3Key = key, FilePath = source } });

                files.ClearSelection();
                row("w2.pdf").Selected = true;
                // The folder dialog's nested DialogForm keeps its FolderBrowserDialog in a private
                // owner field. Reflection reads it so the answer can set SelectedPath before
                // pressing OK.
                var owner = typeof(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic).GetField("owner", BindingFlags.Instance | BindingFlags.NonPublic);
                using (SfpTests.PaneSession.Answer("Browse For Folder", f => { ((FolderBrowserDialog)owner.GetValue(f)).SelectedPath = dir; SfpTests.PaneSession.Press(f, "OK"); }))
                    Host.Call(tab, "btnDownloadFiles_Click", tab, EventArgs.Empty);
                Assert.Equal("kept", File.ReadAllText(Path.Combine(dir, "w2.pdf")));
                Assert.Equal("W-2 from the guest", File.ReadAllText(Path.Combine(dir, "w2(1).pdf")));

                files.ClearSelection();
                // Deleting 1099.pdf after a Yes confirmation leaves only w2.pdf on exchange 500.
                row("1099.pdf").Selected = true;
                using (SfpTests.PaneSession.Answer("Delete File(s)", f => SfpTests.PaneSession.Press(f, "Yes")))
                    Host.Call(tab, "btnDeleteFiles_Click", tab, EventArgs.Empty);
                Assert.Equal(new[] { "w2.pdf" }, ApiOperations.GetIncomingExchangeFiles("demofirm", OutgoingFile.GetPart.GetUploadedFilesByExchangeID, "500").Select(f => f.FileName));
            }
        }

        [Fact]
        public void Help_tour_shows_each_page_in_turn_and_closes()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                // Names of the visible panels ending in Help, so each step can check that exactly
                // one page shows.
                Func<string[]> shown = () => window.Controls.OfType<Panel>().Where(p => p.Name.EndsWith("Help") && p.Visible).Select(p => p.Name).ToArray();
                Host.Call(window, "HelpTestButton_Click", window, EventArgs.Empty);
                // Seven pages and then the first again, so Next on the last page wraps to
                // Outgoing1Help.
                foreach (string page in new[] { "Outgoing1Help", "Outgoing2Help", "Incoming1Help", "Incoming2Help", "OutgoingSummary1Help", "OutgoingSummary2Help", "SettingsHelp", "Outgoing1Help" })
                {
                    Assert.Equal(new[] { page }, shown());
                    Host.Call(window, "NextHelpButton_Click", window, EventArgs.Empty);
                }
                Host.Call(window, "CloseHelpButton_Click", window, EventArgs.Empty);
                Assert.Empty(shown());
                // Closing hides every help panel and the Next button.
                Assert.False(Host.Field<Button>(window, "NextHelpButton").Visible);
            }
        }
    }
}

using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using ApiServices;
using Newtonsoft.Json.Linq;
using Xunit;

namespace LanraFen.Tests
{
    /// <summary>
    /// Web questionnaires, against a portal stand-in of the test's own whose form list holds two
    /// more forms than the shared seed's one (the shared stand-in keeps the list other suites expect).
    /// </summary>
    public class QuestionnaireTests : PaneTest
    {
        private readonly Process portal;

        public QuestionnaireTests()
        {
            // Walks up from the test binary's folder to the stub server's folder in the
            // repository.
            string stubs = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(QuestionnaireTests).Assembly.Location), "../../../../../stubs/SfpPortal"));
            JObject seed = JObject.Parse(File.ReadAllText(Path.Combine(stubs, "seed.json")));
            JArray files = (JArray)seed["files"];
            // Appended after the seed's own form, so the grid's row order is Intake, Dependents,
            // Rental (Multi Page); the test's row indexes 1 and 2 depend on this order.
            files.Add(new JObject { ["S3Key"] = "webformlist/Dependents.html", ["Size"] = 300, ["Html"] = "<html><body><h1>Dependents</h1></body></html>" });
            files.Add(new JObject { ["S3Key"] = "webformlist/Rental (Multi Page)", ["Size"] = 300, ["Html"] = "<html><body><h1>Rental</h1></body></html>" });
            // Work already exists because the base constructor runs first and creates it.
            string seedFile = Path.Combine(Work, "seed.json");
            File.WriteAllText(seedFile, seed.ToString());

            // Port 0 lets the system choose a free port. The listener is stopped right away so the
            // Node server can bind that port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            var start = new ProcessStartInfo("node", "\"" + Path.Combine(stubs, "server.js") + "\"") { UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["SFP_API_PORT"] = port.ToString();
            start.EnvironmentVariables["SFP_API_SEED"] = seedFile;
            portal = Process.Start(start);
            // Blocks until the server prints its first line, so no request is made before it is
            // listening.
            portal.StandardOutput.ReadLine();
            ApiUrl = "http://127.0.0.1:" + port + "/api/";
        }

        [Fact]
        public void Web_questionnaires_are_listed_previewed_and_sent()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);
            string[] listed = null;
            string preview = null;
            // Registered before the button click. Modals runs this handler once the dialog shows,
            // and the finally clause closes the dialog even when a step throws, so the click can
            // return.
            Dialogs.On("Upload Questionnaires", f =>
            {
                try
                {
                    DataGridView grid = Field<DataGridView>(f, "dgvViewWebForms");
                    // If the grid is hidden, listed becomes an empty array rather than staying
                    // null, so the assertion reports the missing forms.
                    listed = grid.Visible ? grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["Webforms"].Value).ToArray() : new string[0];
                    // Row 1 is Dependents. Its preview cell opens a browser window, and the last
                    // such window holds the HTML that was served.
                    Call(f, "dgvViewWebForms_CellClick", grid, new DataGridViewCellEventArgs(grid.Columns["PreviewWF"].Index, 1));
                    preview = Application.OpenForms.OfType<LanraFen.WebBrowser>().Last().Html;
                    grid.Rows[1].Cells["SendWF"].Value = true;
                    grid.Rows[2].Cells["SendWF"].Value = true;
                    Modals.Press(f, "Send");
                }
                finally { f.Close(); }
            });

            Tab<FrmConnect>().Activate();
            Tab<FrmConnect>().Controls.Find("QuestionarieBTN", true).OfType<Button>().Single().PerformClick();

            // listed is still null here if the dialog never appeared.
            Assert.Equal(new[] { "Intake", "Dependents", "Rental (Multi Page)" }, listed);
            Assert.Equal("<html><body><h1>Dependents</h1></body></html>", preview);
            string sent = "firms/demofirm/Users/Clients/" + client + "/AFF/webforms/2024/";
            Assert.True(ApiOperations.DoesS3KeyExist(sent + "Dependents.html"));
            Assert.True(ApiOperations.DoesS3KeyExist(sent + "Rental (Multi Page)"));
            // Intake was left unticked, so no key is made for it.
            Assert.False(ApiOperations.DoesS3KeyExist(sent + "Intake.html"));
        }

        public override void Dispose()
        {
            // The base Dispose throws when an event handler failed. The finally clause still kills
            // the server so it does not outlive the test.
            try { base.Dispose(); }
            finally
            {
                portal.Kill();
                portal.Dispose();
            }
        }
    }
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using ObroLin;
using WeifenLuo.WinFormsUI.Docking;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LanraFen.Tests
{
    /// <summary>
    /// The pane as its host docks it, against the portal API stand-in (SFP_API_URL, default
    /// 127.0.0.1:61372) and s3rver (AWS_ENDPOINT_URL_S3, default 127.0.0.1:4569), signed in as the
    /// seeded preparer of account 12345. Saved tokens and the tax program's reports go to a
    /// folder of the test's own. Each test makes its own client portal.
    /// </summary>
    public abstract class PaneTest : IDisposable
    {
        public const string Account = "12345";
        /// <summary>The portal API the pane is started against (a test may point it at a stand-in of its own).</summary>
        protected string ApiUrl = Environment.GetEnvironmentVariable("SFP_API_URL") ?? "http://127.0.0.1:61372/api/";
        protected readonly string Work = Path.Combine(Path.GetTempPath(), "lanrafen-" + Guid.NewGuid().ToString("N").Substring(0, 8));
        protected readonly Form Host;
        protected readonly DockPanel HostDock;
        protected FrmLanraFen Pane;
        protected readonly Modals Dialogs;
        /// <summary>Exceptions the pane's event handlers let out (the test fails on them).</summary>
        private static readonly List<Exception> Unhandled = new List<Exception>();

        static PaneTest()
        {
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL_S3")))
                Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL_S3", "http://127.0.0.1:4569");
            string home = Path.Combine(Path.GetTempPath(), "lanrafen-home-" + Guid.NewGuid().ToString("N").Substring(0, 8));
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home);
            Application.ThreadException += (s, e) => Unhandled.Add(e.Exception);
        }

        protected PaneTest()
        {
            Directory.CreateDirectory(Work);
            Environment.SetEnvironmentVariable("NETTOPB_DATA", Path.Combine(Work, "TaxData"));
            Host = new Form { Width = 1250, Height = 760, Text = "host" };
            HostDock = new StudioDockPanel { Dock = DockStyle.Fill, DocumentStyle = DocumentStyle.DockingWindow };
            Host.Controls.Add(HostDock);
            Host.Show();
            // The transfer progress windows close themselves when done.
            Dialogs = new Modals(Host).On("Upload to SFP", f => { }).On("Download from SFP", f => { }).On("File Upload", f => { });
        }

        private readonly List<FrmLanraFen> panes = new List<FrmLanraFen>();

        /// <summary>Creates the pane with the host's arguments and docks it.</summary>
        protected FrmLanraFen NewPane()
        {
            Pane = new FrmLanraFen(ApiUrl, Host.Handle, new LoggedInUserModel(), Path.Combine(Work, "DDMFLDRS.CFG"), Work, "ar", "2024");
            Pane.Show(HostDock, DockState.Document);
            panes.Add(Pane);
            return Pane;
        }

        /// <summary>Creates the pane, runs the firm check and signs in through the login page.</summary>
        protected FrmLanraFen SignIn(string account = Account)
        {
            NewPane();
            Pane.oConnect.ConnectCheckFirmAndLogin(Pane, account, null);
            if (!Pane.oConnect.bPortalLoginStatus)
            {
                Pane.oConnect.ShowSFPLoginPage(true, "");
                Pane.oConnect.LoginPage.Login("preparer1", "Secret#1");
            }
            return Pane;
        }

        /// <summary>A new portal of the firm, with a local client folder of the same name.</summary>
        protected string NewClient(string email = "client@test.example")
        {
            string name = "Test " + Guid.NewGuid().ToString("N").Substring(0, 8) + " (1234)";
            ApiOperations.SetBaseApiCall(Pane.Handle, ApiUrl, Account, Pane.oApiGlobals.oUserToken.UserName, "");
            CreateClientPortalModel created = ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(Pane.oApiGlobals.LoggedInUserFirmID, name, "Tess", "Tester", "1234", email, "", "", -1, true));
            Assert.Equal(name, created.ClientPortalName);
            Directory.CreateDirectory(Path.Combine(Work, name));
            return name;
        }

        /// <summary>The tax program's import folder the host passes.</summary>
        protected string ImportFolder => Directory.CreateDirectory(Path.Combine(Work, "IMPORT")).FullName;

        /// <summary>Opens the client as the host's tree does on a click, with the ERO account and password Bill sends.</summary>
        protected void OpenClient(string name, string eroAccount = "", string eroPassword = "")
        {
            string folder = Path.Combine(Work, name);
            Pane.oConnect.ConnectSet(name, Pane, Account, name, folder, folder, false, "", eroAccount, eroPassword, ImportFolder);
            Pump();
        }

        protected static T Tab<T>() where T : DockContent => ApplicationState.DockPanel1.Contents.OfType<T>().LastOrDefault();

        protected static T Field<T>(object owner, string name) =>
            (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);

        protected static void Call(object owner, string method, params object[] args) =>
            owner.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(owner, args);

        /// <summary>S3 as the portal's own server side sees it (the stand-in's keys).</summary>
        protected static S3Utilities PortalS3() => new S3Utilities("S3RVER||||S3RVER||||test", "securefilepro");

        protected static void Pump(int milliseconds = 200)
        {
            DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
            while (DateTime.Now < end) { Application.DoEvents(); Thread.Sleep(10); }
        }

        public virtual void Dispose()
        {
            Dialogs.Dispose();
            // A program holds one pane and its windows; a test run many. They listen on the static
            // DLLTalk bus, and a pane on its dock panel, which its closing tabs still activate.
            typeof(ObroLin.DLLTalk).GetField("RaiseEvent", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, null);
            foreach (FrmLanraFen pane in panes)
                typeof(FrmLanraFen).GetProperty("DockPanel1", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(pane, null);
            ApplicationState.frmLanraFen = null;
            ApplicationState.frmFiles = null;
            ApplicationState.frmConnect = null;
            ApplicationState.frmMessenger = null;
            ApplicationState.frmSignatures = null;
            // The pane's own windows (settings, Guest Exchange, dialogs) close before the pane they use.
            foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.TopLevel && f != Host).ToList())
                form.Dispose();
            Host.Dispose();
            Exception first = Unhandled.FirstOrDefault();
            Unhandled.Clear();
            if (first != null) throw new Exception("An event handler failed.", first);
        }
    }

    /// <summary>
    /// Answers the windows the pane opens while a test runs: a handler named for the window's
    /// caption acts on it; any other new window is closed. Captions lists every window met.
    /// </summary>
    public sealed class Modals : IDisposable
    {
        private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
        private readonly HashSet<Form> seen = new HashSet<Form>();
        private readonly Dictionary<string, Action<Form>> handlers = new Dictionary<string, Action<Form>>();
        public readonly List<string> Captions = new List<string>();

        public Modals(Form host)
        {
            seen.Add(host);
            timer.Tick += (s, e) => Answer();
            timer.Start();
        }

        public Modals On(string caption, Action<Form> handler) { handlers[caption] = handler; return this; }

        /// <summary>Clicks the button with this text (a message box's Yes, OK, …).</summary>
        public static void Press(Form form, string text) =>
            All(form).OfType<Button>().First(b => b.Text.Replace("&", "") == text).PerformClick();

        private static IEnumerable<Control> All(Control parent) => parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));

        private void Answer()
        {
            foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
            {
                if (seen.Contains(form) || !form.Visible || form is DockContent) continue;
                seen.Add(form);
                Captions.Add(form.Text);
                // Acted on after this tick, so a window the action opens is answered too.
                Action<Form> act = handlers.TryGetValue(form.Text, out Action<Form> handler) ? handler : f => f.Close();
                form.BeginInvoke((Action)(() => act(form)));
            }
        }

        public void Dispose() { timer.Stop(); timer.Dispose(); }
    }
}

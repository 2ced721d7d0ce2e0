// Stand-in for 029's SFP pane (see the .csproj): opens 030's settings window ("settings") or 021's Guest
// Exchange ("guestexchange") as the pane does, after signing in.
//   SfpPaneHost settings|guestexchange [apiUrl] [account] [user] [password] [dataPath]
using System;
using System.Windows.Forms;

namespace SfpPaneHost
{
    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            string which = args.Length > 0 ? args[0].ToLowerInvariant() : "settings";
            string url = args.Length > 1 ? args[1] : Environment.GetEnvironmentVariable("SFP_API_URL") ?? "http://127.0.0.1:61372/api/";
            string account = args.Length > 2 ? args[2] : "12345";
            string user = args.Length > 3 ? args[3] : "preparer1";
            string password = args.Length > 4 ? args[4] : "Secret#1";

            Application.EnableVisualStyles();
            var host = new PaneHost(url, account, "PREP1") { dataPath = args.Length > 5 ? args[5] : "" };
            host.DDMFLDRS = System.IO.Path.Combine(host.dataPath, "DDMFLDRS.CFG");
            string failed = host.SignIn(user, password);
            if (failed != null)
            {
                MessageBox.Show("Sign-in failed (" + failed + ").", "SFP");
                return 1;
            }
            host.CreateControl();
            Form window;
            if (which == "guestexchange")
                window = new GuestExchange.GuestExchange("", host.Handle, host.LoggedInUser, host);
            else
            {
                var settings = new CalneLix.CalneLix(url, host.Handle, host.LoggedInUser, host);
                host.frmCalneLix = settings;
                window = settings;
            }
            window.StartPosition = FormStartPosition.CenterScreen;
            Application.Run(window);
            return 0;
        }
    }
}

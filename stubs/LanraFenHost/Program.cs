// Stand-in for the host program (017 CyveVan's main window), which docks the client-portal pane.
// It creates the real FrmLanraFen with the host's arguments, docks it in a DockPanel, runs the
// firm check and sign-in (ConnectCheckFirmAndLogin) and, when a client folder is given, opens
// that client (ConnectSet) as the host's tree does on a client click. A client folder is linked to
// a portal through a "<portal name>.ddmpsp" file in it; without one the folder's name is used.
// Usage: LanraFenHost.exe <API base URL> <account number> <tax year> <data path> [<client folder>]
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices.Models;
using LanraFen;
using WeifenLuo.WinFormsUI.Docking;

namespace LanraFenHost
{
    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length < 4)
            {
                Console.Error.WriteLine("Usage: LanraFenHost.exe <API base URL> <account number> <tax year> <data path> [<client folder>]");
                return 2;
            }
            Application.EnableVisualStyles();
            Form host = new Form { Text = "LanraFen host", Width = 1250, Height = 760 };
            StudioDockPanel dockPanel = new StudioDockPanel { Dock = DockStyle.Fill, DocumentStyle = DocumentStyle.DockingWindow };
            host.Controls.Add(dockPanel);
            host.Shown += (sender, e) => Open(host, dockPanel, args);
            Application.Run(host);
            return 0;
        }

        /// <summary>Creates and docks the pane, signs in and opens the client, as the host does.</summary>
        public static FrmLanraFen Open(Form host, DockPanel dockPanel, string[] args)
        {
            string baseApiUrl = args[0], account = args[1], taxYear = args[2], dataPath = args[3];
            LoggedInUserModel user = new LoggedInUserModel { AccountNumber = Convert.ToInt32(account) };
            FrmLanraFen pane = new FrmLanraFen(baseApiUrl, host.Handle, user, Path.Combine(dataPath, "DDMFLDRS.CFG"), dataPath, "ar", taxYear);
            pane.CloseButtonVisible = false;
            pane.Show(dockPanel, DockState.Document);

            pane.oConnect.ConnectCheckFirmAndLogin(pane, account, null);
            // Without a session the client is only remembered; the login page opens it after sign-in,
            // and the host then passes its folders again, as a click on the client in 017's tree does.
            if (args.Length > 4)
                OpenClient(pane, account, args[4], dataPath);
            if (args.Length > 4 && !pane.oConnect.bPortalLoginStatus)
            {
                EventHandler signedIn = null;
                signedIn = (sender, e) => { if (pane.oConnect.bPortalLoginStatus) { Application.Idle -= signedIn; OpenClient(pane, account, args[4], dataPath); } };
                Application.Idle += signedIn;
            }
            if (!pane.oConnect.bFirmHasSFPAccount)
                pane.oConnect.ShowSFPSignUp();
            else if (!pane.oConnect.bPortalLoginStatus)
                pane.oConnect.ShowSFPLoginPage(true, "");
            else if (args.Length <= 4)
                pane.oConnect.ShowSFPSelectClientMessage();
            return pane;
        }

        /// <summary>Opens the client of a local client folder, as the host's tree does on a click,
        /// with the tax program's import folder (&lt;data path&gt;/IMPORT) for profile downloads.</summary>
        public static void OpenClient(FrmLanraFen pane, string account, string clientFolder, string dataPath)
        {
            string folder = Path.GetFullPath(clientFolder).TrimEnd(Path.DirectorySeparatorChar);
            string link = Directory.GetFiles(folder, "*.ddmpsp").FirstOrDefault();
            string portalName = link != null ? Path.GetFileNameWithoutExtension(link) : Path.GetFileName(folder);
            ApplicationState.DdmTreeSelectedClientFolder = Path.GetFileName(folder);
            ApplicationState.DdmTreeSelectedClientFolderPath = folder;
            pane.oConnect.ConnectSet(portalName, pane, account, Path.GetFileName(folder), folder, folder, false, "", "", "", Path.Combine(dataPath, "IMPORT"));
        }
    }
}

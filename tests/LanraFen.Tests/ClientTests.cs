/*
 * UI tests for linking a local folder to a client portal and for the client menu actions of the
 * pane. Each test signs in, creates portal clients and folders under Work, then clicks buttons and
 * menu items and reads back private controls through Field. Dialogs.On registers how a dialog with
 * a given caption is answered, before the click that raises it. Dialogs.Captions then shows which
 * dialogs appeared and in what order. Results are checked on disk, in the pane and through
 * ApiOperations on the portal.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using Xunit;

namespace LanraFen.Tests
{
    public class ClientTests : PaneTest
    {
        [Fact]
        public void A_local_folder_is_linked_to_a_portal_through_its_ddmpsp_file()
        {
            SignIn();
            string client = NewClient();
            string folder = Path.Combine(Work, "Local folder");
            Directory.CreateDirectory(folder);
            // The folder has no .ddmpsp file yet, so connecting it is expected to show the
            // not-found tab.
            Pane.oConnect.ConnectSet("Local folder", Pane, Account, "Local folder", folder, folder);
            Assert.NotNull(Tab<SFPClientNotFound>());

            // Controls.Find searches all nested children (true), because the button sits inside
            // the tab's layout and not directly on the tab.
            Tab<SFPClientNotFound>().Controls.Find("buttonLink", true).OfType<Button>().Single().PerformClick();
            SFPSelectClient select = Tab<SFPSelectClient>();
            ListView list = Field<ListView>(select, "FolderLVW");
            list.Items.Cast<ListViewItem>().Single(i => i.Text == client).Selected = true;
            // The answer to the creation prompt is set up before SelectBTN is clicked, because the
            // prompt appears during that click.
            Dialogs.On("Create SFP Client", f => Modals.Press(f, "Yes"));
            Field<Button>(select, "SelectBTN").PerformClick();

            // A link is simply a file named after the client with the .ddmpsp extension, so "Acme"
            // gives "Acme.ddmpsp" in the folder.
            Assert.True(File.Exists(Path.Combine(folder, client + ".ddmpsp")));
            Assert.Equal(client, Pane.GetClientName());
            Assert.NotNull(Tab<FrmFiles>());
        }

        [Fact]
        public void Answering_no_when_changing_the_portal_keeps_the_folders_existing_link()
        {
            SignIn();
            string linked = NewClient();
            string other = NewClient();
            string folder = Path.Combine(Work, "Local folder");
            Directory.CreateDirectory(folder);
            // The folder starts out linked to `linked` through its own .ddmpsp file, and only the
            // file's name matters to the asserts below.
            File.WriteAllText(Path.Combine(folder, linked + ".ddmpsp"), "buffer");
            Pane.oConnect.ConnectSet(linked, Pane, Account, "Local folder", folder, folder);

            Field<Button>(Pane, "buttonChangeClient").PerformClick();
            SFPSelectClient select = Tab<SFPSelectClient>();
            Field<ListView>(select, "FolderLVW").Items.Cast<ListViewItem>().Single(i => i.Text == other).Selected = true;
            // Refusing the prompt must stop the switch to `other`.
            Dialogs.On("Create SFP Client", f => Modals.Press(f, "No"));
            Field<Button>(select, "SelectBTN").PerformClick();

            Assert.Contains("Create SFP Client", Dialogs.Captions);
            // Exactly one link file is left, and it is the old one. No file for `other` was added
            // and the existing one was not replaced.
            Assert.Equal(new[] { linked + ".ddmpsp" }, Directory.GetFiles(folder, "*.ddmpsp").Select(Path.GetFileName));
        }

        [Fact]
        public void Cancel_on_create_portal_returns_to_the_not_found_panel_and_old_panels_go()
        {
            SignIn();
            string folder = Path.Combine(Work, "Local folder");
            Directory.CreateDirectory(folder);
            Pane.oConnect.ConnectSet("Local folder", Pane, Account, "Local folder", folder, folder);

            // Create opens the creation tab, and Cancel on that tab should bring back the same
            // not-found tab without disposing it.
            Tab<SFPClientNotFound>().Controls.Find("buttonCreate", true).OfType<Button>().Single().PerformClick();
            Tab<SFPCreateClient>().Controls.Find("buttonCancel", true).OfType<Button>().Single().PerformClick();

            Assert.False(Tab<SFPClientNotFound>().IsDisposed);
            // A single DockPanel on the pane shows that the panels from the create step were
            // removed and not stacked.
            Assert.Single(Pane.Controls.OfType<WeifenLuo.WinFormsUI.Docking.DockPanel>());
        }

        [Fact]
        public void Opening_a_client_whose_name_is_part_of_the_shown_clients_name_switches_to_it()
        {
            SignIn();
            string client = NewClient();
            // The longer name contains the client's name as a prefix, for example "Client7" and
            // "Client7 Jr". A match by containment would leave the longer client shown.
            string longer = client + " Jr";
            // The longer client is registered for the signed-in firm directly through the API, and
            // it gets a local folder under Work so that it can be opened.
            ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(Pane.oApiGlobals.LoggedInUserFirmID, longer, "Tess", "Tester", "1234", "client@test.example", "", "", -1, true));
            Directory.CreateDirectory(Path.Combine(Work, longer));
            OpenClient(longer);

            OpenClient(client);

            Assert.Equal(client, Pane.GetClientName());
        }

        [Fact]
        public void Edit_client_saves_the_portal_record()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);

            Field<ToolStripMenuItem>(Pane, "editClientToolStripMenuItem").PerformClick();
            // Pump lets the edit tab open before it is looked up.
            Pump();
            SFPEditClient edit = Tab<SFPEditClient>();
            Field<TextBox>(edit, "EmailTXT").Text = "new.address@test.example";
            Field<Button>(edit, "btnOk").PerformClick();

            // No dialog at all means the save raised neither an error nor a warning.
            Assert.Empty(Dialogs.Captions);
            Assert.Equal("new.address@test.example", ApiOperations.GetClient(client).Email);
            Assert.Equal(client, Pane.GetClientName());
        }

        [Fact]
        public void Client_emails_are_sent_and_a_refusal_is_shown()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);

            // The client has an email address, so neither Delete nor the organizer email may raise
            // any dialog, and the client must stay open. The asserts after the new-files email
            // check this.
            Field<ToolStripMenuItem>(Pane, "deleteClientToolStripMenuItem").PerformClick();
            Field<ToolStripMenuItem>(Pane, "sendOrganizerEmailToolStripMenuItem").PerformClick();
            Field<ToolStripMenuItem>(Pane, "sendNewFilesEmailToolStripMenuItem").PerformClick();
            SFPSendNewFilesEmail newFiles = Tab<SFPSendNewFilesEmail>();
            Field<TextBox>(newFiles, "txtMessage").Text = "Your return is ready.";
            Field<Button>(newFiles, "btnOk").PerformClick();
            Pump();
            Assert.Empty(Dialogs.Captions);
            Assert.Equal(client, Pane.GetClientName());

            // A second client with an empty email address gives the refusal case.
            string noEmail = NewClient(email: "");
            OpenClient(noEmail);
            Field<ToolStripMenuItem>(Pane, "deleteClientToolStripMenuItem").PerformClick();
            Field<ToolStripMenuItem>(Pane, "sendOrganizerEmailToolStripMenuItem").PerformClick();
            Pump();
            // The captions are compared in order. The refusals of Delete and of the organizer
            // email each raise their own dialog, and nothing else appears.
            Assert.Equal(new[] { "Reset Password", "Organizer Email" }, Dialogs.Captions);
        }
    }
}

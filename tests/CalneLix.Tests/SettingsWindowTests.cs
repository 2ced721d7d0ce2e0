/*
 * Drives each tab of the settings window by reaching its private controls and handlers by name
 * through Host.Field and Host.Call, then checks the outcome through ApiOperations reads rather
 * than through the screen alone. Each test signs in with Host.SignIn, opens the window with
 * Host.Open and picks its tab with Host.Tab. Renaming a control or handler in the tabs breaks
 * these tests. Tests that change shared firm settings set them back before leaving, so later tests
 * find the firm as it was. Dialogs raised during a call are answered by a PaneSession.Answer
 * scope, which must already be open when the call is made.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ClosedXML.Excel;
using MVCWEBAPI.Models;
using WeifenLuo.WinFormsUI.Docking;
using Xunit;

namespace CalneLix.Tests
{
    /// <summary>The jobs of the "SFP Settings" window (030), each through its tab against the portal stand-in.</summary>
    public class SettingsWindowTests
    {
        /// <summary>
        /// Finds the window's only DockPanel and the one content whose tab text matches exactly.
        /// Single throws when no tab, or more than one tab, carries that text, so a renamed tab
        /// fails the test instead of reading as hidden or shown.
        /// </summary>
        private static bool Hidden(global::CalneLix.CalneLix window, string tabText) =>
            window.Controls.OfType<DockPanel>().Single().Contents.Single(c => c.DockHandler.TabText == tabText).DockHandler.IsHidden;

        /// <summary>
        /// The signed-in firm user must see all four firm-wide tabs. A level-2 employee signed in
        /// on the same host must have those four hidden while still seeing Clients and Employees.
        /// </summary>
        [Fact]
        public void Tabs_follow_the_access_level()
        {
            var host = Host.SignIn();
            using (var admin = Host.Open(host))
                Assert.False(Hidden(admin, "Account") || Hidden(admin, "Email") || Hidden(admin, "Connect Features") || Hidden(admin, "Reports"));

            // The pane as a preparer of the firm (level 2) sees it: the window looks the user up in the firm's employees.
            string login = Host.Unique("prep");
            // The employee gets a login from Host.Unique so repeated runs do not clash on LoginID.
            // AddSuccess is required before the window is opened as that user.
            Assert.Equal(ApiOperations.ClientEditStatus.AddSuccess, ApiOperations.CreateSFPEmployee(
                new EmployeeListSetup { LoginID = login, Email = login + "@demofirm.example", First = "Pre", Last = "Parer", AccessLevelValue = 2 }));
            // Only the user name on the already signed-in host is switched. The next window opened
            // from this host is therefore the employee's, and access level 2 decides which tabs it
            // hides.
            host.oApiGlobals.LoggedInUserUserName = login;
            using (var preparer = Host.Open(host))
            {
                Assert.True(Hidden(preparer, "Account") && Hidden(preparer, "Email") && Hidden(preparer, "Connect Features") && Hidden(preparer, "Reports"));
                Assert.False(Hidden(preparer, "Clients") || Hidden(preparer, "Employees"));
            }
        }

        [Fact]
        public void Closed_window_stops_listening_to_the_other_modules()
        {
            var host = Host.SignIn();
            var window = Host.Open(host);
            window.Close();
            // RaiseEvent is a private static delegate field on DLLTalk, read by reflection. After
            // Close, no handler in its invocation list may have the closed window as its target.
            var talk = (Delegate)typeof(ObroLin.DLLTalk).GetField("RaiseEvent", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).GetValue(null);
            // A null field means nobody is listening, so it is treated as an empty list and the
            // check passes.
            Assert.DoesNotContain(talk?.GetInvocationList() ?? new Delegate[0], d => d.Target == window);
        }

        [Fact]
        public void Account_tab_saves_a_setting_on_change()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmAccountSetup>(window);
                var view = Host.Field<ComboBox>(tab, "cbClientView");
                // Picks index 1, or index 2 when 1 is already chosen, so the selection always
                // changes. For example, before = 1 gives 2, and before = -1 (nothing selected)
                // gives 1.
                int before = view.SelectedIndex;
                view.SelectedIndex = before == 1 ? 2 : 1;
                // Setting_Changed is fired by hand with the combo as sender. The stored
                // ClientViewSelection must then equal the combo's SelectedValue, not its index.
                Host.Call(tab, "Setting_Changed", view, EventArgs.Empty);
                Assert.Equal((int)view.SelectedValue, ApiOperations.GetFirm("demofirm").ClientViewSelection);
                // Restores the first choice, using 0 when nothing was selected (index -1), and
                // fires the handler again so the firm's stored view is put back for other tests.
                view.SelectedIndex = Math.Max(before, 0);
                Host.Call(tab, "Setting_Changed", view, EventArgs.Empty);
            }
        }

        [Fact]
        public void Connect_features_tab_posts_the_switches()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<LanraFen.FrmFeatures>(window);
                var sign = Host.Field<CheckBox>(tab, "SignCHK");
                // The stored Signforms switch for features "1" is read first and must match the
                // checkbox, showing that the tab loaded it.
                bool before = ApiOperations.GetConnectFeatures("1").Signforms;
                Assert.Equal(before, sign.Checked);
                sign.Checked = !before;
                // ValidateChildren runs the tab's validation on the changed checkbox before
                // OKBTN_Click posts the switches.
                tab.ValidateChildren();
                Host.Call(tab, "OKBTN_Click", tab, EventArgs.Empty);
                Assert.Equal(!before, ApiOperations.GetConnectFeatures("1").Signforms);
                // Posting must leave the docked tab alive, since the restore below uses the same
                // tab again.
                Assert.False(tab.IsDisposed);
                // Puts the original switch back through the same validate-then-OK steps, so the
                // stored value is as it was.
                sign.Checked = before;
                tab.ValidateChildren();
                Host.Call(tab, "OKBTN_Click", tab, EventArgs.Empty);
            }
        }

        [Fact]
        public void Clients_tab_lists_and_filters_the_clients()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvClientList");
                // Column 0 holds the client's portal name, in the form "Last, First (four
                // digits)". "Doe, Jane (1234)" is a client the firm already has.
                Assert.Contains(grid.Rows.Cast<DataGridViewRow>(), r => (string)r.Cells[0].Value == "Doe, Jane (1234)");
                // Typing in the filter box narrows the bound table's DefaultView. A text that no
                // client matches must leave the view empty. The check is made on the view, not on
                // the grid rows.
                Host.Field<TextBox>(tab, "textBox1").Text = "no such client";
                Assert.Empty(((DataTable)grid.DataSource).DefaultView.Cast<object>());
            }
        }

        [Fact]
        public void Employees_tab_lists_the_firms_employees()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmployeeSetup>(window);
                // LoadData is called before the grid is read. Every cell of every row is searched
                // for the login "preparer1", so the check does not depend on which column holds
                // it.
                tab.LoadData();
                var grid = Host.Field<DataGridView>(tab, "dgvEmployeeList");
                Assert.Contains(grid.Rows.Cast<DataGridViewRow>(), r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == "preparer1"));
            }
        }

        [Fact]
        public void Email_tab_saves_notification_settings_on_change()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmailSetup>(window);
                var useLogo = Host.Field<CheckBox>(tab, "chkBoxUseLogoOnEmail");
                bool before = ApiOperations.GetAccountEmailNotificationSettings("demofirm", "").UseLogo;
                // Changing the checkbox alone must save it: no button is pressed before the stored
                // UseLogo is read back.
                useLogo.Checked = !before;
                Assert.Equal(!before, ApiOperations.GetAccountEmailNotificationSettings("demofirm", "").UseLogo);
                // Toggling back stores the original value again for later tests.
                useLogo.Checked = before;

                // A custom sender is saved once it has an address; going back to the default clears it.
                Host.Field<TextBox>(tab, "txtCustomSentFrom").Text = "office@demofirm.example";
                // The address is typed before the radio is checked, so checking the radio is the
                // step that stores it.
                Host.Field<RadioButton>(tab, "rdoCustomFromEmail").Checked = true;
                Assert.Equal("office@demofirm.example", ApiOperations.GetAccountEmailNotificationSettings("demofirm", "").CustomFromEmail);
                Host.Field<RadioButton>(tab, "rdoUseDefaultEmail").Checked = true;
                Assert.Equal("", ApiOperations.GetAccountEmailNotificationSettings("demofirm", "").CustomFromEmail);
            }
        }

        [Fact]
        public void Email_tab_does_not_save_an_invalid_custom_sender()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmailSetup>(window);
                var sender = Host.Field<TextBox>(tab, "txtCustomSentFrom");
                // Starts from the default sender and then stores a good custom address, so a known
                // value is already stored before the bad one is tried.
                Host.Field<RadioButton>(tab, "rdoUseDefaultEmail").Checked = true;
                sender.Text = "office@demofirm.example";
                Host.Field<RadioButton>(tab, "rdoCustomFromEmail").Checked = true;
                // An address with no "@" is typed and the Leave handler fired as when the box
                // loses focus. The stored sender must still be the earlier good address.
                sender.Text = "office at demofirm";
                Host.Call(tab, "txtCustomSentFrom_Leave", sender, EventArgs.Empty);
                Assert.Equal("office@demofirm.example", ApiOperations.GetAccountEmailNotificationSettings("demofirm", "").CustomFromEmail);
                // Going back to the default sender clears the stored custom address for the tests
                // that follow.
                Host.Field<RadioButton>(tab, "rdoUseDefaultEmail").Checked = true;
            }
        }

        [Fact]
        public void Email_tab_edits_saves_and_previews_a_template()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmailSetup>(window);
                var editor = Host.Field<MSDN.Html.Editor.HtmlEditorControl>(tab, "htmlEditorControl1");
                // Host.Unique makes the body differ on each run, so a match proves this save
                // reached the portal and not an earlier one.
                string text = "<p>" + Host.Unique("Your files are ready ") + "</p>";
                // Opening the Exchange Client template loads it into the editor. btnSave_Click
                // then stores the editor's HTML under "Exchange Client Instructions", read back as
                // ExchangeClientIstructions.
                Host.Call(tab, "btnEditExchangeClient_Click", tab, EventArgs.Empty);
                editor.BodyHtml = text;
                Host.Call(tab, "btnSave_Click", tab, EventArgs.Empty);
                Assert.Equal(text, ApiOperations.GetAccountEmailSettings("demofirm", "Exchange Client Instructions").ExchangeClientIstructions);

                // Blanking the editor and reopening the same template shows that the text comes
                // back from storage, not from what was left in the editor.
                editor.BodyHtml = "";
                Host.Call(tab, "btnEditExchangeClient_Click", tab, EventArgs.Empty);
                Assert.Equal(text, editor.BodyHtml);

                // The preview shows the portal's e-mail for the template, under its subject.
                Host.Call(tab, "btnResetDefaultWording_Click", tab, EventArgs.Empty);
                // The reset-wording button opens a WebBrowser form. The newest open one is taken
                // and disposed at the end of the block.
                using (var preview = Application.OpenForms.OfType<LanraFen.WebBrowser>().Last())
                {
                    // The subject is "You Have files from " followed by the firm name from the
                    // account settings. The body must equal the portal's text for
                    // "sendexchangeemail".
                    Assert.Equal("You Have files from " + ApiOperations.GetAccountSettings("demofirm").FirmName, preview.Text);
                    Assert.Equal(ApiOperations.GetClientEmailText("sendexchangeemail"), preview.Html);
                }
            }
        }

        [Fact]
        public void Email_tab_shows_the_default_text_of_a_connect_template()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmailSetup>(window);
                var editor = Host.Field<MSDN.Html.Editor.HtmlEditorControl>(tab, "htmlEditorControl1");
                // The Connect "New Client" template, as its combo and editor header name it.
                string header = Host.Field<string[]>(tab, "EmailTypesHeaders")[6];
                // After getDefaultText and then setDefaultText for the same header, the editor
                // must hold the firm's default NewClientInstructionConnect wording.
                Host.Call(tab, "getDefaultText", header);
                Host.Call(tab, "setDefaultText", header);
                Assert.Equal(ApiOperations.GetAccountEmailSettingsDefault("demofirm", header).NewClientInstructionConnect, editor.BodyHtml);
            }
        }

        [Fact]
        public void Email_tab_keeps_the_upload_email_switch_in_the_INI_file()
        {
            // DMSSetup.ini sits in the install's CF folder: the program's folder, upper-cased, DDM turned into CF.
            string folder = AppDomain.CurrentDomain.BaseDirectory.ToUpper().Replace("DDM", "CF");
            // made keeps the outermost folder that did not exist yet, so the finally block removes
            // only what this test created.
            string ini = folder + "DMSSetup.ini", made = null;
            // Walks up from the CF folder until it reaches one that exists. For example, with C:\A
            // present and C:\A\B\CF missing, made ends as C:\A\B, and C:\A\B is later deleted with
            // everything inside it.
            for (string d = folder.TrimEnd('/', '\\'); !Directory.Exists(d); d = Path.GetDirectoryName(d)) made = d;
            Directory.CreateDirectory(folder);
            try
            {
                // The CyveVan section with SFPUploadEmailOn=1 must make the tab open with the Yes
                // radio checked.
                File.WriteAllText(ini, "[CyveVan]\nSFPUploadEmailOn=1\n");
                var host = Host.SignIn();
                using (var window = Host.Open(host))
                {
                    var tab = Host.Tab<FrmEmailSetup>(window);
                    Assert.True(Host.Field<RadioButton>(tab, "radioButtonUploadEmailYes").Checked);
                    // Checking No must write "0" to the file at once; no save button is pressed.
                    Host.Field<RadioButton>(tab, "radioButtonUploadEmailNo").Checked = true;
                    Assert.Equal("0", ObroLin.IniFile.Read("SFPUploadEmailOn", ini, "CyveVan"));
                }
            }
            finally
            {
                // When folders were created, the whole new tree is deleted. Otherwise only the INI
                // file is removed, leaving the existing folder as it was.
                if (made != null) Directory.Delete(made, true); else File.Delete(ini);
            }
        }

        [Fact]
        public void Billing_tab_lists_resends_and_cancels_a_bill()
        {
            var host = Host.SignIn();
            // A random user ID between 100000 and 999998 sets this bill, and its notification,
            // apart from other bills of firm 1.
            int user = new Random().Next(100000, 999999);
            // The bill is posted before the window opens, so the tab's grid lists it when it
            // loads.
            var bill = ApiOperations.PostEpayHistory(new EpayScreenModel { FirmId = 1, UserID = user, Names = "Billing Test", AmountValue = 12.5m, DateSent = DateTime.Now, EPayStatusValue = 1 });
            // stored reads the firm's e-pay history again on each call and picks this bill by ID.
            // Single throws if the bill is missing or appears twice.
            Func<EpayScreenModel> stored = () => ApiOperations.GetEpayHistoryList(new EpayGetModel { action = "firmusers" }).Single(b => b.ID == bill.ID);
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEpayHistory>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvEpayHistory");
                // Makes the current cell the first cell of the row whose cells hold the bill ID.
                // It is run again before each button so the buttons act on this bill.
                Action select = () => grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == bill.ID.ToString())).Cells[0];

                select();
                Host.Call(tab, "btnResendBillNotification_Click", tab, EventArgs.Empty);
                // A notification of type 3 for this user in firm 1's list shows that the resend
                // reached the portal.
                Assert.Contains(ApiOperations.GetNotifications("firmid", "1", false).NotificationList, n => n.UserID == user && n.NotificationType == 3);

                select();
                Host.Call(tab, "buttonCancelBill_Click", tab, EventArgs.Empty);
                // The cancel must leave the stored status equal to EpayStatuses.cancelled.
                Assert.Equal((int)EpayStatuses.cancelled, stored().EPayStatusValue);
            }
        }

        [Fact]
        public void Billing_tab_cancels_a_bill_at_its_own_amount()
        {
            var host = Host.SignIn();
            var bill = ApiOperations.PostEpayHistory(new EpayScreenModel { FirmId = 1, UserID = new Random().Next(100000, 999999), Names = "Cancel Test", AmountValue = 48.75m, DateSent = DateTime.Now, EPayStatusValue = 1 });
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEpayHistory>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvEpayHistory");
                grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == bill.ID.ToString())).Cells[0];
                Host.Call(tab, "buttonCancelBill_Click", tab, EventArgs.Empty);
            }
            // Read after the window is closed: the cancelled bill must still carry its amount of
            // 48.75.
            Assert.Equal(48.75m, ApiOperations.GetEpayHistoryList(new EpayGetModel { action = "firmusers" }).Single(b => b.ID == bill.ID).AmountValue);
        }

        [Fact]
        public void Reports_tab_lists_the_client_actions()
        {
            var host = Host.SignIn();
            var client = ApiOperations.GetClient("Doe, Jane (1234)");
            // Posting the client unchanged as an "edit" must give "Success". That edit is the
            // "Client edited" action the report below must list.
            Assert.Equal(ApiOperations.ClientEditStatus.Success, ApiOperations.PostClient(client, "edit", "", "n"));
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<GuestExchange.FrmReports>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvReportList");
                Assert.Contains(grid.Rows.Cast<DataGridViewRow>(), r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value).Contains("Client edited")));
            }
        }

        [Fact]
        public void Reports_tab_searches_the_employee_actions()
        {
            var host = Host.SignIn();
            // Saving the firm unchanged gives an employee action to search for. The portal must
            // reply "Settings saved".
            Assert.Equal("Settings saved", ApiOperations.PostFirm(ApiOperations.GetFirm("demofirm")));
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<GuestExchange.FrmReports>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvReportList");
                // Index 1 of the view combo moves the report to employee actions. Its action list
                // must then offer "Edit Employee".
                Host.Field<ComboBox>(tab, "cbDefaultClientView").SelectedIndex = 1;
                Assert.Contains(Host.Field<ComboBox>(tab, "cbAction").Items.Cast<KeyValuePair<string, string>>(), a => a.Value == "Edit Employee");
                // Searching with the first row's first cell must still list a row whose second
                // column reads "Settings".
                Host.Field<TextBox>(tab, "textBox1").Text = Convert.ToString(grid.Rows[0].Cells[0].Value);
                Assert.Contains(grid.Rows.Cast<DataGridViewRow>(), r => !r.IsNewRow && Convert.ToString(r.Cells[1].Value) == "Settings");
            }
        }

        [Fact]
        public void Grid_export_writes_a_workbook()
        {
            // With adding rows turned off, the grid has no blank new row to export.
            var grid = new DataGridView { AllowUserToAddRows = false };
            var form = new Form();
            form.Controls.Add(grid);
            // The grid is shown on a form and events are pumped so the bound grid builds its rows
            // before export.
            form.Show();
            // Bound to a table, as the tabs' grids are.
            var table = new DataTable();
            table.Columns.Add("Name", typeof(string));
            table.Columns.Add("Id", typeof(string));
            table.Rows.Add("Doe, Jane", "0123");
            grid.DataSource = table;
            Application.DoEvents();
            // Start is taken one second early, so a workbook written within the same second still
            // passes the time check.
            DateTime start = DateTime.Now.AddSeconds(-1);
            Utility.LoadExcel(grid);
            // LoadExcel is given no file name. The newest .xlsx in Application.Folder is taken as
            // the workbook it wrote.
            string book = Directory.GetFiles(Microsoft.Office.Interop.Excel.Application.Folder, "*.xlsx").OrderBy(File.GetLastWriteTime).Last();
            Assert.True(File.GetLastWriteTime(book) >= start);
            using (var wb = new XLWorkbook(book))
            {
                var sheet = wb.Worksheet(1);
                // Column A holds the grid's row headers (empty), as the clipboard copy gives them.
                Assert.Equal("Name", sheet.Cell(1, 2).GetString());
                Assert.Equal("Doe, Jane", sheet.Cell(2, 2).GetString());
                // The ID is kept as text (as ="0123" where the grid reports string cells; Mono's grid reports object).
                var id = sheet.Cell(2, 3);
                Assert.True(id.FormulaA1 == "\"0123\"" || id.GetString() == "0123", id.FormulaA1 + "|" + id.GetString());
            }
            form.Dispose();
        }

        [Fact]
        public void Clients_tab_creates_the_tax_programs_clients_after_confirming()
        {
            string first = Host.Unique("Aa"), last = Host.Unique("Zz");
            bool pressed = false;
            // Two rows, separated by a blank line, with columns Name, First, Last, ID, Email. The
            // portal name is Name plus the ID's last four digits: "123455678" gives "(5678)" and
            // "9999" gives "(9999)". The second row has no e-mail.
            BatchCreate(first + ", Ann\tAnn\t" + first + "\t123455678\tann@example.org\n\n" + last + ", Bo\tBo\t" + last + "\t9999\t\n",
                // A second press while the run is working starts nothing more.
                f => { if (!pressed) { pressed = true; SfpTests.PaneSession.Press(f, "Create"); SfpTests.PaneSession.Press(f, "Create"); } });
            // Every ticked client, the first row too, gets a portal named from the list.
            Assert.Equal("ann@example.org", ApiOperations.GetClient(first + ", Ann (5678)").Email);
            Assert.Equal(last + ", Bo (9999)", ApiOperations.GetClient(last + ", Bo (9999)").ClientPortalName);
        }

        [Fact]
        public void Clients_tab_creates_a_tax_program_client_whose_email_was_cleared()
        {
            string last = Host.Unique("Nm");
            bool pressed = false;
            // Later showings press Cancel only once the progress bar is hidden, that is, after the
            // run has ended.
            BatchCreate(last + ", Cy\tCy\t" + last + "\t7777\tcy@example.org\n", f =>
            {
                // The user clears the e-mail, which may be left blank: the grid then holds no value for it.
                if (!pressed) { pressed = true; Host.Field<DataGridView>(f, "dgvClientList").Rows[0].Cells[5].Value = null; SfpTests.PaneSession.Press(f, "Create"); }
                else if (!Host.Field<ProgressBar>(f, "progressBar1").Visible) SfpTests.PaneSession.Press(f, "Cancel");
            });
            // ?. turns a client that was never created into a failed name comparison instead of a
            // null reference.
            Assert.Equal(last + ", Cy (7777)", ApiOperations.GetClient(last + ", Cy (7777)")?.ClientPortalName);
        }

        [Fact]
        public void Clients_tab_shows_that_creating_the_tax_programs_clients_failed()
        {
            string last = Host.Unique("Dx");
            string progress = null;
            bool pressed = false;
            // The ID "123-45-6789" has dashes, and the row otherwise matches those that succeed.
            BatchCreate(last + ", Di\tDi\t" + last + "\t123-45-6789\tdi@example.org\n", f =>
            {
                if (!pressed) { pressed = true; SfpTests.PaneSession.Press(f, "Create"); }
                else if (!Host.Field<ProgressBar>(f, "progressBar1").Visible) { progress = Host.Field<Label>(f, "lblProgress").Text; SfpTests.PaneSession.Press(f, "Cancel"); }
            });
            // The worker stopped on the ID, which is not a number: the dialog says so instead of "Completed".
            Assert.StartsWith("Failed", progress);
        }

        /// <summary>
        /// Writes the tax program's client list with these rows and runs the Clients tab's batch create: the
        /// create dialog goes to answer each time it shows, and the client report is closed.
        /// </summary>
        private static void BatchCreate(string rows, Action<Form> answer)
        {
            // A fresh temp folder holds PREP1.clients: a title line, a preparer line, the
            // tab-separated column line, and then the given rows.
            string data = Path.Combine(Path.GetTempPath(), Host.Unique("calnelix-taxdata-"));
            Directory.CreateDirectory(data);
            File.WriteAllText(Path.Combine(data, "PREP1.clients"), "Client list\nPreparer PREP1\nName\tFirst\tLast\tID\tEmail\n" + rows);
            // NETTOPB_DATA is set before signing in and stays set for the rest of the process.
            Environment.SetEnvironmentVariable("NETTOPB_DATA", data);
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                // Both answer scopes are open while the click runs, because the report and the
                // create dialog both show during it.
                using (SfpTests.PaneSession.Answer("ZALNETEC Client Report", f => SfpTests.PaneSession.Press(f, "Close")))
                using (SfpTests.PaneSession.Answer("Create SFP Client List", answer))
                    Host.Call(tab, "btnTestBatchClientCreate_Click", tab, EventArgs.Empty);
            }
        }

        [Fact]
        public void Clients_tab_edits_and_deletes_a_client()
        {
            var host = Host.SignIn();
            string last = Host.Unique("Edit");
            string portal = last + ", Ed (4444)";
            ApiOperations.CreateSFPClientPortalName(new ApiServices.Models.CreateClientPortalModel(1, portal, "Ed", last, "4444", "", last + "Ed", "", -1, true));
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvClientList");
                // select makes the current cell the row whose first column equals the portal name.
                // It is run again before the delete so the delete acts on this client.
                Action select = () => grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == portal).Cells[0];

                select();
                // Editing opens the client's fields in the tab. btnOk_Click_1 saves them, and the
                // stored e-mail must then be the new one.
                Host.Call(tab, "btnEditCLient_Click", tab, EventArgs.Empty);
                Host.Field<TextBox>(tab, "EmailTXT").Text = "ed@example.org";
                Host.Call(tab, "btnOk_Click_1", tab, EventArgs.Empty);
                Assert.Equal("ed@example.org", ApiOperations.GetClient(portal).Email);

                select();
                // The delete asks in a "Delete Client" dialog. Answering Yes must remove the
                // client from the firm's list.
                using (SfpTests.PaneSession.Answer("Delete Client", f => SfpTests.PaneSession.Press(f, "Yes")))
                    Host.Call(tab, "btnDeleteClient_Click", tab, EventArgs.Empty);
                Assert.DoesNotContain(ApiOperations.GetClientListSetup("demofirm", ""), c => c.ClientPortalName == portal);
            }
        }

        [Fact]
        public void Clients_tab_keeps_an_edit_the_portal_did_not_take()
        {
            var host = Host.SignIn();
            string last = Host.Unique("Keep");
            string portal = last + ", Kay (5555)";
            ApiOperations.CreateSFPClientPortalName(new ApiServices.Models.CreateClientPortalModel(1, portal, "Kay", last, "5555", "", last + "Kay", "", -1, true));
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvClientList");
                grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == portal).Cells[0];
                Host.Call(tab, "btnEditCLient_Click", tab, EventArgs.Empty);
                Host.Field<TextBox>(tab, "EmailTXT").Text = "kay@example.org";

                // The portal cannot be reached: the user is told, and the edit stays open to save again.
                host.BaseApiUrl = "http://127.0.0.1:1/api/";
                bool told = false;
                // The original address is put back in finally even if the call throws, so later
                // calls reach the portal again.
                try
                {
                    using (SfpTests.PaneSession.Answer("Client Edit", f => { told = true; SfpTests.PaneSession.Press(f, "OK"); }))
                        Host.Call(tab, "btnOk_Click_1", tab, EventArgs.Empty);
                }
                finally { host.BaseApiUrl = SfpTests.PaneSession.Url; }
                // The user must have been told. Pressing OK again on the same open edit must then
                // store the new e-mail.
                Assert.True(told);
                Host.Call(tab, "btnOk_Click_1", tab, EventArgs.Empty);
                Assert.Equal("kay@example.org", ApiOperations.GetClient(portal).Email);
            }
        }

        [Fact]
        public void Clients_tab_tells_that_an_edited_portal_name_is_taken()
        {
            var host = Host.SignIn();
            string last = Host.Unique("Twin");
            string taken = last + ", Al (6666)", portal = last + ", Bea (6666)";
            ApiOperations.CreateSFPClientPortalName(new ApiServices.Models.CreateClientPortalModel(1, taken, "Al", last, "6666", "", last + "Al", "", -1, true));
            ApiOperations.CreateSFPClientPortalName(new ApiServices.Models.CreateClientPortalModel(1, portal, "Bea", last, "6666", "", last + "Bea", "", -1, true));
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvClientList");
                grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == portal).Cells[0];
                Host.Call(tab, "btnEditCLient_Click", tab, EventArgs.Empty);
                Host.Field<TextBox>(tab, "EmailTXT").Text = "bea@example.org";
                // With First set to "Al", the KeyUp handler rebuilds the portal name from Last,
                // First and the four digits. This gives the other client's name, "Twin…, Al
                // (6666)".
                Host.Field<TextBox>(tab, "FirstTXT").Text = "Al";
                Host.Call(tab, "FirstTXT_KeyUp_1", tab, new KeyEventArgs(Keys.A));
                Assert.Equal(taken, Host.Field<TextBox>(tab, "ClientPortalNameTXT").Text);

                // The portal refuses the name of the other client: the user is told, and the edit stays open.
                bool told = false;
                using (SfpTests.PaneSession.Answer("Client Edit", f => { told = true; SfpTests.PaneSession.Press(f, "OK"); }))
                    Host.Call(tab, "btnOk_Click_1", tab, EventArgs.Empty);
                Assert.True(told);
                // The edit panel is still open and the stored first name is still "Bea", so
                // nothing of the refused edit was saved.
                Assert.True(Host.Field<Panel>(tab, "panelEditClient").Visible);
                Assert.Equal("Bea", ApiOperations.GetClient(portal).FirstName);
            }
        }

        [Fact]
        public void Clients_tab_creates_a_client_with_its_local_folder()
        {
            var host = Host.SignIn();
            // The host's data path and folder-list file point into a fresh temp folder that has a
            // Clients subfolder, so the client's local folder can be looked for there.
            host.dataPath = Path.Combine(Path.GetTempPath(), Host.Unique("calnelix-data-"));
            Directory.CreateDirectory(Path.Combine(host.dataPath, "Clients"));
            host.DDMFLDRS = Path.Combine(host.dataPath, "DDMFLDRS.CFG");
            string last = Host.Unique("Zed");
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                Host.Call(tab, "btnAddNewClient_Click", tab, EventArgs.Empty);
                // Each KeyUp handler is fired after its text is set, so the tab rebuilds the
                // portal name from the first name, last name and ID.
                var keyUp = new KeyEventArgs(Keys.A);
                Host.Field<TextBox>(tab, "FirstTXT").Text = "Ann";
                Host.Call(tab, "FirstTXT_KeyUp_1", tab, keyUp);
                Host.Field<TextBox>(tab, "LastTXT").Text = last;
                Host.Call(tab, "LastTXT_KeyUp_1", tab, keyUp);
                Host.Field<TextBox>(tab, "SSNTXT").Text = "4321";
                Host.Call(tab, "SSNTXT_KeyUp_1", tab, keyUp);
                Host.Field<TextBox>(tab, "EmailTXT").Text = "ann@example.org";
                string portal = Host.Field<TextBox>(tab, "ClientPortalNameTXT").Text;
                Assert.Contains(last, portal);
                Host.Call(tab, "btnOk_Click_1", tab, EventArgs.Empty);

                Assert.Equal(portal, ApiOperations.GetClient(portal).ClientPortalName);
                // The local folder sits under Clients in a subfolder named by the portal name's
                // first letter, upper-cased. For example, "Doe, Jane (1234)" goes in
                // Clients\D\Doe, Jane (1234).
                Assert.True(Directory.Exists(Path.Combine(host.dataPath, "Clients", portal.Substring(0, 1).ToUpper(), portal)));
            }
        }

        [Fact]
        public void New_client_folder_writes_the_default_folder_list_into_the_data_path()
        {
            // Not the "wc" DDM: the folder list is the data path's own DDMFLDRS.CFG, made when missing.
            string data = Path.Combine(Path.GetTempPath(), Host.Unique("calnelix-data-"));
            Directory.CreateDirectory(Path.Combine(data, "Clients"));
            Directory.CreateDirectory(Path.Combine(data, "wc"));
            // The folder-list file named here is inside "wc" and does not exist. The call must
            // instead write DDMFLDRS.CFG into the data folder and make the client's folder under
            // Clients\D.
            Utility.AddClient("Doe, Jane (1234)", "D", data, Path.Combine(data, "wc", "DDMFLDRS.CFG"), "ar", "2024");
            Assert.True(File.Exists(Path.Combine(data, "DDMFLDRS.CFG")));
            Assert.True(Directory.Exists(Path.Combine(data, "Clients", "D", "Doe, Jane (1234)")));
        }

        [Fact]
        public void Clients_tab_sends_the_reset_password_and_organizer_emails()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmClientSetup>(window);
                var grid = Host.Field<DataGridView>(tab, "dgvClientList");
                grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => (string)r.Cells[0].Value == "Doe, Jane (1234)").Cells[0];
                Host.Call(tab, "btnResetPassword_Click", tab, EventArgs.Empty);
                // Each send is confirmed through the window's NotifySection, whose Tag holds a
                // notifyInfo with the text shown.
                Assert.Equal("Reset Password Email Sent", ((notifyInfo)window.NotifySection.Tag).ttText);
                Host.Call(tab, "btnSendOrganizerEmail_Click", tab, EventArgs.Empty);
                Assert.Equal("Organizer Email Sent", ((notifyInfo)window.NotifySection.Tag).ttText);
            }
        }

        [Fact]
        public void Employees_tab_adds_and_removes_an_employee()
        {
            var host = Host.SignIn();
            string login = Host.Unique("emp");
            // stored asks the portal again on each call whether any employee of the firm has this
            // login.
            Func<bool> stored = () => ApiOperations.GetEmployeeListSetup("demofirm", "").Any(e => e.LoginID == login);
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmployeeSetup>(window);
                Host.Call(tab, "btnAddNewEmployee_Click", tab, EventArgs.Empty);
                // Both e-mail boxes get the same address, and the login comes from Host.Unique so
                // runs do not clash.
                var fields = new Dictionary<string, string> { { "FirstTXT", "Em" }, { "LastTXT", "Ployee" }, { "txtUserName", login },
                    { "txtEmail", login + "@demofirm.example" }, { "txtConfirmEmail", login + "@demofirm.example" } };
                foreach (var field in fields) Host.Field<TextBox>(tab, field.Key).Text = field.Value;
                Host.Call(tab, "btnEmployeeOk_Click", tab, EventArgs.Empty);
                Assert.True(stored());

                var grid = Host.Field<DataGridView>(tab, "dgvEmployeeList");
                // The new employee's row is found by the login in any cell. The delete is
                // confirmed with Yes, after which the login must be gone.
                grid.CurrentCell = grid.Rows.Cast<DataGridViewRow>().First(r => r.Cells.Cast<DataGridViewCell>().Any(c => Convert.ToString(c.Value) == login)).Cells[0];
                using (SfpTests.PaneSession.Answer("Delete employee", f => SfpTests.PaneSession.Press(f, "Yes")))
                    Host.Call(tab, "btnDeleteEmployee_Click", tab, EventArgs.Empty);
                Assert.False(stored());
            }
        }

        [Fact]
        public void Employees_tab_opens_a_new_employee_with_no_row_selected()
        {
            var host = Host.SignIn();
            using (var window = Host.Open(host))
            {
                var tab = Host.Tab<FrmEmployeeSetup>(window);
                // With no current cell, Add must still open the form in create mode, shown by its
                // "Create Employee" label.
                Host.Field<DataGridView>(tab, "dgvEmployeeList").CurrentCell = null;
                Host.Call(tab, "btnAddNewEmployee_Click", tab, EventArgs.Empty);
                Assert.Equal("Create Employee", Host.Field<Label>(tab, "lblEmployeeEditNew").Text);
            }
        }
    }
}

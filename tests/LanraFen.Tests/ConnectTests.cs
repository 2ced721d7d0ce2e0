/*
 * UI tests for the Connect tab, which sends a client's demographics between a local tax-return
 * export and the portal and bills the client. WriteTaxReturn puts a one-record export file under
 * Work. AnswerSsn answers the SSN confirmation with the same Ssn, so the export, the prompt and
 * the portal record all refer to one person. DownloadProfile posts a portal profile, answers the
 * prompts, clicks Download and returns the import file that was written. Each result is read back
 * through ApiOperations using the open client's SelectedUserID.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using LanraFen.SupportingForms;
using Xunit;

namespace LanraFen.Tests
{
    public class ConnectTests : PaneTest
    {
        /// <summary>
        /// The same nine digits are used as the export's first field, as the answer to the SSN
        /// prompt and as the file name, so all three must stay in step.
        /// </summary>
        private const string Ssn = "123450987";

        /// <summary>The tax program's demographics export (report 5) of a 1040 for Ssn.</summary>
        private void WriteTaxReturn(string returnType = "1040", string spouseBirthDate = "")
        {
            // The record has 26 tab-separated fields: SSN, first and last name, phone, email and
            // birth date come first, the spouse birth date is at index 11, the street, city, state
            // and ZIP are at 12 to 15, and the county and return type are at 23 and 24.
            string[] fields = { Ssn, "Tess", "Tester", "5551234567", "tess@test.example", "01/15/1980", "", "", "", "", "", spouseBirthDate, "1 Main St", "Springfield", "IL", "62701",
                "", "", "", "", "", "", "", "Sangamon", returnType, "" };
            string folder = Directory.CreateDirectory(Path.Combine(Work, "TaxData", "24")).FullName;
            // Three header lines come before the single data line, and the file is named after the
            // Ssn with extension .5.
            File.WriteAllLines(Path.Combine(folder, Ssn + ".5"), new[] { "Demographics", "report", "header", string.Join("\t", fields) });
        }

        /// <summary>
        /// The confirmation form is an InputBox; its Value is filled in with Ssn before OK is
        /// pressed.
        /// </summary>
        private void AnswerSsn() => Dialogs.On("Confirm SSN", f => { ((InputBox)f).Value = Ssn; Modals.Press(f, "OK"); });

        /// <summary>
        /// This is the portal user id of the open client, and every portal lookup in these tests
        /// uses it.
        /// </summary>
        private int SelectedUser => Pane.oApiGlobals.SelectedUserID;

        /// <summary>
        /// Puts this profile on the portal and downloads it into the open client, confirming the download;
        /// returns the lines of the import file it writes.
        /// </summary>
        private string[] DownloadProfile(Demographics portal)
        {
            ApiOperations.PostDemographics(portal, "n");
            AnswerSsn();
            // After Download is pressed, the dialog is closed if it is still open, so that a
            // dialog left open cannot stall the test.
            Dialogs.On("Personal Data Update", f => { Modals.Press(f, "Download"); if (!f.IsDisposed) f.Close(); });

            Connect().Controls.Find("DownloadBTN", true).OfType<Button>().Single().PerformClick();

            // The expected import file name is the first eight digits of Ssn with extension 7D9.
            // If the file is missing, the captions that appeared are put into the failure message.
            Assert.True(File.Exists(Path.Combine(ImportFolder, "12345098.7D9")), string.Join("|", Dialogs.Captions));
            return File.ReadAllLines(Path.Combine(ImportFolder, "12345098.7D9"));
        }

        private static FrmConnect Connect()
        {
            FrmConnect connect = Tab<FrmConnect>();
            connect.Activate();
            return connect;
        }

        [Fact]
        public void Upload_profile_sends_the_returns_demographics_to_the_portal()
        {
            SignIn();
            OpenClient(NewClient());
            WriteTaxReturn();
            AnswerSsn();
            Dialogs.On("Confirm Taxpayer", f => Modals.Press(f, "Yes"));

            Connect().Controls.Find("UploadBTN", true).OfType<Button>().Single().PerformClick();

            // The uploaded profile must carry the export's first name and city.
            Demographics sent = ApiOperations.GetDemographics(SelectedUser.ToString());
            Assert.Equal("Tess", sent.TaxPayer.FirstName);
            Assert.Equal("Springfield", sent.City);
            // After an upload FromTS is 1. After a download, in
            // Download_profile_writes_the_clients_changes_to_the_import_file, it is 3.
            Assert.Equal(1, ApiOperations.GetAmount(SelectedUser.ToString()).FromTS);
        }

        [Fact]
        public void Upload_profile_keeps_the_health_exchange_flag_of_the_existing_portal_profile()
        {
            SignIn();
            OpenClient(NewClient());
            WriteTaxReturn();
            // The profile already on the portal has its health-exchange flag set. The export has
            // no such field, so the upload must keep the flag and not clear it.
            Demographics existing = new Demographics(new Filer(-1, -1, -1, "Tess", "Tester", "", "", Ssn, "", "", "", new DateTime(1980, 1, 15)), null,
                SelectedUser, "1 Main St", "Springfield", "IL", "62701", false, true, true, 0m, 1, 0, "Sangamon", new System.Collections.Generic.List<Dependant>());
            ApiOperations.PostDemographics(existing, "n");
            AnswerSsn();
            Dialogs.On("Confirm Taxpayer", f => Modals.Press(f, "Yes"));

            Connect().Controls.Find("UploadBTN", true).OfType<Button>().Single().PerformClick();

            Assert.True(ApiOperations.GetDemographics(SelectedUser.ToString()).HealthInsurancePurchasedFromHealthExchange);
        }

        [Fact]
        public void Upload_profile_sends_the_address_when_a_birth_date_does_not_parse()
        {
            SignIn();
            OpenClient(NewClient());
            // "00/00/0000" is not a valid date, and the upload must still send the rest of the
            // profile, the address included.
            WriteTaxReturn(spouseBirthDate: "00/00/0000");
            AnswerSsn();
            Dialogs.On("Confirm Taxpayer", f => Modals.Press(f, "Yes"));

            Connect().Controls.Find("UploadBTN", true).OfType<Button>().Single().PerformClick();

            Assert.Equal("Springfield", ApiOperations.GetDemographics(SelectedUser.ToString()).City);
        }

        [Fact]
        public void Upload_profile_refuses_a_return_that_is_not_a_1040()
        {
            SignIn();
            OpenClient(NewClient());
            // The return type field holds "1120" in place of "1040".
            WriteTaxReturn("1120");
            AnswerSsn();
            Dialogs.On("Upload Profile", f => Modals.Press(f, "OK"));

            Connect().Controls.Find("UploadBTN", true).OfType<Button>().Single().PerformClick();

            Assert.Contains("Upload Profile", Dialogs.Captions);
            // After the refusal the portal still has no profile for this user.
            Assert.Null(ApiOperations.GetDemographics(SelectedUser.ToString()));
        }

        [Fact]
        public void Download_profile_writes_the_clients_changes_to_the_import_file()
        {
            SignIn();
            OpenClient(NewClient());
            WriteTaxReturn();
            // The portal copy differs from the export in its first name (Tessa) and its street (9
            // Elm St). Both changed values must end up at the end of some line of the import file.
            Demographics portal = new Demographics(new Filer(-1, -1, -1, "Tessa", "Tester", "", "", Ssn, "", "", "", new DateTime(1980, 1, 15)), null,
                SelectedUser, "9 Elm St", "Springfield", "IL", "62701", false, false, true, 0m, 1, 0, "Sangamon", new System.Collections.Generic.List<Dependant>());
            string[] lines = DownloadProfile(portal);
            Assert.Contains(lines, l => l.EndsWith("Tessa"));
            Assert.Contains(lines, l => l.EndsWith("9 Elm St"));
            Assert.Equal(3, ApiOperations.GetAmount(SelectedUser.ToString()).FromTS);
        }

        [Fact]
        public void Download_profile_without_a_current_return_shows_the_dependents_the_client_added()
        {
            SignIn();
            OpenClient(NewClient());
            // No export is written, so there is no current return. The portal profile brings one
            // dependent that the client added.
            Demographics portal = new Demographics(new Filer(-1, -1, -1, "Tess", "Tester", "", "", Ssn, "", "", "", new DateTime(1980, 1, 15)), null,
                SelectedUser, "1 Main St", "Springfield", "IL", "62701", false, false, true, 0m, 1, 0, "Sangamon",
                new System.Collections.Generic.List<Dependant> { new Dependant(0, 0, "Tim", "Tester", "", "", "987654321", new DateTime(2015, 6, 1), true, false) });
            ApiOperations.PostDemographics(portal, "n");
            AnswerSsn();
            bool shown = false;
            // Instead of pressing Download, the handler records whether the update dialog contains
            // the DGVDependent1 grid and then closes the dialog.
            Dialogs.On("Personal Data Update", f => { shown = f.Controls.Find("DGVDependent1", true).Any(); f.Close(); });

            Connect().Controls.Find("DownloadBTN", true).OfType<Button>().Single().PerformClick();

            Assert.True(shown, string.Join("|", Dialogs.Captions));
        }

        [Fact]
        public void Download_profile_of_a_portal_profile_without_a_dependents_list_writes_the_import_file()
        {
            SignIn();
            OpenClient(NewClient());
            WriteTaxReturn();
            Demographics portal = new Demographics(new Filer(-1, -1, -1, "Tessa", "Tester", "", "", Ssn, "", "", "", new DateTime(1980, 1, 15)), null,
                SelectedUser, "9 Elm St", "Springfield", "IL", "62701", false, false, true, 0m, 1, 0, "Sangamon", null);
            Assert.Contains(DownloadProfile(portal), l => l.EndsWith("Tessa"));
        }

        [Fact]
        public void Download_profile_offers_a_spouse_birth_date_the_client_changed()
        {
            SignIn();
            OpenClient(NewClient());
            WriteTaxReturn(spouseBirthDate: "03/04/1982");
            // The portal's spouse birth date is 1981-02-03 and the export's is 03/04/1982. The
            // import line must end with the portal value written as MM/dd/yyyy, that is
            // "02/03/1981".
            Demographics portal = new Demographics(new Filer(-1, -1, -1, "Tess", "Tester", "", "", Ssn, "5551234567", "tess@test.example", "", new DateTime(1980, 1, 15)),
                new Filer(-1, -1, -1, "", "", "", "", "", "", "", "", new DateTime(1981, 2, 3)),
                SelectedUser, "1 Main St", "Springfield", "IL", "62701", false, false, true, 0m, 1, 0, "Sangamon", new System.Collections.Generic.List<Dependant>());
            Assert.Contains(DownloadProfile(portal), l => l.EndsWith("02/03/1981"));
        }

        [Fact]
        public void Bill_without_an_e_Pay_account_is_refused_with_the_sign_up_link()
        {
            SignIn();
            OpenClient(NewClient());
            FrmConnect connect = Connect();
            // The client has no e-Pay account, so a valid amount of 25.00 must still be refused.
            connect.Controls.Find("textBoxAmount", true).Single().Text = "25.00";

            connect.Controls.Find("ChargeBTN", true).OfType<Button>().Single().PerformClick();

            Assert.Equal(new[] { "e-Pay Account" }, Dialogs.Captions);
            // The refusal must leave nothing owed on the portal, so AmountDue stays 0.
            Assert.Equal(0m, ApiOperations.GetAmount(SelectedUser.ToString()).AmountDue);
        }

        [Fact]
        public void Bill_with_only_a_decimal_point_asks_for_an_amount()
        {
            SignIn();
            OpenClient(NewClient());
            FrmConnect connect = Connect();
            // A lone "." is not an amount. Pump lets the prompt appear before the captions are
            // read.
            connect.Controls.Find("textBoxAmount", true).Single().Text = ".";

            connect.Controls.Find("ChargeBTN", true).OfType<Button>().Single().PerformClick();
            Pump();

            // The only dialog is the one that asks for an amount.
            Assert.Equal(new[] { "Send Payment" }, Dialogs.Captions);
        }
    }
}

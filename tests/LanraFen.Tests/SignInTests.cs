/*
 * Covers portal sign-in as the pane drives it: the firm check, the login page, logout through the
 * same button, a reused saved session, a client opened while signed out, a rejected password, and
 * a firm with no portal. Each test builds its pane through NewPane or SignIn from PaneTest and
 * reads the pane's connection state and its docked tabs afterward.
 */
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using Xunit;

namespace LanraFen.Tests
{
    public class SignInTests : PaneTest
    {
        [Fact]
        public void Login_opens_the_portal_and_Logout_ends_the_session()
        {
            NewPane();
            // The firm check runs before the login page is shown, and it sets bFirmHasSFPAccount.
            Pane.oConnect.ConnectCheckFirmAndLogin(Pane, Account, null);
            Pane.oConnect.ShowSFPLoginPage(true, "");
            Pane.oConnect.LoginPage.Login("preparer1", "Secret#1");

            Assert.True(Pane.oConnect.bFirmHasSFPAccount);
            Assert.True(Pane.oConnect.bPortalLoginStatus);
            Assert.Equal("demofirm", Pane.oApiGlobals.LoggedInUserDomainName);
            // After a good login the pane docks the select-client page, since no client is open
            // yet.
            Assert.NotNull(Tab<SelectClientMessage>());

            // The same button signs out when signed in. Afterward the login tab is back, and a
            // validation call with an empty token returns null.
            Field<Button>(Pane, "btnLogin").PerformClick();

            Assert.False(Pane.oConnect.bPortalLoginStatus);
            Assert.NotNull(Tab<LoginPage>());
            Assert.Null(ApiOperations.ValidateUserToken("", Account, ApiUrl));
        }

        [Fact]
        public void A_saved_session_signs_in_without_the_login_page()
        {
            SignIn();
            // Disposing the first pane leaves the saved token in the per-run config folder, so a
            // fresh pane finds it.
            Pane.Close();
            Pane.Dispose();

            NewPane();
            // No login page is shown here, so the session can only come from the saved token.
            Pane.oConnect.ConnectCheckFirmAndLogin(Pane, Account, null);

            Assert.True(Pane.oConnect.bPortalLoginStatus);
            Assert.Equal("preparer1", Pane.oApiGlobals.LoggedInUserUserName);
        }

        [Fact]
        public void A_client_opened_before_sign_in_keeps_its_account_and_folders()
        {
            SignIn();
            string name = NewClient();
            Field<Button>(Pane, "btnLogin").PerformClick();
            // The client is opened while signed out, carrying the ERO account and password that
            // later must survive the sign-in.
            OpenClient(name, "12345", "efile99");

            // The sign-in opens the client again, without the host's folders.
            Pane.oConnect.LoginPage.Login("preparer1", "Secret#1");

            Assert.Equal(name, Pane.GetClientName());
            Assert.Equal(ImportFolder, Pane.oConnect.DataImportPath);
            // The ERO values, the account and the tree's folder path all match what OpenClient
            // passed, even though the sign-in reopened the client itself.
            Assert.Equal(new[] { Account, "12345", "efile99", System.IO.Path.Combine(Work, name) }, new[] { Pane.oConnect.AccountNumber, Pane.oConnect.EROAccountNumber, Pane.oConnect.EROPassWord, ApplicationState.DdmTreeSelectedClientFolderPath });
        }

        [Fact]
        public void A_wrong_password_keeps_the_login_page_with_the_reason()
        {
            NewPane();
            Pane.oConnect.ConnectCheckFirmAndLogin(Pane, Account, null);
            Pane.oConnect.ShowSFPLoginPage(true, "");

            Pane.oConnect.LoginPage.Login("preparer1", "wrong");

            Assert.False(Pane.oConnect.bPortalLoginStatus);
            // The same LoginPage instance stays docked, and its message label carries the server's
            // reason.
            Assert.Same(Pane.oConnect.LoginPage, Tab<LoginPage>());
            Assert.Equal("The password is not correct.", Pane.oConnect.LoginPage.Controls.Find("labelMessage", true).Single().Text);
        }

        [Fact]
        public void A_firm_without_a_portal_gets_the_sign_up_page()
        {
            NewPane();
            // The seed has no portal for account 99999, so the firm check reports none, and the
            // login leads to the sign-up page instead.
            Pane.oConnect.ConnectCheckFirmAndLogin(Pane, "99999", null);
            Assert.False(Pane.oConnect.bFirmHasSFPAccount);

            Pane.oConnect.ShowSFPLoginPage(true, "");
            Pane.oConnect.LoginPage.Login("preparer1", "Secret#1");

            Assert.NotNull(Tab<SFPSignUp>());
            Assert.False(Pane.oConnect.bPortalLoginStatus);
        }
    }
}

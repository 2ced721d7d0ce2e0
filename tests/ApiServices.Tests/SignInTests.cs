/*
 * Checks signing in to the portal and keeping the sign-in token. A right password stores a token
 * that validates again. A wrong password, an unknown account and an unreachable server each give
 * their own code. Signing out makes later calls fail, and the token store keeps the latest token
 * for each preparer until it is removed.
 */
using ApiServices.classes;
using System;
using Xunit;

namespace ApiServices.Tests
{
    public class SignInTests
    {
        [Fact]
        public void RightPasswordSavesTokenThatValidates()
        {
            var glb = Portal.SignIn();
            Assert.Equal("demofirm", glb.LoggedInUserDomainName);
            Assert.Equal(1, glb.LoggedInUserFirmID);

            // ValidateUserToken rebuilds the signed-in user from the token saved by the sign-in
            // just made, for this preparer, account and address.
            var again = ApiOperations.ValidateUserToken(Portal.Preparer, Portal.Account, Portal.Url, IntPtr.Zero);
            Assert.NotNull(again);
            Assert.Equal("preparer1", again.LoggedInUserUserName);
            Assert.Equal("connected", ApiOperations.ValidateConnection("myportaltest"));
        }

        [Fact]
        public void WrongPasswordUnknownAccountAndNoServerGiveCodes()
        {
            ApiOperations.SetBaseApiCall(IntPtr.Zero, Portal.Url, Portal.Account, "", "NOBODY");
            Assert.Null(ApiOperations.AuthenticateUser("preparer1", "wrong", out string code));
            Assert.Equal("401", code);
            // A failed sign-in keeps no token for the preparer NOBODY, so validation returns null.
            Assert.Null(ApiOperations.ValidateUserToken("NOBODY", Portal.Account, Portal.Url));

            ApiOperations.SetBaseApiCall(IntPtr.Zero, Portal.Url, "99999", "", "NOBODY");
            Assert.Null(ApiOperations.AuthenticateUser("preparer1", "Secret#1", out code));
            Assert.Equal("404", code);

            // With an address where no portal answers, sign-in reports code 451 and a client post
            // reports a missing connection.
            ApiOperations.SetBaseApiCall(IntPtr.Zero, "http://127.0.0.1:9/api/", Portal.Account, "", "NOBODY");
            Assert.Null(ApiOperations.AuthenticateUser("preparer1", "Secret#1", out code));
            Assert.Equal("451", code);
            Assert.Equal(ApiOperations.ClientEditStatus.NoInternetError, ApiOperations.PostClient(new Models.EditClientPortalModel(), "edit", "", "y"));
        }

        [Fact]
        public void SignedOutCallsAreRefused()
        {
            Portal.SignIn();
            // Removing the preparer signs out. Afterwards client lookups return null, posts say a
            // sign-in is needed, and the token no longer validates.
            ApiOperations.RemoveDDMPreparer(Portal.Preparer);
            Assert.Null(ApiOperations.GetClient("Doe, Jane (1234)"));
            Assert.Equal(ApiOperations.ClientEditStatus.YouNeedToBeLoggedIn, ApiOperations.PostClient(new Models.EditClientPortalModel(), "edit", "", "y"));
            Assert.Null(ApiOperations.ValidateUserToken(Portal.Preparer, Portal.Account, Portal.Url));
        }

        [Fact]
        public void PreparerTokenIsSavedLoadedAndRemoved()
        {
            var store = new UserAPIToken();
            store.LoadAPITokenFile();
            UserAPIToken.SaveAPITokenFile("777", "user7", "tok-1", "PREP7");
            // Saving again under the same account and preparer replaces the token. The key built
            // with an empty user name still finds it, and the store loaded before both saves
            // returns the later token.
            UserAPIToken.SaveAPITokenFile("777", "user7", "tok-2", "PREP7");
            var key = new UserAPIToken.UserAPIData("777", "", "PREP7");
            Assert.Equal("tok-2", store.GetAPITokenForUser(key).APIToken);

            UserAPIToken.RemoveAPIUser("PREP7");
            Assert.Null(store.GetAPITokenForUser(key));
        }
    }
}

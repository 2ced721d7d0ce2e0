/*
 * Exercises ApiOperations' firm and client-portal calls, each test first signing in through
 * Portal.SignIn. The tests cover firm lookup, the KBA failure flag, a firm setting saved and read
 * back, and a client portal's whole course: create, duplicate refusal, edit, lookups, rejected
 * edits and delete. New client names are built with Portal.Unique and then looked up by that same
 * name.
 */
using ApiServices.Models;
using System.Linq;
using Xunit;

namespace ApiServices.Tests
{
    public class FirmAndClientTests
    {
        [Fact]
        public void FindFirmWithAndWithoutPortal()
        {
            Portal.SignIn();
            // A known firm code yields the firm name; an unknown one yields the string "False",
            // not null or "".
            Assert.Equal("demofirm", ApiOperations.FindSFPFirm("12345"));
            Assert.Equal("False", ApiOperations.FindSFPFirm("99999"));
        }

        [Fact]
        public void KbaLimitIsReported()
        {
            Portal.SignIn();
            // UserId is left empty, so only the SSN decides: the first is expected to have failed
            // KBA, the second not.
            Assert.True(ApiOperations.HasFailedKBA(new MVCWEBAPI.Models.CheckKBAStatus { SSN = "999-88-7777", UserId = "" }));
            Assert.False(ApiOperations.HasFailedKBA(new MVCWEBAPI.Models.CheckKBAStatus { SSN = "123-45-6789", UserId = "" }));
        }

        [Fact]
        public void FirmSettingsAndUsersRoundTrip()
        {
            Portal.SignIn();
            var firm = ApiOperations.GetFirm("demofirm");
            firm.ClientFileExpiration = 45;
            // Re-reading through a fresh GetFirm proves PostFirm stored the 45, not just the local
            // object.
            ApiOperations.PostFirm(firm);
            Assert.Equal(45, ApiOperations.GetFirm("demofirm").ClientFileExpiration);
            Assert.Contains(ApiOperations.GetFirmUsers(), u => u.ClientPortalName == "Doe, Jane (1234)" && u.LoginID == "janedoe");
            Assert.Equal("Demo Tax Firm", ApiOperations.GetAccountSettings("demofirm").FirmName);
            // GetAccountSettings takes the firm code as well as the firm name.
            Assert.True(ApiOperations.GetAccountSettings("12345").chkShowOrganizer);
        }

        [Fact]
        public void CreateEditAndFindClientPortal()
        {
            var glb = Portal.SignIn();
            string name = Portal.Unique("Roe, Rick ") + " (5678)";
            var created = ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(glb.LoggedInUserFirmID, name, "Rick", "Roe", "5678", "rick@client.example", "", "", 0, false));
            Assert.Contains("portal created", created.ErrorText.ToLower());
            Assert.Equal(ClientCreateStatus.Success, created.CreateStatus);
            Assert.True(ApiOperations.DoesUsernameExist(created.UserName));

            // The duplicate differs only in letter case, so portal names must clash
            // case-insensitively; the failed result then posts as no edit.
            var dup = ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(glb.LoggedInUserFirmID, name.ToUpper(), "Rick", "Roe", "5678", "", "", "", -1, false));
            Assert.Contains("this portal exists", dup.ErrorText.ToLower());
            Assert.Equal(ClientCreateStatus.Duplicates, dup.CreateStatus);
            Assert.Equal(ApiOperations.ClientEditStatus.NoClientEditMade, ApiOperations.PostSFPClient(dup));

            var client = ApiOperations.GetClient(name);
            client.Email = "rick.new@client.example";
            Assert.Equal(ApiOperations.ClientEditStatus.Success, ApiOperations.PostClient(client, "edit", "", "y"));
            Assert.Equal("rick.new@client.example", ApiOperations.GetClient(name).Email);

            // A lower-case lookup returns the stored spelling; an unknown name returns "" rather
            // than null.
            Assert.Equal(name, ApiOperations.FindSFPClientPortalName(glb.LoggedInUserFirmID, name.ToLower()));
            Assert.Equal("", ApiOperations.FindSFPClientPortalName(glb.LoggedInUserFirmID, "Nobody (0000)"));
            Assert.Equal(client.ID, ApiOperations.CheckForUser(new CheckForUserModel { ClientPortalName = name }).UserID);
            // Each client folder key is expected as firms/demofirm/Users/Clients/, the portal
            // name, then a slash.
            Assert.Contains(ApiOperations.GetClientList(), c => c.FolderName == name && c.FolderS3Key == "firms/demofirm/Users/Clients/" + name + "/");
            Assert.Contains(ApiOperations.GetClientListSetup("demofirm", ""), c => c.ClientPortalName == name && c.email == "rick.new@client.example");
            Assert.False(ApiOperations.DoesUsernameExist(Portal.Unique("nobody")));
        }

        [Fact]
        public void ClientErrorsAreReported()
        {
            var glb = Portal.SignIn();
            var jane = ApiOperations.GetClient("Doe, Jane (1234)");
            string name = Portal.Unique("Poe, Pam ") + " (1111)";
            ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(glb.LoggedInUserFirmID, name, "Pam", "Poe", "1111", "pam@client.example", "", "", -1, false));
            var pam = ApiOperations.GetClient(name);

            pam.ClientPortalName = jane.ClientPortalName;
            Assert.Equal(ApiOperations.ClientEditStatus.PortalExists, ApiOperations.PostClient(pam, "edit", "", "y"));
            pam.ClientPortalName = name;
            pam.UserName = jane.UserName;
            Assert.Equal(ApiOperations.ClientEditStatus.LoginExists, ApiOperations.PostClient(pam, "edit", "", "y"));
            // UserName still holds Jane's login here, so the expected result needs the
            // invalid-name check to win over the login clash.
            pam.ClientPortalName = "Bad/Name";
            Assert.Equal(ApiOperations.ClientEditStatus.ClientInvalidName, ApiOperations.PostClient(pam, "edit", "", "y"));
            // An unknown existing name with ID -5 is expected to report no firm match rather than
            // a missing client.
            Assert.Equal(ApiOperations.ClientEditStatus.NoFirmMatchFound, ApiOperations.PostClient(new EditClientPortalModel { ExistingPortalName = "Nobody (0000)", ID = -5 }, "edit", "", "y"));
            Assert.Null(ApiOperations.GetClient("Nobody (0000)"));
            Assert.Equal(-1, ApiOperations.CheckForUser(new CheckForUserModel { ClientPortalName = "Nobody (0000)" }).UserID);

            // No email address turns the create into PartialSuccess, where the earlier create with
            // an email gave Success.
            var noMail = ApiOperations.CreateSFPClientPortalName(new CreateClientPortalModel(glb.LoggedInUserFirmID, Portal.Unique("Nomail ") + " (2)", "N", "M", "2", "", "", "", 0, false));
            Assert.Equal(ClientCreateStatus.PartialSuccess, noMail.CreateStatus);

            // Deleting through PostClient's "deleteclient" action makes GetClient return null for
            // the name afterwards.
            Assert.Equal(ApiOperations.ClientEditStatus.Success, ApiOperations.PostClient(ApiOperations.GetClient(name), "deleteclient", "", "y"));
            Assert.Null(ApiOperations.GetClient(name));
        }
    }
}

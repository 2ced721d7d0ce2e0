/*
 * Exercises the portal client's static calls end to end against a running portal, one test per
 * area: employees, account and email settings, notifications, connect features with payments and
 * client profiles, file exchanges, uploads with their listings and reports, instance-bound calls,
 * and forms. Every test first calls Portal.SignIn, which sets the static base address, account and
 * preparer that the static ApiOperations calls then use. The tests rely on records seeded in the
 * portal, such as the demofirm domain, the client "Doe, Jane (1234)" and exchanges 500 and 600.
 * New names come from Portal.Unique, so reruns do not collide with data left by earlier runs.
 */
using ApiServices.Models;
using MVCWEBAPI.Models;
using System;
using System.ComponentModel;
using System.Linq;
using Xunit;

namespace ApiServices.Tests
{
    public class PortalDataTests
    {
        [Fact]
        public void EmployeesAreCreatedEditedAndRefused()
        {
            Portal.SignIn();
            // Unique appends the first six hex characters of a new GUID, for example emp3f9a1c, so
            // each run creates a login that does not exist yet.
            string login = Portal.Unique("emp");
            var emp = new EmployeeListSetup { LoginID = login, Email = login + "@demofirm.example", First = "Em", Last = "Ployee", AccessLevelValue = 2 };
            Assert.Equal(ApiOperations.ClientEditStatus.AddSuccess, ApiOperations.CreateSFPEmployee(emp));
            // Posting the same model a second time must be refused because its login is already
            // taken.
            Assert.Equal(ApiOperations.ClientEditStatus.UserNameAlreadyExists, ApiOperations.CreateSFPEmployee(emp));
            // The space and the exclamation mark make the login invalid, and the test expects a
            // character error rather than a duplicate error.
            emp.LoginID = "bad login!";
            Assert.Equal(ApiOperations.ClientEditStatus.InvalidCharacters, ApiOperations.CreateSFPEmployee(emp));

            // The create call returns only a status, so the new employee's ID is found by listing
            // the firm's employees and matching the unique login. Single fails if that login
            // appears zero times or more than once.
            var listed = ApiOperations.GetEmployeeListSetup("demofirm", "").Single(e => e.LoginID == login);
            var stored = ApiOperations.GetEmployee(listed.ID.ToString());
            stored.Last = "Changed";
            Assert.Equal(ApiOperations.ClientEditStatus.UpdateSuccess, ApiOperations.PostEmployee(stored, "edit", "", "y"));
            Assert.Equal("Changed", ApiOperations.GetEmployee(listed.ID.ToString()).Last);
            // This address belongs to the signed-in preparer, so the edit must be refused as an
            // address already in use.
            stored.Email = "preparer1@demofirm.example";
            Assert.Equal(ApiOperations.ClientEditStatus.EmailAddressInUse, ApiOperations.PostEmployee(stored, "edit", "", "y"));
            // The delete action reports its success as AddSuccess, and afterwards fetching the
            // employee by its ID yields null.
            Assert.Equal(ApiOperations.ClientEditStatus.AddSuccess, ApiOperations.PostEmployee(stored, "deleteemployee", "", "y"));
            Assert.Null(ApiOperations.GetEmployee(listed.ID.ToString()));
        }

        [Fact]
        public void AccountAndEmailSettingsRoundTrip()
        {
            Portal.SignIn();
            // The footer is posted for the demofirm domain and read back through the Footer part.
            // The default settings must carry a non-empty organizer.
            ApiOperations.PostAccountEmailSettings(new AccountEmailSettings { Footer = "<p>Footer</p>", DomainName = "demofirm" });
            Assert.Equal("<p>Footer</p>", ApiOperations.GetAccountEmailSettings("demofirm", "Footer").Footer);
            Assert.False(string.IsNullOrEmpty(ApiOperations.GetAccountEmailSettingsDefault("demofirm", "Footer").Organizer));

            var note = ApiOperations.GetAccountEmailNotificationSettings("demofirm", "");
            // Only LowStorageWarning is changed on the fetched settings, and both the reply of the
            // post and a fresh read must show 80.
            note.LowStorageWarning = 80;
            Assert.Equal(80, ApiOperations.PostAccountEmailNotificationSettings(note).LowStorageWarning);
            Assert.Equal(80, ApiOperations.GetAccountEmailNotificationSettings("demofirm", "").LowStorageWarning);
            Assert.Contains("files waiting", ApiOperations.GetClientEmailText("sendexchangeemail"));
        }

        [Fact]
        public void NotificationsAreGivenAndRemoved()
        {
            var glb = Portal.SignIn();
            // The seeded client is looked up by its display name to get the numeric ID that
            // notifications are keyed on.
            int clientId = ApiOperations.GetClient("Doe, Jane (1234)").ID;
            ApiOperations.PostSignatureDocumentUploadNotification(clientId);
            var list = ApiOperations.GetNotifications("userid", glb.LoggedInUserFirmID.ToString(), true).NotificationList;
            // Several entries for this client can be listed, and Last takes the final one.
            var n = list.Last(x => x.UserID == clientId);
            // The stored number is mapped to its enum member name, and that member's Description
            // attribute must read Signatures. A number with no matching member would leave name
            // null, and GetMember would then throw.
            string name = Enum.GetName(typeof(ApiOperations.NotificationTypes), n.NotificationType);
            var description = (DescriptionAttribute)typeof(ApiOperations.NotificationTypes).GetMember(name)[0].GetCustomAttributes(typeof(DescriptionAttribute), false)[0];
            Assert.Equal("Signatures", description.Description);

            // The "all" mode removes the client's notifications for this firm, so the follow-up
            // list must hold none for that user.
            ApiOperations.RemoveNotifications(clientId.ToString(), glb.LoggedInUserFirmID.ToString(), "all");
            Assert.DoesNotContain(ApiOperations.GetNotifications("userid", glb.LoggedInUserFirmID.ToString(), true).NotificationList, x => x.UserID == clientId);
        }

        [Fact]
        public void ConnectFeaturesEpayAndProfileRoundTrip()
        {
            var glb = Portal.SignIn();
            var features = ApiOperations.GetConnectFeatures(glb.LoggedInUserFirmID.ToString());
            // PY is flipped rather than set to a fixed value, so the round trip proves a change
            // whatever the starting value was.
            features.PY = !features.PY;
            ApiOperations.PostConnectFeatures(features, glb.LoggedInUserFirmID);
            Assert.Equal(features.PY, ApiOperations.GetConnectFeatures(glb.LoggedInUserFirmID.ToString()).PY);

            string user = ApiOperations.GetClient("Doe, Jane (1234)").ID.ToString();
            // The amount record is fetched first, so the post sends that record with only
            // AmountDue changed. PostAmount returns a numeric string that must parse to zero or
            // more.
            var amount = ApiOperations.GetAmount(user);
            amount.AmountDue = 125.50m;
            Assert.True(int.Parse(ApiOperations.PostAmount(amount, "y")) >= 0);
            Assert.Equal(125.50m, ApiOperations.GetAmount(user).AmountDue);

            // The returned bill keeps the ID used later to find it in the firm's list after its
            // status is changed to 3.
            var bill = ApiOperations.PostEpayHistory(new EpayScreenModel { FirmId = 1, UserID = int.Parse(user), AmountValue = 125.50m, Memo = "2025 return", DateSent = DateTime.Now });
            Assert.Equal("2025 return", ApiOperations.GetEpayHistoryLastBillSent(new EpayGetModel { FirmId = 1, UserID = int.Parse(user) }).Memo);
            bill.EPayStatusValue = 3;
            ApiOperations.PostUpdateEpayHistory(bill);
            Assert.Contains(ApiOperations.GetEpayHistoryList(new EpayGetModel { action = "firmusers", FirmId = 1 }), b => b.ID == bill.ID && b.EPayStatusValue == 3);
            // The payment account check and the two token debits each return a message string, and
            // the test matches each one against its expected text.
            Assert.Contains("none", ApiOperations.ValidateEpayAccount(new MVCWEBAPI.Models.Epay(1, "12345", "pw")));
            Assert.Equal("PURCHASE EXCEEDS AVAILABLE", ApiOperations.DebitSignableFormsToken("12345", "54321", 1, "2025"));
            Assert.Equal("INVALID LOGIN", ApiOperations.DebitSignableFormsToken("12345", "0000", 1, "2025"));

            // Demographics and Filer take positional arguments, and the taxpayer's occupation is
            // the value read back below.
            var demo = new Demographics(new Filer(0, 1, 0, "Jane", "Doe", "", "", "123456789", "", "jane@client.example", "Nurse", new DateTime(1980, 5, 1)), null,
                int.Parse(user), "1 Main St", "Town", "OH", "43001", true, false, true, 0m, 2, 0, "Franklin", null);
            ApiOperations.PostDemographics(demo, "y");
            var back = ApiOperations.GetDemographics(user);
            Assert.Equal("Nurse", back.TaxPayer.Occupation);
            // The test expects that posting demographics also marks the client's amount record as
            // data-verified. Removing the profile returns "2" and leaves no demographics to fetch.
            Assert.True(ApiOperations.GetAmount(user).DataVerified);
            Assert.Equal("2", ApiOperations.RemoveProfile(user));
            Assert.Null(ApiOperations.GetDemographics(user));
        }

        [Fact]
        public void ExchangesAreListedAndChanged()
        {
            Portal.SignIn();
            // Exchange 500 is seeded with two files, and Single fails if the listing holds it zero
            // times or more than once.
            var incoming = ApiOperations.GetIncomingExchange("demofirm", IncomingFile.GetPart.GetExchange, "").Single(x => x.ID == 500);
            Assert.Equal(2, incoming.TotalFiles);
            Assert.Contains("preparer1", ApiOperations.GetIncomingExchange("demofirm", IncomingFile.GetPart.PrepListADA, "")[0].PreplistLoginIDs);
            Assert.Equal(2, ApiOperations.GetIncomingExchangeFiles("demofirm", OutgoingFile.GetPart.GetUploadedFilesByExchangeID, "500").Count);
            // UpdateExchange on exchange 500 must leave a download date on every one of its files.
            Assert.Equal(ApiOperations.ClientEditStatus.APISuccess, ApiOperations.PostIncomingExchange(new IncomingFile { APIAction = IncomingFile.GetPart.UpdateExchange, ID = 500 }));
            Assert.All(ApiOperations.GetIncomingExchangeFiles("demofirm", OutgoingFile.GetPart.GetUploadedFilesByExchangeID, "500"), f => Assert.NotNull(f.DownloadDate));

            var outgoing = ApiOperations.GetOutgoingExchange("demofirm", OutgoingFile.GetPart.ClientReadAll, "").Single(x => x.ID == 600);
            var expires = new DateTime(2027, 1, 1);
            // Editing the expiration returns NoChange, yet the new date must be stored. The
            // read-back is converted to UTC and cut to its date, so only the calendar day is
            // compared.
            Assert.Equal(ApiOperations.ClientEditStatus.NoChange, ApiOperations.PostOutgoingExchange(new OutgoingFile { ID = 600, APIAction = OutgoingFile.GetPart.ClientEditExp, ExpirationDate = expires }));
            Assert.Equal(expires, ApiOperations.GetOutgoingExchangeFiles("demofirm", OutgoingFile.GetPart.ClientFilesSent, "600").Single().ExpirationDate.Value.ToUniversalTime().Date);
            // Exchange 12345 is not seeded, so deleting it reports Error and its file listing is
            // null.
            Assert.Equal(ApiOperations.ClientEditStatus.Error, ApiOperations.PostOutgoingExchange(new OutgoingFile { ID = 12345, APIAction = OutgoingFile.GetPart.ClientDelete }));
            Assert.Null(ApiOperations.GetOutgoingExchangeFiles("demofirm", OutgoingFile.GetPart.ClientFilesSent, "12345"));
        }

        [Fact]
        public void UploadsAreRecordedListedReportedAndDeleted()
        {
            var glb = Portal.SignIn();
            // Temporary storage credentials for the client's folder come back as three parts
            // joined by "||||", together with a bucket name.
            var creds = ApiOperations.GetTempCredentials("firms/demofirm/Users/Clients/Doe, Jane (1234)/", "preparer1");
            Assert.Equal(3, creds.s3TempCredentials.Split(new[] { "||||" }, StringSplitOptions.None).Length);
            Assert.Equal("securefilepro", creds.s3bucket);
            // A folder belonging to another firm yields no credentials.
            Assert.Null(ApiOperations.GetTempCredentials("firms/otherfirm/", "preparer1"));

            string file = Portal.Unique("scan") + ".pdf";
            // Upload metadata takes a backslash folder under the firm, while the listings below
            // take the same path with forward slashes and report the size as the string 4096.
            string folder = @"\demofirm\Users\Clients\Doe, Jane (1234)\Documents from Preparer\";
            Assert.Equal("OK", ApiOperations.S3UploadMetaData(new S3UploadMetaModel(folder, file, 4096, "", false, "")));
            Assert.Contains(ApiOperations.GetFolderList("/demofirm/Users/Clients/Doe, Jane (1234)/Documents from Preparer/"), f => f.Name == file && f.Size == "4096");
            Assert.Contains(ApiOperations.GetFolderList("/demofirm/Users/Clients/Doe, Jane (1234)/"), f => f.Name == "Documents from Preparer" && f.Type == "folder");
            // The storage key is "firms/" followed by the forward-slash path without its leading
            // slash, then the file name.
            string key = "firms/demofirm/Users/Clients/Doe, Jane (1234)/Documents from Preparer/" + file;
            Assert.True(ApiOperations.DoesS3KeyExist(key));
            // Recording a download of the same file must also succeed, and the client report must
            // then hold an Upload entry for the key.
            Assert.Equal("OK", ApiOperations.S3DownloadMetaData(new S3DownloadMetaModel(folder, file, "4096", "", -1)));
            Assert.Contains(ApiOperations.GetReportList("demofirm", "client"), r => r.S3Key == key && r.Action == "Upload");

            // Delete takes the folder and the file name as separate arguments, and afterwards the
            // key must no longer exist.
            ApiOperations.S3DeleteFile(new RenameDeleteCreateContentModel("/demofirm/Users/Clients/Doe, Jane (1234)/Documents from Preparer/", null, null, file, null, null));
            Assert.False(ApiOperations.DoesS3KeyExist(key));
            // Metadata for a folder of another firm must be refused with a message that starts
            // with Error.
            Assert.StartsWith("Error", ApiOperations.S3UploadMetaData(new S3UploadMetaModel(@"\otherfirm\x\", file, 1, "", true, "")));
        }

        [Fact]
        public void InstanceCallsUseTheirOwnContext()
        {
            var glb = Portal.SignIn();
            // The instance is built from the signed-in user's context. The static context is then
            // pointed at another address, account 0 and preparer NOBODY, so the instance calls
            // succeed only if they use their own context.
            var api = new ApiOperations(Portal.Url, Portal.Account, glb.LoggedInUserUserName, Portal.Preparer);
            ApiOperations.SetBaseApiCall(IntPtr.Zero, "http://127.0.0.1:9/api/", "0", "", "NOBODY");
            Assert.NotNull(api.GetTwelveHourTempCredentials("firms/demofirm/Recovery/", glb.LoggedInUserUserName).s3TempCredentials);
            var storage = api.GetFirmStorageInfo();
            // Remaining storage must equal total minus used; for example, 1000 KB total with 250
            // used gives 750.
            Assert.Equal(storage.TotalKB - storage.UsedKB, storage.RemainingKB);
            // The bucket name may arrive wrapped in quotes, so they are stripped before comparing.
            Assert.Equal("securefilepro", api.GetS3BucketName().Replace("\"", ""));
        }

        [Fact]
        public void FormsAreListedCopiedAndShown()
        {
            Portal.SignIn();
            var pdfs = ApiOperations.GetFillablePdfsList("fillablepdfs/");
            Assert.Contains(pdfs, p => p.S3Key == "fillablepdfs/W4.pdf");
            // Exactly one web form has a display name that differs from its storage key, and that
            // form is used for the checks that follow.
            var form = ApiOperations.GetWebFormList("webformlist/").Single(f => f.Name != f.S3Key);
            Assert.Contains("Client intake", ApiOperations.GetHtmlForm(form.S3Key));
            string target = "firms/demofirm/Users/Clients/Doe, Jane (1234)/AFF/webforms/Intake.html";
            // Each listed form is copied to its client key with the year inserted as a folder
            // after webforms, so Intake.html lands under AFF/webforms/<year>/.
            Assert.Contains("sent successfully", ApiOperations.CopyFillablePdfsByYear(new System.Collections.Generic.List<FillablePDF> { new FillablePDF { S3KeyFillable = form.S3Key, S3KeyFillableClient = target } }, "2025"));
            Assert.True(ApiOperations.DoesS3KeyExist(target.Replace("/AFF/webforms/", "/AFF/webforms/2025/")));
            // A form key that does not exist yields null.
            Assert.Null(ApiOperations.GetHtmlForm("webformlist/none.html"));
        }
    }
}

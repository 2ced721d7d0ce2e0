/*
 * UI tests for the notification strip of the pane. UserId looks up a client's portal user by its
 * portal name, and Bill posts 10.00 due with PayStatus 1 for that user. Each test opens one
 * client, bills a user and calls FireNotifications with the open client's id. The tests then check
 * the strip, the icon on the Connect tab and the portal's notification list.
 */
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using Xunit;

namespace LanraFen.Tests
{
    public class NotificationTests : PaneTest
    {
        private int UserId(string client) => ApiOperations.CheckForUser(new CheckForUserModel { ClientPortalName = client }).UserID;

        private void Bill(int userId) => ApiOperations.PostAmount(new Amount { UserID = userId, AmountDue = 10m, PayStatus = 1 }, "y");

        [Fact]
        public void Notifications_are_polled_into_the_strip_and_cleared()
        {
            SignIn();
            string client = NewClient();
            OpenClient(client);
            int id = UserId(client);
            Bill(id);

            Pane.FireNotifications(id.ToString());

            DataGridView grid = Field<DataGridView>(Pane, "dataGridView1");
            // The row is matched by the value of its UserID cell, so exactly one notification row
            // must belong to the billed client.
            DataGridViewRow row = grid.Rows.Cast<DataGridViewRow>().Single(r => Equals(r.Cells["UserID"].Value, id));
            Assert.Equal("Payment", row.Cells["NotificationTypeList"].Value);
            // The bill belongs to the client that is open, so the Connect tab shows its icon.
            Assert.True(Tab<FrmConnect>().ShowTabIcon);

            Dialogs.On("Clear Notifications", f => Modals.Press(f, "Yes"));
            // Checking the box in column 0 selects the row for Clear, and the handler answers Yes
            // to the confirmation.
            row.Cells[0].Value = true;
            Field<Button>(Pane, "btnGridClear").PerformClick();

            Assert.Contains("Clear Notifications", Dialogs.Captions);
            // After clearing, the firm's notification list on the portal has no entry left for
            // this user.
            Assert.DoesNotContain(ApiOperations.GetNotifications("userid", Pane.oApiGlobals.LoggedInUserFirmID.ToString(), true).NotificationList, n => n.UserID == id);
        }

        [Fact]
        public void Another_clients_bill_does_not_flag_the_Connect_tab()
        {
            SignIn();
            string client = NewClient(), other = NewClient();
            OpenClient(client);
            // Only the other client is billed, while the open client's id is the one that gets
            // polled.
            Bill(UserId(other));

            Pane.FireNotifications(UserId(client).ToString());

            Assert.False(Tab<FrmConnect>().ShowTabIcon);
        }
    }
}

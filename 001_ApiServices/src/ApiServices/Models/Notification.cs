/*
 * Represents one notification: its text, date, direction, notification type, and user, firm,
 * firm-login and meta ids, all as plain values.
 */
using System;
using System.Web;

namespace ApiServices.Models
{
    public class Notification
    {
        /// <summary>
        /// ID has no parameter, so a notification built here keeps ID at 0 until it is assigned.
        /// </summary>
        public Notification(string text, DateTime date, int direction, int userID, int notificationtype,
            int firmID, int firmloginid, int metaid)
        {
            Text = text;
            Date = date;
            Direction = direction;
            UserID = userID;
            NotificationType = notificationtype;
            FirmID = firmID;
            FirmLoginID = firmloginid;
            MetaID = metaid;
        }

        public Notification()
        {
        }

        public int ID { get; set; }
        public string Text { get; set; }
        public DateTime Date { get; set; }
        public int Direction { get; set; }
        public int UserID { get; set; }
        public int NotificationType { get; set; }
        public int FirmID { get; set; }
        public int FirmLoginID { get; set; }

        public int MetaID { get; set; }
    }
}

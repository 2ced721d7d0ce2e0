/*
 * Wraps a list of notifications. Both constructors leave NotificationList2 null, and the empty one
 * also leaves NotificationList null.
 */
using System.Collections.Generic;
using System.Web;

namespace ApiServices.Models
{
    public class Notifications
    {
        public IList<Notification> NotificationList;

        public IList<Notification> NotificationList2;

        public Notifications(List<Notification> inList)
        {
            NotificationList = inList;
        }
        public Notifications()
        {
        }
    }
}

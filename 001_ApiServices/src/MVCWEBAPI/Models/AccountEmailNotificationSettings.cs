/*
 * Carries an account's email-notification switches, a nullable low-storage warning, a custom
 * from-address and an action-notification address, with DomainName and a free-text UpdateItem.
 */
using System.Web;

namespace MVCWEBAPI.Models
{
    public class AccountEmailNotificationSettings
    {
        public bool UseLogo { get; set; }
        public bool SendNotificationEmails { get; set; }
        public bool SendNotificationEmailsToPreparer { get; set; }
        public bool OnlyNotifyFirstTimeOnDL { get; set; }
        public bool ShowEmailToClientOnUL { get; set; }
        public int? LowStorageWarning { get; set; }
        public string CustomFromEmail { get; set; }
        public string ClientActionNotificationEmail { get; set; }
        public string DomainName { get; set; }
        public string UpdateItem { get; set; }
    }
}

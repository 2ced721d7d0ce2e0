/*
 * Holds the signed-in user's name, email, client folder, domain, account, user and firm ids, login
 * type and ConnectEnabled. It is either filled by setters or copied from a dictionary row keyed by
 * property name.
 */
using System.Collections.Generic;
using System.Web;

namespace ApiServices.Models
{
    public class LoggedInUserModel
    {
        public string UserName { get; set; }
        public string Email { get; set; }
        public string ClientFolder { get; set; }
        public string DomainName { get; set; }
        public bool RememberMe { get; set; }
        public int AccountNumber { get; set; }
        public int UserID { get; set; }
        public int FirmID { get; set; }
        public int LoginType { get; set; }
        public int? ConnectEnabled { get; set; }

        public LoggedInUserModel()
        {
        }

        /// <summary>
        /// Every key must exist, and each value must already be boxed as the exact type it is cast
        /// to. A boxed long passed to an (int) cast throws InvalidCastException.
        /// </summary>
        public LoggedInUserModel(Dictionary<string, object> dict)
        {
            this.UserName = (string) dict["UserName"];
            this.Email = (string) dict["Email"];
            this.ClientFolder = (string) dict["ClientFolder"];
            this.DomainName = (string) dict["DomainName"];
            this.RememberMe = (bool) dict["RememberMe"];
            this.AccountNumber = (int) dict["AccountNumber"];
            this.UserID = (int) dict["UserID"];
            this.FirmID = (int) dict["FirmID"];
            this.LoginType = (int) dict["LoginType"];
            // Only a real null becomes 0, so ConnectEnabled is never null after this constructor.
            // Any other value must be a boxed int.
            if (dict["ConnectEnabled"] == null) this.ConnectEnabled = 0;
            else this.ConnectEnabled = (int) dict["ConnectEnabled"];
        }
    }
}

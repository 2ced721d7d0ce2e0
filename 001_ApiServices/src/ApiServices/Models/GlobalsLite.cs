using System.Web;
using ApiServices.classes;

namespace ApiServices.Models
{
    /// <summary>
    /// Session-like bundle of the token, the selected client and the logged-in user's identity.
    /// </summary>
    public class GlobalsLite
    {
        public UserToken oUserToken { get; set; }
        public int SelectedUserID { get; set; }
        public string SelectedClientPortalName { get; set; }

        public string LoggedInUserDomainName { get; set; }
        public int LoggedInUserFirmID { get; set; }
        public string LoggedInUserUserName { get; set; }
        /// <summary>The API call settings of the session (the documents manager sets the user id before an S3 download).</summary>
        public ApiSettings oAPISettings { get; set; } = new ApiSettings();
    }

    /// <summary>Per-session settings of the API calls.</summary>
    public class ApiSettings
    {
        public string UserId { get; set; }
    }
}

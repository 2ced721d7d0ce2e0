/*
 * One request to change account settings: ThisPart picks the section to change, and the fields for
 * that section are filled. Nullable ints and bools let a request leave a setting unset instead of
 * sending 0 or false.
 */
using System.Web;

namespace MVCWEBAPI.Models
{
    public class AccountSettingsUpdate
    {
        public int DisplayValue { get; set; }
        public int LogoPosValue { get; set; }
        public string LogoPosition { get; set; }
        public string NewLogoFileName { get; set; }
        public string NewFirmName { get; set; }
        public string DomainName { get; set; }
        public byte[] FileBytes { get; set; }
        public bool? ShowSendOrganizerEmail { get; set; }
        public int? ClientViewSelection { get; set; }

        /// <summary>
        /// Values start at 1, so a ThisPart left at its default of 0 matches none of the named
        /// parts.
        /// </summary>
        public enum UpdatePart
        {
            NameAndLogo = 1,
            Programoptions = 2,
            FilesExpirations = 3,
            DomainChange = 4,
        }

        public int? PasswordResetExpire { get; set; }
        public string ClientActionNotificationEmail { get; set; }
        public int? ClientFileExpiration { get; set; }
        public int? PublicFileExpiration { get; set; }
        public int? PrivateFileExpiration { get; set; }

        /// <summary>
        /// Which part of the account settings is being updated.
        /// </summary>
        public UpdatePart ThisPart { get; set; }
        public string DomainNameCurrent { get; set; }
        public string DomainNameRequest { get; set; }

    }
}

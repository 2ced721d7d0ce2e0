/*
 * Plain data holder for one firm's account record and settings: identity and domain, trial and
 * paid dates, status, logo and display choices, notification options, file expiration and deletion
 * settings, and storage location. Most settings are nullable, so an unset value is null rather
 * than zero or false.
 */
using System;

namespace MVCWEBAPI.Models
{
    public class FirmModel
    {
        public int AcctNum { get; set; }
        public string DomainName { get; set; }
        public int ID { get; set; }
        public int TimeZone { get; set; }
        /// <summary>
        /// Trial and paid dates can be null when unset, rather than holding a default DateTime.
        /// </summary>
        public DateTime? TrialStartDate { get; set; }
        public DateTime? TrialEndDate { get; set; }
        public DateTime? PaidStartDate { get; set; }
        public string Status { get; set; }
        public int Addons { get; set; }
        public int ProductID { get; set; }
        public string LogoPath { get; set; }
        public string FirmName { get; set; }
        /// <summary>
        /// ShowBothLogoAndName, ShowNameOnly and ShowLogoOnly are separate nullable flags; nothing
        /// here keeps them mutually exclusive.
        /// </summary>
        public bool? ShowBothLogoAndName { get; set; }
        public bool? SendNotificationEmails { get; set; }
        public string ClientActionNotificationEmail { get; set; }
        public DateTime? StatusChangeDate { get; set; }
        public string StatusChangedBy { get; set; }
        public bool? ShowNameOnly { get; set; }
        public bool? ShowLogoOnly { get; set; }
        public string LogoPosition { get; set; }
        /// <summary>
        /// Expiration, deletion and warning settings are nullable ints and carry no unit or range
        /// check in this class.
        /// </summary>
        public int? ClientFileExpiration { get; set; }
        public int? PublicFileExpiration { get; set; }
        public int? PrivateFileExpiration { get; set; }
        public DateTime? LastRenewalEmailDate { get; set; }
        public DateTime? LastExpiredCCEmailDate { get; set; }
        public bool? SendNotificationEmailsToPreparer { get; set; }
        public bool? ShowSendOrganizerEmail { get; set; }
        public int? ClientViewSelection { get; set; }
        public int? PasswordResetExpire { get; set; }
        public string CustomFromEmail { get; set; }
        public int? LowStorageWarning { get; set; }
        public int? OutgoingFileExpiration { get; set; }
        public int? OutgoingFileDeletion { get; set; }
        public int? OutgoingFileDeleteOption { get; set; }
        public int? IncomingFileDeleteOption { get; set; }
        public bool? ShowGuestFileTransfer { get; set; }
        public bool? ShowEmailToClientOnUL { get; set; }
        public bool? OnlyNotifyFirstTimeOnDL { get; set; }
        public string StorageLocation { get; set; }

        /// <summary>
        /// Leaves every property at its default: zero for plain ints, and null for strings, dates
        /// and nullable values.
        /// </summary>
        public FirmModel()
        {

        }

        public FirmModel(
            string pathIn, 
            string filenameIn, 
            long filesizeIn, 
            string returnmessageIn, 
            string EmailToListIn, 
            string LastFourIn, 
            string MessageIn, 
            string NameToIn, 
            string ExpireDateIn, 
            string newGuidFolderIn
            )
        {   
        }    
    }
}

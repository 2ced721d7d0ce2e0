/*
 * Describes one outgoing file exchange: creator and recipient, upload and expiration dates,
 * status, counts and size, download code, client and firm IDs, recipients, message, last notice
 * date, folder and domain. APIAction picks a GetPart value.
 */
using System;

namespace MVCWEBAPI.Models
{
    public class OutgoingFile
    {
        public string CreatedBy { get; set; }
        public string RecipientName { get; set; }
        public DateTime UploadDate { get; set; }
        public DateTime? ExpirationDate { get; set; }
        public string Status { get; set; }
        public int? TotalFiles { get; set; }
        public int? Size { get; set; }
        public string DownloadCode { get; set; }
        public int ID { get; set; }
        public int ClientIdentifier { get; set; }
        public int FirmID { get; set; }
        public string RecipientEmails { get; set; }
        public string ClientMessage { get; set; }
        public DateTime? LastNotifiedDate { get; set; }
        public string FolderPath { get; set; }
        /// <summary>
        /// Defaults to 0, which matches no named GetPart member.
        /// </summary>
        public GetPart APIAction { get; set; }
        public enum GetPart
        {
            GuestExchange = 1,
            ExchangeFiles = 2,
            DeleteExchange = 3,
            EditExpiration = 4,
            ResendNotification = 5,
            // The names 021 uses, each equal to the part it reads or changes.
            ClientReadAll = GuestExchange,
            ClientFilesSent = ExchangeFiles,
            /// <summary>
            /// ClientFilesSent and GetUploadedFilesByExchangeID both equal ExchangeFiles (2), so a
            /// switch on the value treats them as one case.
            /// </summary>
            GetUploadedFilesByExchangeID = ExchangeFiles,
            ClientDelete = DeleteExchange,
            ClientEditExp = EditExpiration,
            ClientSendorgemail = ResendNotification
        }


        public string DomainName { get; set; }

    }
}

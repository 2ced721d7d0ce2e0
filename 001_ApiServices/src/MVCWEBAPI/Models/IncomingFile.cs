/*
 * Describes one incoming file exchange: sender and recipient, upload date, status, counts and
 * size, firm, message, folder, and the domain. APIAction selects a GetPart value, and FileIDList
 * and PreplistLoginIDs carry the file IDs and login lists that go with it.
 */
using System;
using System.Collections.Generic;

namespace MVCWEBAPI.Models
{
    public class IncomingFile
    {
        public string SenderName { get; set; }
        public string RecipientLoginID { get; set; }
        public DateTime UploadDate { get; set; }
        public string Status { get; set; }
        public int? TotalFiles { get; set; }
        public int? Size { get; set; }
        public int ID { get; set; }
        public int FirmID { get; set; }
        public string SenderEmail { get; set; }
        public string RecipientEmail { get; set; }
        public string PreparerMessage { get; set; }
        public string FolderPath { get; set; }
        /// <summary>
        /// Defaults to 0, which matches no named GetPart member.
        /// </summary>
        public GetPart APIAction { get; set;}
        public enum GetPart
        {
            GuestExchange = 1,
            ExchangeFiles = 2,
            DeleteExchange = 3,
            DeleteFiles = 4,
            DownloadFiles = 5,
            GetPrepList = 6,
            // The names 021 uses, each equal to the part it reads or changes.
            GetExchange = GuestExchange,
            DeleteFolder = DeleteFiles,
            /// <summary>
            /// PreplistSent, PrepListADA and GetPrepList all equal 6, so a switch cannot tell them
            /// apart, and ToString on 6 may return any of the three names.
            /// </summary>
            PreplistSent = GetPrepList,
            PrepListADA = GetPrepList,
            UpdateExchange = DownloadFiles
        }


        public string DomainName { get; set; }
        public string FileIDList { get; set; }
        /// <summary>
        /// Has no initializer, so it is null until assigned.
        /// </summary>
        public List<string> PreplistLoginIDs { get; set; }

    }
}

/*
 * One file within an outgoing exchange: name, who downloaded it and when, expiry, size, metadata
 * ID, stored location, and the owning exchange ID, which may be null. Its GetPart defines only the
 * values 1 and 2.
 */
using System;

namespace MVCWEBAPI.Models
{
    public class OutgoingFileFiles
    {
        public string FileName { get; set; }
        public string DownloadLogin { get; set; }
        public DateTime? DownloadDate { get; set; }
        public DateTime? ExpirationDate { get; set; }
        public int Size { get; set; }
        public int MetaID { get; set; }
        public string FilePathLocation { get; set; }
        public int? OutgoingFileExchangeID { get; set; }
        public enum GetPart
        {
            GuestExchange = 1,
            ExchangeFiles = 2
        }
     }
}

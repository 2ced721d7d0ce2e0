/*
 * Display row for one payment: names, sent and paid dates (null when absent), the amount as both
 * decimal AmountValue and string Amount, status as text and as an integer, a memo and IDs.
 */
using System;

namespace MVCWEBAPI.Models
{
    public class EpayScreenModel
    {
        public string Names { get; set; }

        public DateTime? DateSent { get; set; }
        public decimal AmountValue { get; set; }
        public DateTime? DatePaid { get; set; }
        public string EPayStatus { get; set; }
        public string Memo { get; set; }

        public int ID { get; set; }
        public int FirmId { get; set; }
        public int UserID { get; set; }

        public string Description { get; set; }

        public int EPayStatusValue { get; set; }

        public string Amount { get; set; }
    }
}

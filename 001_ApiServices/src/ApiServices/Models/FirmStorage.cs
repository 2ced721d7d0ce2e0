/*
 * Four kilobyte counters, all zero until set. Nothing here derives one from another.
 */
using System.Web;

namespace ApiServices.Models
{
    public class FirmStorage
    {
        public int TotalKB = 0;
        public int UsedKB = 0;
        public int RemainingKB = 0;
        public int MaxFileSizeKB = 0;
        public FirmStorage() { }
    }
}

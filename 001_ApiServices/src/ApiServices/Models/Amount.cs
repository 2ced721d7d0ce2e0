namespace ApiServices.Models
{
    /// <summary>
    /// A client's e-pay amount and profile status as the portal keeps them: what is due, whether
    /// the profile data was verified, and the profile (FromTS) and payment (PayStatus) codes.
    /// </summary>
    public class Amount
    {
        public int UserID { get; set; }
        public decimal AmountDue { get; set; }
        public bool DataVerified { get; set; }
        public int FromTS { get; set; }
        public int PayStatus { get; set; }
        public string EpayCredentials { get; set; }
    }
}

/*
 * Request data naming a record, firm and user, with an action string and an amount held as text.
 */
namespace MVCWEBAPI.Models
{
    public class EpayGetModel
    {
        public int ID { get; set; }
        public int FirmId { get; set; }
        public int UserID { get; set; }
        public string action { get; set; }
        public string amountToPay { get; set; }
    }
}

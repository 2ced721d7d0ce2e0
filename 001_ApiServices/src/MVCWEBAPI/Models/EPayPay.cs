/*
 * Carries one card payment request: account credentials and mode flags, the payer's name and
 * address, IP address, amount, card details and a history ID. The only constructor takes nineteen
 * values in property order and copies each into its matching property, so every property is set at
 * construction and stays settable afterward.
 */
namespace MVCWEBAPI.Models
{
    public class EpayPay
    {
        public string AccountNumber { get; set; }
        public string PassWord { get; set; }
        public bool isTest { get; set; }
        public int DZ { get; set; }

        public bool Base64Encode { get; set; }

        public string First { get; set; }
        public string Last { get; set; }
        public string Address { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string Email { get; set; }
        public string IPAddress { get; set; }
        /// <summary>
        /// Amount is kept as text; nothing here parses it or checks its range.
        /// </summary>
        public string Amount { get; set; }
        public string CardNumber { get; set; }
        public string CardType { get; set; }
        public string CardExpiration { get; set; }
        public string CardCode { get; set; }

        public int EpayHistoryID { get; set; }

        /// <summary>
        /// Most arguments are positional strings, so swapping two of them, such as city and state,
        /// still compiles and goes unnoticed.
        /// </summary>
        public EpayPay(
            string accountNumber, 
            string passWord, 
            bool IsTest, 
            int dZ, bool base64Encode, 
            string first, 
            string last, 
            string address, 
            string city, 
            string state, 
            string zip, 
            string email, 
            string iPAddress, 
            string amount, 
            string cardNumber, 
            string cardType, 
            string cardExpiration, 
            string cardCode, 
            int epayhistoryid)
        {
            #region "sets"
            AccountNumber = accountNumber;
            PassWord = passWord;
            // The parameter IsTest and the property isTest differ only by case; the value flows
            // from parameter to property.
            isTest = IsTest;
            DZ = dZ;
            Base64Encode = base64Encode;
            First = first;
            Last = last;
            Address = address;
            City = city;
            State = state;
            Zip = zip;
            Email = email;
            IPAddress = iPAddress;
            Amount = amount;
            CardNumber = cardNumber;
            CardType = cardType;
            CardExpiration = cardExpiration;
            CardCode = cardCode;
            EpayHistoryID = epayhistoryid;

            #endregion

        }
    }
}

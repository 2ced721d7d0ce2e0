/*
 * Groups a firm's payment account number and password with a test flag and a DZ value.
 */
using System.Web;

namespace ApiServices.Models
{
    public class Epay
    {
        public int FirmId { get; set; }
        public string AccountNumber { get; set; }
        public string PassWord { get; set; }
        public bool isTest { get; set; }
        public int DZ { get; set; }

        /// <summary>
        /// istest and dz are optional, so a three-argument call gives isTest false and DZ 0.
        /// </summary>
        public Epay(int firmid, string accountnumber, string password, bool istest = false, int dz = 0)
        {
            FirmId = firmid;
            AccountNumber = accountnumber;
            PassWord = password;
            isTest = istest;
            DZ = dz;
        }
    }
}

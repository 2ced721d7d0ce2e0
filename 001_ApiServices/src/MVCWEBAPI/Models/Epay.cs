/*
 * Holds a firm's payment account credentials with test-mode and DZ settings. The constructor
 * requires firm, account and password; istest defaults to false and dz to 0 when left out.
 */
namespace MVCWEBAPI.Models
{
    public class Epay
    {
        public int FirmId { get; set; }
        public string AccountNumber { get; set; }
        public string PassWord { get; set; }
        public bool isTest { get; set; }
        public int DZ { get; set; }


        public Epay(
              int firmid,
              string accountnumber,
              string password,
              bool istest = false,
              int dz = 0
              )
        {
        FirmId = firmid;
        AccountNumber = accountnumber;
        PassWord = password;
        isTest = istest;
        DZ = dz;
        }

    }
}

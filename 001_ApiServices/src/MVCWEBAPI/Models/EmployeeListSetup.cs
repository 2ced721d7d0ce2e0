/*
 * Plain data row for one employee: name, login, email and IDs. Activated is nullable, so unknown
 * differs from false. Access level is held both as text and as an integer, alongside two
 * bShowAccess flags.
 */
using System.Web;

namespace MVCWEBAPI.Models
{
    public class EmployeeListSetup
    {
        public string Name { get; set; }
        public string AccessLevelID { get; set; }
        public string LoginID { get; set; }
        public string Email { get; set; }
        public bool? Activated { get; set; }
        public int ID { get; set; }
        public string First { get; set; }
        public string Last { get; set; }
        public bool bShowAccess { get; set; }
        public bool bShowAccessEnabled { get; set; }
        public int AccessLevelValue { get; set; }
    }
}

/*
 * Carries a user id and an SSN, both as plain strings.
 */
using System.Web;

namespace MVCWEBAPI.Models
{
    public class CheckKBAStatus
    {
        public string UserId { get; set; }
        public string SSN { get; set; }
    }
}

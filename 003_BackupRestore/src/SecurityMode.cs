/*
 * Defines the backup and restore modes; ALL equals BACKUP plus RESTORE (1 + 2 = 3).
 */
using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows.Forms;

namespace BackupRestore
{
  public enum SecurityMode
  {
    BACKUP = 1,
    RESTORE = 2,
    ALL = 3
  }
}

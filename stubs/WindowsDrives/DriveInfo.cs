// Stand-in for the Windows list of logical drives that System.IO.DriveInfo gives there: this
// machine has no drive letters, and its own list ("/") does not fit letter names. It lists the
// drives of the drive table in DriveTable.cs, named "X:\" as on Windows. Compiled into the
// assembly that uses it, where it takes the place of the framework class.
using System.Linq;
using WindowsDrives;

namespace System.IO
{
    internal sealed class DriveInfo
    {
        public string Name { get; private set; }

        DriveInfo(string name)
        {
            Name = name;
        }

        public static DriveInfo[] GetDrives()
        {
            return DriveTable.Read().Keys.Select(d => new DriveInfo(d + "\\")).ToArray();
        }
    }
}

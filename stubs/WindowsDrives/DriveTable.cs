// Stand-in for Windows' table of mapped network drives (no such table exists off Windows). It is
// shared by the WSH network object, the WMI Win32_LogicalDisk queries and the drive list of this
// folder, and is kept in a small file in the temp folder so mappings outlive one process, as a
// session's mappings do on Windows. One line per drive: "X:", a tab, the remote path.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace WindowsDrives
{
    internal static class DriveTable
    {
        static readonly string tablePath = Path.Combine(Path.GetTempPath(), "mapped-network-drives.txt");

        /// <summary>
        /// Mapped drives, "X:" to remote path, in letter order.
        /// </summary>
        public static SortedDictionary<string, string> Read()
        {
            var table = new SortedDictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (File.Exists(tablePath))
            {
                foreach (var line in File.ReadAllLines(tablePath).Where(l => l.Contains('\t')))
                {
                    var parts = line.Split(new[] { '\t' }, 2);
                    table[parts[0]] = parts[1];
                }
            }
            return table;
        }

        public static void Write(SortedDictionary<string, string> table)
        {
            File.WriteAllLines(tablePath, table.Select(p => p.Key + "\t" + p.Value));
        }

        /// <summary>
        /// "x:", "X:\" and "X:" all name drive "X:".
        /// </summary>
        public static string DriveName(string name)
        {
            return (name ?? "").TrimEnd('\\', '/').ToUpperInvariant();
        }
    }
}

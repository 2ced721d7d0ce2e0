/*
 * Tells whether a rooted path lies on a network location and extracts its drive letter.
 * IsNetworkDrive treats UNC paths as network at once. Otherwise it gets the letter from
 * GetDriveLetter and asks WMI for that disk's DriveType. Both methods reject empty and unrooted
 * paths.
 */
using System;
using System.IO;
using System.Management;

namespace BridaVia.TaxDev.Tools.Networking {
    public static class PathResolver {
        public static bool IsNetworkDrive(string path) {
            if (string.IsNullOrEmpty(path)) {
                throw new ArgumentNullException("The path argument was not provided.");
            }

            if (!Path.IsPathRooted(path)) {
                throw new ArgumentException(string.Format("The path '{0}' was not a rooted.", path));
            }

            // A UNC path is treated as a network location.
            if (path.StartsWith(@"\\")) {
                return true;
            }

            string driveLetter = GetDriveLetter(path);

            if (string.IsNullOrEmpty(driveLetter)) {
                return false;
            }

            // A letter with no existing drive returns false without querying WMI.
            if (!Directory.Exists(driveLetter)) {
                return false;
            }

            using (ManagementObject management = new ManagementObject()) {
                // Binds to the single Win32_LogicalDisk instance keyed by its device ID, such as
                // 'C:'.
                management.Path = new ManagementPath(string.Format("Win32_LogicalDisk='{0}'", driveLetter));

                // DriveType 4 = Network Drive
                return ((uint)management["DriveType"] == 4);
            }
        }

        public static string GetDriveLetter(string path) {
            if (string.IsNullOrEmpty(path)) {
                throw new ArgumentNullException("The path argument was not provided.");
            }

            if (!Path.IsPathRooted(path)) {
                throw new ArgumentException(string.Format("The path '{0}' was not a rooted.", path));
            }

            if (path.StartsWith(@"\\")) {
                throw new ArgumentException("A UNC path was passed to GetDriveLetter");
            }

            // GetDirectoryRoot turns "C:\data\file.txt" into "C:\", and removing the separators
            // leaves "C:".
            string driveLetter = Directory.GetDirectoryRoot(path);
            // On some systems the directory root has a trailing backslash.
            return driveLetter.Replace(Path.DirectorySeparatorChar.ToString(), "");
        }
    }
}

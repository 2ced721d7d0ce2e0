// Stand-in for the Windows Script Host network object (COM, Windows only). MapNetworkDrive and
// RemoveNetworkDrive add and remove rows of the drive table in DriveTable.cs, failing the way WSH
// fails: a letter already in use, a remote folder that does not exist, a drive that is not mapped.
// The remote name is a folder of this machine.
using System;
using System.IO;
using System.Runtime.InteropServices;
using WindowsDrives;

namespace IWshRuntimeLibrary
{
    internal class IWshNetwork_Class
    {
        public void MapNetworkDrive(string localName, string remoteName, object updateProfile = null, object userName = null, object password = null)
        {
            var table = DriveTable.Read();
            string drive = DriveTable.DriveName(localName);

            if (table.ContainsKey(drive))
                throw new COMException("The local device name is already in use.", unchecked((int)0x80070055));
            if (!Directory.Exists(remoteName))
                throw new COMException("The network name cannot be found.", unchecked((int)0x80070043));

            table[drive] = remoteName;
            DriveTable.Write(table);
        }

        public void RemoveNetworkDrive(string name, object force = null, object updateProfile = null)
        {
            var table = DriveTable.Read();

            if (!table.Remove(DriveTable.DriveName(name)))
                throw new COMException("This network connection does not exist.", unchecked((int)0x800708CA));

            DriveTable.Write(table);
        }
    }
}

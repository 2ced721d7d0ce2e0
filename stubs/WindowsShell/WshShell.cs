// Stand-in for the Windows Script Host shell object (COM, Windows only), registered under its CLSID
// and ProgId, for the one job the program gives it: making a shortcut. Save writes the shortcut as a
// small text file (TargetPath=..., WorkingDirectory=...) at the shortcut's path, creating the folder
// (the Startup folder always exists on Windows). logon.sh starts the shortcuts of a Startup folder.
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace IWshRuntimeLibrary
{
    [ProgId("WScript.Shell")]
    [Guid("72C24DD5-D70A-438B-8A42-98424B88AFB8")]
    public class WshShell
    {
        public object CreateShortcut(string pathLink)
        {
            return new WshShortcut(pathLink);
        }
    }

    internal class WshShortcut : IWshShortcut
    {
        public WshShortcut(string fullName)
        {
            FullName = Path.GetFullPath(fullName);
        }

        public string FullName { get; }
        public string TargetPath { get; set; }
        public string WorkingDirectory { get; set; }

        public void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(FullName));
            File.WriteAllLines(FullName, new[] { "TargetPath=" + TargetPath, "WorkingDirectory=" + WorkingDirectory });
        }
    }
}

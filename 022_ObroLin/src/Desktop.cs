using System;
using System.Diagnostics;
using System.IO;

namespace ObroLin
{
    /// <summary>
    /// Opens a document, folder or web address in the program the system keeps for it. Mono hands none
    /// of them to the shell (it refuses what is not a program), so there it goes to the desktop's opener:
    /// DOCUMENT_OPENER, else xdg-open.
    /// </summary>
    public static class Desktop
    {
        public static void OpenDocument(string target)
        {
            if (Type.GetType("Mono.Runtime") == null || Environment.OSVersion.Platform != PlatformID.Unix)
                Process.Start(target);
            else
            {
                string opener = Environment.GetEnvironmentVariable("DOCUMENT_OPENER");
                Process.Start(string.IsNullOrEmpty(opener) ? "xdg-open" : opener, "\"" + target.Trim('"').Replace('\\', Path.DirectorySeparatorChar) + "\"");
            }
        }
    }
}

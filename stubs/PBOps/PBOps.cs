// Stand-in for the tax program's native demographics reader (PBOps), which can't be had here.
// ReadDemo(ref id, length) turns a return's nine-digit ID into "first|last|entity|formId", read
// from the DEMO file (one line in that form) in the return's folder DATA\<digit>\<hashed id>.
// A folder without a DEMO file answers "No Information found on Screen 1"; an ID with no
// folder answers "No Client data was found for this year or for last year.".
using System;
using System.IO;
using System.Linq;

namespace BackupRestore
{
    public static class PBOps
    {
        public static void ReadDemo(ref string demo, int length)
        {
            string id = demo.Substring(0, Math.Min(length, demo.Length));
            // The folder name is the hex digits of (id + 235), padded to eight and reversed.
            string hashedId = new string((Convert.ToInt64(id) + 235).ToString("X").PadLeft(8, '0').Reverse().ToArray());
            string folder = Directory.EnumerateDirectories(CommonOperations.GetCurrentDataDirectory(), "?")
                .Select(d => Path.Combine(d, hashedId)).FirstOrDefault(Directory.Exists);
            if (folder == null)
                demo = "No Client data was found for this year or for last year.";
            else if (!File.Exists(Path.Combine(folder, "DEMO")))
                demo = "No Information found on Screen 1";
            else
                demo = File.ReadAllLines(Path.Combine(folder, "DEMO")).FirstOrDefault() ?? "No Information found on Screen 1";
        }
    }
}

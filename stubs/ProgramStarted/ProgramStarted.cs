// Stand-in for the programs the scheduler starts and which can't be had here: the tax program
// (..\FT\Belritec<yy>.exe, its reports) and the Reminder program (Reminder.exe). It records that it
// was started: one line "<time>\t<program name>\t<arguments>" appended to the file
// STARTED_PROGRAMS_LOG (else started-programs.log in the temp folder), then ends.
using System;
using System.IO;

namespace ProgramStarted
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string log = Environment.GetEnvironmentVariable("STARTED_PROGRAMS_LOG");
            if (string.IsNullOrEmpty(log))
                log = Path.Combine(Path.GetTempPath(), "started-programs.log");
            string name = Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName);
            File.AppendAllText(log, DateTime.Now.ToString("s") + "\t" + name + "\t" + string.Join(" ", args) + Environment.NewLine);
            return 0;
        }
    }
}

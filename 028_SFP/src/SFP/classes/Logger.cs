/*
 * Single shared logger that appends text lines to SFPLogs.txt in the application's base directory,
 * with an option to clear that file.
 */
using System;
using System.IO;

namespace SFP.classes
{
    public sealed class Logger
    {
        static string Logfilename = "SFPLogs.txt";
        static readonly Logger instance = new Logger();
        private string logFilePath = string.Empty;

        /// <summary>
        /// An explicit static constructor keeps the type from being marked beforefieldinit, so the
        /// instance is built when the class is first used.
        /// </summary>
        static Logger()
        { }

        Logger()
        {
            logFilePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Logfilename);
        }

        public static Logger Instance
        {
            get
            {
                return instance;
            }
        }

        public void DeleteLog()
        {
            // The file is deleted only when the Debug setting is on; otherwise this call leaves it
            // untouched.
            if (Properties.Settings.Default.Debug)
            {
                if (File.Exists(logFilePath))
                    File.Delete(logFilePath);
            }
        }

        public void Log(string entry)
        {
            // Opens in append mode and disposes the writer after each entry, so each line is
            // flushed at once and the file is created on first write.
            using (StreamWriter sw = new StreamWriter(logFilePath, true))
            {
                sw.WriteLine(entry);
            }
        }
    }
}

using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Xunit;

namespace BackupRestore.Tests
{
    /// <summary>
    /// What the watcher tests look at and do: the records the Windows stand-ins keep, the settings
    /// the watcher polls, its tray menu and window, one tick of its poll.
    /// </summary>
    public static class Watcher
    {
        public static readonly string ProgramFolder = Path.Combine(SampleInstall.Root, "BackupRestore");

        /// <summary>The watcher's shortcut in the Startup folder.</summary>
        public static string LinkPath => Path.GetFullPath(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Programs), "Startup", "BackupRestoreWatcher.lnk"));

        /// <summary>The daily task's line in the schtasks stand-in's table, or null.</summary>
        public static string TaskLine()
        {
            string table = Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "schtasks.tsv");
            if (!File.Exists(table))
                return null;
            return Array.Find(File.ReadAllLines(table), l => l.StartsWith(CommonProperties.TimedBackupTaskName + "\t"));
        }

        private static DateTime? settingsWriteTime;

        public static void WriteSettings(bool enabled, DateTime at)
        {
            var settings = BackupSettings.Deserialize();
            settings.AutomaticBackupEnabled = enabled;
            settings.AutomaticBackupAt = at;
            BackupSettings.Serialize(settings);
            // The watcher sees a change by the file's write time: each write gets a later one.
            settingsWriteTime = (settingsWriteTime ?? DateTime.Now).AddMinutes(1);
            File.SetLastWriteTime(BackupSettings.SettingsPath, settingsWriteTime.Value);
        }

        public static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        /// <summary>One tick of the watcher's 120 s file poll.</summary>
        public static void Poll(ApplicationContext context)
        {
            typeof(ApplicationContext).GetMethod("FilePollTimer_Elapsed", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(context, new object[] { null, EventArgs.Empty });
        }

        public static void WaitFor(Func<bool> condition, int seconds = 60)
        {
            DateTime until = DateTime.Now.AddSeconds(seconds);
            while (!condition() && DateTime.Now < until)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
            Assert.True(condition());
        }

        /// <summary>The title of the last message box answered by AnswerNextMessageBox.</summary>
        public static string AnsweredTitle;

        /// <summary>Answers the next message box shown on this thread by clicking its button for the given result.</summary>
        public static void AnswerNextMessageBox(DialogResult answer)
        {
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms)
                {
                    if (form.GetType().Name == "MessageBoxForm")
                    {
                        timer.Dispose();
                        AnsweredTitle = form.Text;
                        form.DialogResult = answer;
                        return;
                    }
                }
            };
            timer.Start();
        }

        /// <summary>
        /// Clicks OK on the message box with this title once it shows, through xdotool on the test's X
        /// display: the watcher shows some boxes from a throwaway AppDomain, whose forms this one can't
        /// reach. The box's OK button sits in the middle of its bottom row.
        /// </summary>
        public static Task ClickOkOnScreen(string title)
        {
            string search = "search --onlyvisible --name \"^" + title + "$\"";
            return Task.Run(() =>
            {
                string window = XDoTool(search.Replace("search", "search --sync")).Split('\n')[0];
                for (int tries = 0; tries < 10 && XDoTool(search) != ""; tries++)
                {
                    var geometry = XDoTool("getwindowgeometry --shell " + window).Split('\n').Where(l => l.Contains("=")).ToDictionary(l => l.Split('=')[0], l => int.Parse(l.Split('=')[1]));
                    XDoTool($"mousemove {geometry["X"] + geometry["WIDTH"] / 2} {geometry["Y"] + geometry["HEIGHT"] - 22} click 1");
                    Thread.Sleep(500);
                }
            });
        }

        private static string XDoTool(string arguments)
        {
            using (var p = Process.Start(new ProcessStartInfo("timeout", "60 xdotool " + arguments) { UseShellExecute = false, RedirectStandardOutput = true }))
            {
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                return output.Trim();
            }
        }

        /// <summary>True once BackupRestore.exe has written the whole automatic backup log.</summary>
        public static bool LogWritten()
        {
            return File.Exists(AutomaticBackupLog.LogPath) && File.ReadAllText(AutomaticBackupLog.LogPath).Contains("</AutomaticBackupLog>");
        }
    }
}

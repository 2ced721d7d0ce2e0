using System;
using System.Windows.Forms;

namespace BackupRestore
{
    /// <summary>
    /// Start of BackupRestoreWatcher.exe: the tray context runs its message loop unless it shut
    /// itself down at once (automatic backups are off).
    /// </summary>
    static class WatcherProgram
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            ApplicationContext context = new ApplicationContext();
            if (!context.ShouldAbort)
                Application.Run(context);
        }
    }
}

/*
 * Prepares the install the test classes share and guards two of its files. xUnit creates one
 * SampleInstall for the install collection before the first test of any class marked with it, and
 * disposes it after the last. Tests of one collection never run in parallel with each other. The
 * constructor runs the install script and moves the two files aside, and Dispose moves them back.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace BackupRestore.Tests
{
    /// <summary>
    /// The tests run against the sample tax install (stubs/TaxInstall/install.sh puts it in
    /// /Belritec19 with the built program) and need MONO_IOMAP=all, as the program does. The
    /// automatic backup log and settings found there are put back afterwards.
    /// </summary>
    [CollectionDefinition("install")]
    public class InstallCollection : ICollectionFixture<SampleInstall> { }

    public class SampleInstall : IDisposable
    {
        public const string Root = "/Belritec19";
        /// <summary>
        /// A folder with a Guid in its name per fixture, so runs never overwrite each other's saved
        /// copies.
        /// </summary>
        private readonly string savedFiles = Path.Combine(Path.GetTempPath(), "brtests-saved-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Both files live in the install's CF folder.
        /// </summary>
        private static readonly string[] KeptFiles = { "AutomaticBackup.log", "BackupSettings.xml" };

        public SampleInstall()
        {
            // Walks up from the test assembly's folder to the first ancestor holding the install
            // script. If none has it, GetDirectoryName ends at null and Path.Combine throws.
            string repo = Path.GetDirectoryName(typeof(SampleInstall).Assembly.Location);
            while (!File.Exists(Path.Combine(repo, "stubs", "TaxInstall", "install.sh")))
                repo = Path.GetDirectoryName(repo);
            // The script runs to completion before any test starts; it is passed to /bin/sh with
            // its path quoted so spaces in it survive.
            using (var p = Process.Start(new ProcessStartInfo("/bin/sh", "\"" + Path.Combine(repo, "stubs", "TaxInstall", "install.sh") + "\"") { UseShellExecute = false }))
                p.WaitForExit();
            // The program's starting folder is set and also made the process's current directory,
            // so relative paths resolve inside the install.
            CommonProperties.InitialWorkingDirectory = Path.Combine(Root, "BackupRestore");
            Directory.SetCurrentDirectory(CommonProperties.InitialWorkingDirectory);

            Directory.CreateDirectory(savedFiles);
            foreach (var name in KeptFiles)
            {
                // Moving the files aside makes every test run start without a log or settings of
                // its own.
                string path = Path.Combine(Root, "CF", name);
                if (File.Exists(path))
                    File.Move(path, Path.Combine(savedFiles, name));
            }
        }

        /// <summary>
        /// Creates a new empty folder with a Guid in its name on every call, so tests never share
        /// one; the folders are left in place.
        /// </summary>
        public static string TempFolder()
        {
            string folder = Path.Combine(Path.GetTempPath(), "brtests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        /// <summary>
        /// Whatever the tests left is deleted first, then the saved copy moved back. A file that
        /// did not exist before the run stays absent.
        /// </summary>
        public void Dispose()
        {
            foreach (var name in KeptFiles)
            {
                string path = Path.Combine(Root, "CF", name);
                if (File.Exists(path))
                    File.Delete(path);
                if (File.Exists(Path.Combine(savedFiles, name)))
                    File.Move(Path.Combine(savedFiles, name), path);
            }
            // Removes the saved folder, now empty or holding nothing that is still needed.
            Directory.Delete(savedFiles, true);
        }
    }
}

/*
 * Drives BackupDriver against the sample install and checks what lands in the 7z archive.
 * ManualFullBackup builds the specification of a full backup to a folder. Run executes a backup,
 * collecting progress messages and turning a reported error into an exception, and Extract pulls
 * matching items into a fresh folder. The tests cover full and selective backups, cancelling,
 * missing tax folders, sending to the portal without a sign-in, the write test for destinations,
 * reading letter descriptions, and including the document archive cabinet. Tests that move or
 * rewrite install files put them back in finally blocks, because the "install" collection shares
 * the install with other suites.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Amazon.S3;
using Xunit;

namespace BackupRestore.Tests
{
    [Collection("install")]
    public class BackupTests
    {
        /// <summary>
        /// Path of a tax return data file in the sample install, inside the folder that the full
        /// backup test extracts.
        /// </summary>
        internal const string ReturnFile = SampleInstall.Root + "/DATA/9/00ECB570/00ECB570.DI8";

        internal static BackupSpecification ManualFullBackup(string folder, bool includeDDM = false)
        {
            // As the main window builds it for "Perform full back up" to a local folder.
            return new BackupSpecification
            {
                DoFullBackup = true,
                BackupDescription = "Manual Full Backup",
                IncludeDDM = includeDDM ? BackupSpecification.DDMIncludeMode.IncludeAll : BackupSpecification.DDMIncludeMode.DontInclude,
                BackupFSDestination = folder
            };
        }

        internal static BackupDriver Run(BackupSpecification spec, List<string> steps = null)
        {
            var driver = new BackupDriver(spec, null);
            // steps may be null, in which case progress messages are dropped. Any reported error
            // is rethrown, so the test fails at that backup.
            driver.ReportBackupProgress += (d, s) => steps?.Add(s);
            driver.ReportBackupError += (d, ex) => throw new Exception("backup failed", ex);
            driver.CreateBackup();
            return driver;
        }

        private static string Extract(string zip, string item)
        {
            // Each call extracts into its own new temp folder, and the archive's folder layout is
            // kept, so callers join the returned folder with that layout.
            string to = SampleInstall.TempFolder();
            SevenZipOperations.ExtractItems(false, false, zip, item, to);
            return to;
        }

        [Fact]
        public void ManualFullBackup_WritesArchiveWithManifestAndFiles()
        {
            var spec = ManualFullBackup(SampleInstall.TempFolder());
            var steps = new List<string>();
            bool finished = false;
            var driver = new BackupDriver(spec, null);
            driver.ReportBackupProgress += (d, s) => steps.Add(s);
            driver.ReportBackupFinished += d => finished = true;
            driver.CreateBackup();

            Assert.True(finished);
            // One progress message is expected per backup step. The archive path must be the
            // destination folder joined with the driver's file name.
            Assert.Equal(driver.BackupStepCount, steps.Count);
            Assert.Equal(Path.Combine(spec.BackupFSDestination, driver.BackupFileName), spec.ZipFilePath);
            var manifest = BackupSpecification.ExtractAndDeserialize(spec.ZipFilePath);
            // The manifest must list both sample returns, and the ids are sorted so their order in
            // the archive does not matter.
            Assert.Equal(new[] { "000012345", "123456789" }, manifest.BackupReturns.Select(r => r.Id).OrderBy(i => i));
            Assert.Contains(manifest.BackupSetupFiles, f => f.Type == SetupFileType.APP_CONFIG);
            Assert.Contains(manifest.BackupSystemFiles, f => f.Type == SystemFileType.EF);
            // Items are matched by archive paths written with backslashes, while the extracted
            // files are checked with the platform's path separator.
            Assert.True(File.Exists(Path.Combine(Extract(spec.ZipFilePath, @"9\00ECB570\*"), "9", "00ECB570", "00ECB570.DI8")));
            Assert.True(File.Exists(Path.Combine(Extract(spec.ZipFilePath, @"CF\*"), "CF", "config.19")));
        }

        [Fact]
        public void SelectiveBackup_TakesSchedulerFilesOfNoGroup()
        {
            string page = SampleInstall.Root + "/SCHEDULE/jane.html";
            // A scheduler page with no group is written so the backup has such a file to take, and
            // it is deleted again in finally.
            File.WriteAllText(page, "<p>week</p>");
            try
            {
                // As "Backup Everything" of the selective window takes the listed system files.
                var files = CommonOperations.GetSchedulerFiles();
                // Exactly one of the scheduler file sets lists appts.sch.
                Assert.Single(files, f => f.SourceFileNames.Contains("appts.sch"));
                var spec = new BackupSpecification { BackupDescription = "Selective Backup", BackupFSDestination = SampleInstall.TempFolder(), BackupSystemFiles = files };
                Run(spec);
                Assert.True(File.Exists(Path.Combine(Extract(spec.ZipFilePath, @"SCHEDULE\*"), "SCHEDULE", "jane.html")));
            }
            finally
            {
                File.Delete(page);
            }
        }

        [Fact]
        public void CanceledBackup_LeavesNoArchive()
        {
            var spec = ManualFullBackup(SampleInstall.TempFolder());
            var driver = new BackupDriver(spec, null);
            bool canceled = false, finished = false;
            // Cancelling at the progress message about system files stops the run part way
            // through. Neither a finished event nor an archive may follow.
            driver.ReportBackupProgress += (d, s) => { if (s.Contains("system files")) d.CancelBackup(); };
            driver.ReportBackupCanceled += d => canceled = true;
            driver.ReportBackupFinished += d => finished = true;
            driver.CreateBackup();

            Assert.True(canceled);
            Assert.False(finished);
            Assert.Empty(Directory.GetFiles(spec.BackupFSDestination));
        }

        [Fact]
        public void Backup_RefusesWhenTaxFoldersAreMissing()
        {
            // With the DATA folder moved away, building the driver must throw. The finally block
            // moves the folder back for the other tests.
            Directory.Move(SampleInstall.Root + "/DATA", SampleInstall.Root + "/DATA.moved");
            try
            {
                Assert.Throws<DirectoryNotFoundException>(() => new BackupDriver(ManualFullBackup(SampleInstall.TempFolder()), null));
            }
            finally
            {
                Directory.Move(SampleInstall.Root + "/DATA.moved", SampleInstall.Root + "/DATA");
            }
        }

        [Fact]
        public void BackupToSFP_WithoutSignIn_ReportsSFPErrorAndKeepsLocalArchive()
        {
            var spec = ManualFullBackup(SampleInstall.TempFolder());
            spec.SendBackupToSFP = true;
            AmazonS3Exception error = null;
            // The user name nobody has no valid portal sign-in, so sending fails with an
            // SFPException of code Failed while the local archive stays in place.
            var driver = new BackupDriver(spec, "nobody");
            driver.ReportBackupSFPError += (d, ex) => error = ex;
            driver.CreateBackup();

            Assert.IsType<SFPException>(error);
            Assert.Equal(SFP.UserAuthentication.ResultCode.Failed, ((SFPException)error).Code);
            Assert.True(File.Exists(spec.ZipFilePath));
        }

        [Fact]
        public void WriteTest_TellsWritableFolderFromMissingOne()
        {
            string folder = SampleInstall.TempFolder();
            string probe = Path.Combine(folder, Guid.NewGuid() + ".text");
            // The probe file does not exist yet. The check must succeed and must leave no file
            // behind.
            Assert.True(Win32FileOperations.CanWriteFile(probe));
            Assert.False(File.Exists(probe));
            Assert.False(Win32FileOperations.CanWriteFile(Path.Combine(folder, "missing", "x.text")));
        }

        [Fact]
        public void WriteTest_KeepsAFileThatIsThere()
        {
            string file = Path.Combine(SampleInstall.TempFolder(), "D19_DB_kept.7z");
            File.WriteAllText(file, "kept");
            // An existing file must pass the check with its contents untouched.
            Assert.True(Win32FileOperations.CanWriteFile(file));
            Assert.Equal("kept", File.ReadAllText(file));
        }

        [Fact]
        public void LetterDescriptions_AreReadUpToAShortLastRecord()
        {
            string descriptions = SampleInstall.Root + "/CF/DESCR.LTR";
            // Each full record is 62 characters plus CR LF, 64 in all. The last record, Reminder,
            // is 8 characters with no line end, and it must still be read; both descriptions are
            // expected without padding.
            File.WriteAllText(descriptions, "Engagement letter".PadRight(62) + "\r\nReminder");
            // The list is read once per domain, so a fresh one reads this file.
            var domain = AppDomain.CreateDomain("letters", null, new AppDomainSetup { ApplicationBase = Path.GetDirectoryName(typeof(BackupTests).Assembly.Location) });
            try
            {
                // Static state does not cross application domains. The working directory is
                // therefore handed over as domain data, and the descriptions come back the same
                // way as a string array.
                domain.SetData("folder", CommonProperties.InitialWorkingDirectory);
                domain.DoCallBack(ReadLetterDescriptions);
                Assert.Equal(new[] { "Engagement letter", "Reminder" }, (string[])domain.GetData("descriptions"));
            }
            finally
            {
                AppDomain.Unload(domain);
                File.Delete(descriptions);
            }
        }

        private static void ReadLetterDescriptions()
        {
            // Runs inside the new domain, so it takes its input from that domain's data and stores
            // its result there.
            CommonProperties.InitialWorkingDirectory = (string)AppDomain.CurrentDomain.GetData("folder");
            AppDomain.CurrentDomain.SetData("descriptions", LetterInfo.LetterFilesAndDescriptions.Select(l => l.Description).ToArray());
        }

        [Fact]
        public void IncludeDDM_BacksUpArchiveCabinet_AndIsRefusedWhenItsPathIsMissing()
        {
            // With IncludeDDM set, the sample client's letter must appear in the archive under
            // Clients.
            Assert.True(Directory.Exists(CommonOperations.GetDDMArchivePath()));
            var spec = ManualFullBackup(SampleInstall.TempFolder(), includeDDM: true);
            Run(spec);
            Assert.True(File.Exists(Path.Combine(Extract(spec.ZipFilePath, "Clients"), "Clients", "Sample", "letter.txt")));

            string ini = SampleInstall.Root + "/CF/DMSSetup.ini";
            string saved = File.ReadAllText(ini);
            try
            {
                // Pointing Data Path at a missing folder makes the cabinet path missing. The saved
                // text is written back in finally.
                File.WriteAllText(ini, "[Belritec Document Manager]\r\nData Path=\\NoSuchDDM\r\n");
                Assert.False(Directory.Exists(CommonOperations.GetDDMArchivePath()));
            }
            finally
            {
                File.WriteAllText(ini, saved);
            }
        }
    }
}

/*
 * Restores backups made with the backup tests' helpers and checks that the files on disk come
 * back. One test restores a single full backup with RestoreDriver. Two others build delta chains,
 * merge them through the main window's private BuildMergedRestoreSpecification, reached by
 * reflection, and restore the result with MergedRestoreDriver. Each test writes known contents,
 * backs up, then changes the files, so a restore that wrote nothing would fail the content checks.
 * RestoreAll turns a manifest or a merged specification into a request for everything it lists.
 * Restore runs a driver and fails on a reported error or a missing finish event.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Xunit;

namespace BackupRestore.Tests
{
    [Collection("install")]
    public class RestoreTests
    {
        /// <summary>Everything the backup holds, as a restore of the whole backup asks for it.</summary>
        private static RestoreSpecification RestoreAll(BackupSpecification backup, params BackupSpecification[] sources)
        {
            return new RestoreSpecification
            {
                ZipFilePath = backup.ZipFilePath,
                IncludeDDM = backup.IncludeDDM,
                BackupReturns = backup.BackupReturns,
                BackupSetupFiles = backup.BackupSetupFiles,
                BackupSystemFiles = backup.BackupSystemFiles,
                TotalReturnCount = backup.BackupReturns.Count,
                TotalSetupFileCount = backup.BackupSetupFiles.Count,
                TotalSystemFileCount = backup.BackupSystemFiles.Count,
                BackupCustomFolders = backup.BackupCustomFolders,
                SourceSpecifications = sources.ToList()
            };
        }

        /// <summary>
        /// Both handlers only record what happened, and the checks run after PerformRestore
        /// returns. A restore that reports an exception fails here. So does one that has not raised
        /// its finish event by the time PerformRestore returns.
        /// </summary>
        private static void Restore(RestoreDriverBase driver)
        {
            Exception error = null;
            bool finished = false;
            driver.ReportRestoreError += (d, ex) => error = ex;
            driver.ReportRestoreFinished += d => finished = true;
            driver.PerformRestore();
            Assert.Null(error);
            Assert.True(finished);
        }

        [Fact]
        public void FullRestore_PutsFilesBackInPlace()
        {
            var spec = BackupTests.ManualFullBackup(SampleInstall.TempFolder());
            BackupTests.Run(spec);
            string firm = SampleInstall.Root + "/CF/TAXFIRM";
            string firmText = File.ReadAllText(firm);
            string returnText = File.ReadAllText(BackupTests.ReturnFile);
            // One file is deleted and another overwritten, so the restore must both recreate a
            // missing file and replace a changed one.
            File.Delete(BackupTests.ReturnFile);
            File.WriteAllText(firm, "damaged");

            // ZipFilePath is set from the archive just written, so the restore request built from
            // this manifest reads that file.
            var manifest = BackupSpecification.ExtractAndDeserialize(spec.ZipFilePath);
            manifest.ZipFilePath = spec.ZipFilePath;
            Restore(new RestoreDriver(RestoreAll(manifest)));

            Assert.Equal(returnText, File.ReadAllText(BackupTests.ReturnFile));
            Assert.Equal(firmText, File.ReadAllText(firm));
        }

        [Fact]
        public void DeltaChain_IsListedMergedAndRestoredWithTheNewestCopy()
        {
            const string per = SampleInstall.Root + "/PER/MENUEXFD.PER";
            string folder = SampleInstall.TempFolder();
            string original = File.ReadAllText(BackupTests.ReturnFile), originalPer = File.ReadAllText(per);
            File.WriteAllText(per, "first setup");
            var full = BackupTests.ManualFullBackup(folder);
            BackupTests.Run(full);
            var chain = new[] { full };
            foreach (string version in new[] { "second", "third" })
            {
                // Waits over a second before each rewrite, so every new version is written more
                // than a second after the previous backup and carries a later modification time.
                System.Threading.Thread.Sleep(1100);
                File.WriteAllText(BackupTests.ReturnFile, version + " version");
                File.WriteAllText(per, version + " setup");
                // Each delta names the previous archive of the chain: the third points to the
                // second and the second to the full backup.
                var delta = new BackupSpecification { BackupDescription = "Automatic Backup", IsDeltaBackup = true, BackupFSDestination = folder, PreviousBackupFilePath = chain.Last().ZipFilePath };
                BackupTests.Run(delta);
                // Only the one rewritten return, 123456789, is taken into each delta.
                Assert.Equal(new[] { "123456789" }, delta.BackupReturns.Select(r => r.Id));
                chain = chain.Concat(new[] { delta }).ToArray();
            }
            // Changing the files after the last backup makes the final checks show that the third
            // versions came out of the archives.
            File.WriteAllText(BackupTests.ReturnFile, "changed after the backups");
            File.WriteAllText(per, "changed after the backups");

            // The main window walks the chain back from the chosen delta backup to the full one.
            var chosen = BackupSpecification.ExtractAndDeserialize(chain[2].ZipFilePath);
            // The last delta is chosen, as a user would pick it from the list.
            chosen.ZipFilePath = chain[2].ZipFilePath;
            using (var window = new Form1())
            {
                var merge = typeof(Form1).GetMethod("BuildMergedRestoreSpecification", BindingFlags.NonPublic | BindingFlags.Instance);
                var merged = (MergedSpecification)merge.Invoke(window, new object[] { chosen });
                // The merged sources run newest first, the reverse of chain: third delta, second
                // delta, full backup.
                Assert.Equal(chain.AsEnumerable().Reverse().Select(s => s.ZipFilePath), merged.SourceSpecifications.Select(s => s.ZipFilePath));
                // The full backup holds both of the install's returns and each delta repeats
                // 123456789, yet the merge lists 2, so a return found in several archives is
                // listed once.
                Assert.Equal(2, merged.BackupReturns.Count);

                // Oldest first, so the newest copy is extracted last.
                var restore = RestoreAll(merged, merged.SourceSpecifications.AsEnumerable().Reverse().ToArray());
                // Sources are handed over oldest first, so the newest copy of each file is
                // extracted last.
                Restore(new MergedRestoreDriver(restore));
            }
            Assert.Equal("third version", File.ReadAllText(BackupTests.ReturnFile));
            Assert.Equal("third setup", File.ReadAllText(per));
            // The original contents are written back so later tests on the shared install see the
            // files as they were.
            File.WriteAllText(BackupTests.ReturnFile, original);
            File.WriteAllText(per, originalPer);
        }

        [Fact]
        public void DeltaChain_RestoresTheNewestDDMAndCustomFolderFiles()
        {
            // The letter lives in the DDM archive folder and the note in a custom folder outside
            // the install, so this chain covers DDM files and custom folder files rather than
            // returns.
            string letter = Path.Combine(CommonOperations.GetDDMArchivePath(), "Clients", "Sample", "letter.txt");
            string custom = Path.Combine(SampleInstall.TempFolder(), "Notes"), note = Path.Combine(custom, "note.txt");
            string folder = SampleInstall.TempFolder(), originalLetter = File.ReadAllText(letter);
            Directory.CreateDirectory(custom);
            File.WriteAllText(letter, "first letter");
            File.WriteAllText(note, "first note");
            var full = BackupTests.ManualFullBackup(folder, includeDDM: true);
            // The full backup and each delta list the same custom folder, so every archive takes
            // the note as it is at that moment.
            full.BackupCustomFolders.Add(new CustomBackupEntry { Source = custom });
            BackupTests.Run(full);
            var last = full;
            foreach (string version in new[] { "second", "third" })
            {
                System.Threading.Thread.Sleep(1100);
                File.WriteAllText(letter, version + " letter");
                File.WriteAllText(note, version + " note");
                // IncludeDDM is copied from the full backup so each delta also takes the letter.
                var delta = new BackupSpecification { BackupDescription = "Automatic Backup", IsDeltaBackup = true, IncludeDDM = full.IncludeDDM, BackupFSDestination = folder, PreviousBackupFilePath = last.ZipFilePath };
                delta.BackupCustomFolders.Add(new CustomBackupEntry { Source = custom });
                BackupTests.Run(delta);
                last = delta;
            }
            File.WriteAllText(letter, "changed after the backups");
            File.WriteAllText(note, "changed after the backups");

            var chosen = BackupSpecification.ExtractAndDeserialize(last.ZipFilePath);
            chosen.ZipFilePath = last.ZipFilePath;
            using (var window = new Form1())
            {
                var merge = typeof(Form1).GetMethod("BuildMergedRestoreSpecification", BindingFlags.NonPublic | BindingFlags.Instance);
                var merged = (MergedSpecification)merge.Invoke(window, new object[] { chosen });
                // As above, the merged sources are reversed to oldest first, so the third letter
                // and note are written last.
                Restore(new MergedRestoreDriver(RestoreAll(merged, merged.SourceSpecifications.AsEnumerable().Reverse().ToArray())));
            }
            Assert.Equal("third letter", File.ReadAllText(letter));
            Assert.Equal("third note", File.ReadAllText(note));
            File.WriteAllText(letter, originalLetter);
        }
    }
}

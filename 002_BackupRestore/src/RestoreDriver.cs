/*
 * Restores a backup archive by running a series of 7-Zip extractions, one block for each category
 * chosen in the RestoreSpecification: setup files, system files, tax returns, DDM, custom files
 * and custom folders, in that order. Each block raises a progress message through the base class
 * before it starts. RestoreStepCount counts the same categories, so a caller can size a progress
 * display before calling PerformRestore. For setup files, system files and returns, comparing the
 * selected count with the archive's total picks between extracting whole archive folders and
 * extracting item by item. Success raises the finished event, and any exception ends the run
 * through OnRestoreError.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.IO;
using System.IO.Compression;
using DMI.Common;
using System.Diagnostics;
using Data;
using DMI.Data;
using Support;
using DMI.API_Services;
using ApiServices;
using Data;
using ObroLin;
using DMI.Data;
using DMI.Data.Endpoints;
using System.IO.Compression;

namespace BackupRestore {
    public class RestoreDriver : RestoreDriverBase {
        /// <summary>
        /// Set only by the constructor, so both RestoreStepCount and PerformRestore read the same
        /// specification object.
        /// </summary>
        public RestoreSpecification Specification {
            get;
            private set;
        }

        /// <summary>
        /// No null check is made here. A null specification makes RestoreStepCount throw, and makes
        /// PerformRestore report a NullReferenceException through OnRestoreError.
        /// </summary>
        public RestoreDriver(RestoreSpecification specification) {
            Specification = specification;
        }

        /// <summary>
        /// Starts at 1 and adds one for each category that has something to restore. For example,
        /// DDM included, two setup files, no system files, three returns and no custom items gives
        /// 1 + 1 + 1 + 1 = 4.
        /// </summary>
        public override int RestoreStepCount {
            get {
                int stepCount = 1;
                if (Specification.IncludeDDM != DDMInclusionType.NOT_INCLUDED)
                    stepCount++;
                if (Specification.BackupSetupFiles.Any())
                    stepCount++;
                if (Specification.BackupSystemFiles.Any())
                    stepCount++;
                if (Specification.BackupCustomFiles.Any())
                    stepCount++;
                if (Specification.BackupCustomFolders.Any())
                    stepCount++;
                if (Specification.BackupReturns.Any())
                    stepCount++;
                return stepCount;
            }
        }

        /// <summary>
        /// Runs synchronously and never rethrows. Callers learn of failure only through the
        /// ReportRestoreError event, and of success only through ReportRestoreFinished.
        /// </summary>
        public override void PerformRestore() {
            try {
                // The working directory is set first, so the relative marker file created by
                // SuspendWatcherPolling lands in the initial working directory.
                Directory.SetCurrentDirectory(CommonProperties.InitialWorkingDirectory);
                // Polling is suspended only while setup files are written and is resumed before
                // system files. An exception inside the setup block skips the resume call.
                SuspendWatcherPolling();
                if (Specification.BackupSetupFiles.Any()) {
                    InvokeReportRestoreProgress("Restoring setup files.");
                    // The app config file is restored first, and tax setup data is reloaded
                    // straight after it is written, before any other setup file is extracted.
                    SetupFile appConfigFile = Specification.BackupSetupFiles.FirstOrDefault(f => f.Type == SetupFileType.APP_CONFIG);
                    if (appConfigFile != null) {
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"CF\" + EnumToStringMapper.SetupFileTypeToFileName[SetupFileType.APP_CONFIG],
                            extractTo: CommonOperations.GetSetupFileDirectory(),
                            preserveDirectoryStructure: false
                        );
                        CommonOperations.ReloadTaxSetupData();
                    }
                    SetupFile requestTemplates = Specification.BackupSetupFiles.FirstOrDefault(f => f.Type == SetupFileType.INDIVIDUAL_SCREEN_SETUP);
                    if (requestTemplates != null) {
                        // PER\* is extracted flat into a PER folder beside the initial working
                        // directory. GetFullPath resolves the "..\" part, so a working directory
                        // of C:\App\Bin gives C:\App\PER.
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"PER\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, @"..\", @"PER")),
                            preserveDirectoryStructure: false
                        );
                    }
                    // Equal counts mean every setup item was selected, so whole archive folders
                    // are extracted instead of individual names.
                    if(Specification.TotalSetupFileCount == Specification.BackupSetupFiles.Count) {
                        // Directory structure is kept, so entries keep their archive CF\ prefix
                        // and land under the parent of the setup file directory.
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"CF\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetSetupFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        // All pricing entries under PR\ are extracted flat into the pricing data
                        // directory.
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"PR\*",
                            extractTo: CommonOperations.GetPricingDataDirectory(),
                            preserveDirectoryStructure: false
                        );
                        // Wildcard items with no sub files have no entries to extract, so their
                        // directory is created empty instead. A source name of Forms\* gives
                        // GetDirectoryName "Forms", so setupDir\Forms is created. First() throws
                        // on an empty SourceFileNames list, and the outer catch then reports the
                        // error.
                        foreach(var setupFile in Specification.BackupSetupFiles.Where(f => f.Type == SetupFileType.OTHER_SETUP_ITEM && f.SourceFileNames.First().EndsWith(@"*") && !f.SubFiles.Any())) {
                            string extractDirectory = Path.Combine(CommonOperations.GetSetupFileDirectory(), Path.GetDirectoryName(setupFile.SourceFileNames.First()));
                            if(!Directory.Exists(extractDirectory)) {
                                Directory.CreateDirectory(extractDirectory);
                            }
                        }
                    } else {
                        // Partial selection: every setup item except app config, PER and the two
                        // pricing types has each of its source names extracted flat from CF\ into
                        // the setup file directory.
                        foreach(var setupFile in Specification.BackupSetupFiles.Where(f => f.Type != SetupFileType.APP_CONFIG && f.Type != SetupFileType.INDIVIDUAL_SCREEN_SETUP && f.Type != SetupFileType.FEDERAL_PRICING && f.Type != SetupFileType.STATE_PRICING)) {
                            foreach(string toExtract in setupFile.SourceFileNames) {
                                SevenZipOperations.ExtractItems(
                                    isPartOfRestore: true,
                                    isAutomaticBackup: false,
                                    zipFilePath: Specification.ZipFilePath,
                                    toExtract: @"CF\" + toExtract,
                                    extractTo: CommonOperations.GetSetupFileDirectory(),
                                    preserveDirectoryStructure: false
                                );
                            }
                        }
                        // Federal and state pricing items are extracted by name from PR\ into the
                        // pricing data directory.
                        foreach(var setupFile in Specification.BackupSetupFiles.Where(f => f.Type == SetupFileType.FEDERAL_PRICING || f.Type == SetupFileType.STATE_PRICING)) {
                            foreach(string toExtract in setupFile.SourceFileNames) {
                                SevenZipOperations.ExtractItems(
                                    isPartOfRestore: true,
                                    isAutomaticBackup: false,
                                    zipFilePath: Specification.ZipFilePath,
                                    toExtract: @"PR\" + toExtract,
                                    extractTo: CommonOperations.GetPricingDataDirectory(),
                                    preserveDirectoryStructure: false
                                );
                            }
                        }
                        // Wildcard items that have sub files keep their archive path under the
                        // parent of the setup directory. Wildcard items without sub files only get
                        // their directory created, as in the full-selection branch.
                        foreach(var setupFile in Specification.BackupSetupFiles.Where(f => f.Type == SetupFileType.OTHER_SETUP_ITEM && f.SourceFileNames.First().EndsWith(@"*"))) {
                            if(setupFile.SubFiles.Any())
                                SevenZipOperations.ExtractItems(
                                    isPartOfRestore: true,
                                    isAutomaticBackup: false,
                                    zipFilePath: Specification.ZipFilePath,
                                    toExtract: @"CF\" + setupFile.SourceFileNames.First(),
                                    extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetSetupFileDirectory(), @"..\")),
                                    preserveDirectoryStructure: true
                                );
                            else {
                                string extractDirectory = Path.Combine(CommonOperations.GetSetupFileDirectory(), Path.GetDirectoryName(setupFile.SourceFileNames.First()));
                                if(!Directory.Exists(extractDirectory)) {
                                    Directory.CreateDirectory(extractDirectory);
                                }
                            }
                        }
                    }
                }
                // Returns at once, because the marker deletion runs on a background task.
                ResumeWatcherPolling();
                if (Specification.BackupSystemFiles.Any()) {
                    InvokeReportRestoreProgress("Restoring system files.");
                    // Same full-versus-partial choice as for setup files, driven by
                    // TotalSystemFileCount.
                    if(Specification.TotalSystemFileCount == Specification.BackupSystemFiles.Count) {
                        // Scheduler files are extracted flat into the scheduler directory.
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"SCHEDULE\*",
                            extractTo: CommonOperations.GetSchedulerDirectory(),
                            preserveDirectoryStructure: false
                        );
                        // This call and the five after it keep their archive paths under the
                        // parent of the database directory. With a database directory of
                        // C:\Data\DBF, ACK\x.dbf lands at C:\Data\ACK\x.dbf.
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"DBF\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"ACK\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"Bank\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"bankack\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"BNK\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: @"STATEACK\*",
                            extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                            preserveDirectoryStructure: true
                        );
                        // Empty OTHER_DBF_DIRECTORY entries are recreated as directories under the
                        // database directory, using the folder part of their first source name.
                        foreach(var systemFile in Specification.BackupSystemFiles.Where(f => f.Type == SystemFileType.OTHER_DBF_DIRECTORY && !f.SubFiles.Any())) {
                            string extractDirectory = Path.Combine(CommonOperations.GetDatabaseFileDirectory(), Path.GetDirectoryName(systemFile.SourceFileNames.First()));
                            if(!Directory.Exists(extractDirectory)) {
                                Directory.CreateDirectory(extractDirectory);
                            }
                        }
                    }
                    else {
                        // Both scheduler types are extracted by name from SCHEDULE\ into the
                        // scheduler directory.
                        foreach(var systemFile in Specification.BackupSystemFiles.Where(f => (f.Type == SystemFileType.SCHEDULER || f.Type == SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT))) {
                            foreach(var file in systemFile.SourceFileNames) {
                                SevenZipOperations.ExtractItems(
                                    isPartOfRestore: true,
                                    isAutomaticBackup: false,
                                    zipFilePath: Specification.ZipFilePath,
                                    toExtract: @"SCHEDULE\" + file,
                                    extractTo: CommonOperations.GetSchedulerDirectory(),
                                    preserveDirectoryStructure: false
                                );
                            }
                        }
                        // Other system items are handled in two ways. Plain names are extracted
                        // flat from DBF\ into the database directory. Wildcard names are passed to
                        // 7-Zip unchanged, without a DBF\ prefix, and keep their structure under
                        // the database directory's parent.
                        foreach(var systemFile in Specification.BackupSystemFiles.Where(f => f.Type != SystemFileType.SCHEDULER && f.Type != SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT && f.Type != SystemFileType.OTHER_DBF_DIRECTORY)) {
                            foreach(var file in systemFile.SourceFileNames) {
                                if(!file.Contains("*"))
                                    SevenZipOperations.ExtractItems(
                                        isPartOfRestore: true,
                                        isAutomaticBackup: false,
                                        zipFilePath: Specification.ZipFilePath,
                                        toExtract: @"DBF\" + file,
                                        extractTo: CommonOperations.GetDatabaseFileDirectory(),
                                        preserveDirectoryStructure: false
                                    );
                                else {
                                    SevenZipOperations.ExtractItems(
                                        isPartOfRestore: true,
                                        isAutomaticBackup: false,
                                        zipFilePath: Specification.ZipFilePath,
                                        toExtract: file,
                                        extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                                        preserveDirectoryStructure: true
                                    );
                                }
                            }
                        }
                        // Handled like wildcard setup items: entries with sub files are extracted
                        // with structure from DBF\, and entries without sub files only get their
                        // directory created.
                        foreach(var systemFile in Specification.BackupSystemFiles.Where(f => f.Type == SystemFileType.OTHER_DBF_DIRECTORY)) {
                            if(systemFile.SubFiles.Any())
                                SevenZipOperations.ExtractItems(
                                    isPartOfRestore: true,
                                    isAutomaticBackup: false,
                                    zipFilePath: Specification.ZipFilePath,
                                    toExtract: @"DBF\" + systemFile.SourceFileNames.First(),
                                    extractTo: Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")),
                                    preserveDirectoryStructure: true
                                );
                            else {
                                string extractDirectory = Path.Combine(CommonOperations.GetDatabaseFileDirectory(), Path.GetDirectoryName(systemFile.SourceFileNames.First()));
                                if(!Directory.Exists(extractDirectory)) {
                                    Directory.CreateDirectory(extractDirectory);
                                }
                            }
                        }
                    }
                }
                // The TotalReturnCount > 0 test keeps an empty archive with an empty selection out
                // of this branch. With both counts at zero, neither branch runs.
                if(Specification.TotalReturnCount == Specification.BackupReturns.Count && Specification.TotalReturnCount > 0) {
                    InvokeReportRestoreProgress("Restoring Tax returns.");
                    // Returns sit under archive folders named 0 to 9, so a full restore extracts
                    // "0\*" through "9\*". Structure is kept by the default, so each return keeps
                    // its digit folder under the current data directory.
                    for(int i = 0; i < 10; i++) {
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: string.Format("{0}\\*", i),
                            extractTo: CommonOperations.GetCurrentDataDirectory()
                        );
                    }
                } else if (Specification.BackupReturns.Any()) {
                    InvokeReportRestoreProgress("Restoring Tax returns.");
                    // Each selected return is extracted as Folder\HashedId\* by its own 7z
                    // process, and these run concurrently. An exception in any iteration surfaces
                    // after the loop as an AggregateException, which the outer catch reports.
                    Parallel.ForEach(Specification.BackupReturns, taxReturn => {
                        SevenZipOperations.ExtractItems(
                            isPartOfRestore: true,
                            isAutomaticBackup: false,
                            zipFilePath: Specification.ZipFilePath,
                            toExtract: string.Format("{0}\\{1}\\*", taxReturn.Folder, taxReturn.HashedId),
                            extractTo: CommonOperations.GetCurrentDataDirectory()
                        );
                    });
                }
                if (Specification.IncludeDDM != DDMInclusionType.NOT_INCLUDED) {
                    InvokeReportRestoreProgress("Restoring DDM.");
                    // The Clients entry is extracted with its structure kept (the default) into
                    // the DDM archive path.
                    SevenZipOperations.ExtractItems(
                        isPartOfRestore: true,
                        isAutomaticBackup: false,
                        zipFilePath: Specification.ZipFilePath,
                        toExtract: @"Clients",
                        extractTo: CommonOperations.GetDDMArchivePath()
                    );
                }
                if (Specification.BackupCustomFiles.Any()) {
                    InvokeReportRestoreProgress("Restoring custom files.");
                    foreach (CustomBackupEntry entry in Specification.BackupCustomFiles) {
                        // A non-null NewName means the file was stored in the archive under a
                        // different name. It is extracted under that name next to its target and
                        // then renamed to OriginalName.
                        if (entry.NewName != null) {
                            // The target is RestoreToPath when one is given, otherwise the folder
                            // of the original Source path.
                            string destination = null;
                            if (entry.RestoreToPath == null) {
                                destination = Path.Combine(Path.GetDirectoryName(entry.Source), entry.OriginalName);
                            } else {
                                destination = Path.Combine(entry.RestoreToPath, entry.OriginalName);
                            }
                            SevenZipOperations.ExtractItems(
                                isPartOfRestore: true,
                                isAutomaticBackup: false,
                                zipFilePath: Specification.ZipFilePath,
                                toExtract: @"CustomFiles\" + entry.NewName,
                                extractTo: Path.GetDirectoryName(destination),
                                preserveDirectoryStructure: false
                            );
                            // File.Move throws when the target already exists, so any existing
                            // file is deleted first. Example: Source C:\A\b.txt, OriginalName
                            // b.txt, NewName b_1.txt, no RestoreToPath: CustomFiles\b_1.txt is
                            // extracted to C:\A, then C:\A\b_1.txt is moved to C:\A\b.txt.
                            if (File.Exists(destination)) {
                                File.Delete(destination);
                            }
                            File.Move(Path.Combine(new string[] { Path.GetDirectoryName(destination), entry.NewName }), destination);
                        } else {
                            // Without a NewName, the file is extracted under its own name straight
                            // into RestoreToPath or the Source folder.
                            SevenZipOperations.ExtractItems(
                                isPartOfRestore: true,
                                isAutomaticBackup: false,
                                zipFilePath: Specification.ZipFilePath,
                                toExtract: @"CustomFiles\" + entry.OriginalName,
                                extractTo: (entry.RestoreToPath != null) ? entry.RestoreToPath : Path.GetDirectoryName(entry.Source),
                                preserveDirectoryStructure: false
                            );
                        }
                    }
                }
                if (Specification.BackupCustomFolders.Any()) {
                    InvokeReportRestoreProgress("Restoring custom folders.");
                    foreach (CustomBackupEntry entry in Specification.BackupCustomFolders) {
                        // Renamed folders are extracted under their archive name beside the
                        // target, merged into the target with xcopy, and the extracted copy is
                        // then removed.
                        if (entry.NewName != null) {
                            string destination = null;
                            if(entry.RestoreToPath == null) {
                                destination = Path.Combine(Path.GetDirectoryName(entry.Source), entry.OriginalName);
                            } else {
                                destination = Path.Combine(entry.RestoreToPath, entry.OriginalName);
                            }
                            // Structure is kept by the default, so the folder NewName appears
                            // inside the target's parent directory.
                            SevenZipOperations.ExtractItems(
                                isPartOfRestore: true,
                                isAutomaticBackup: false,
                                zipFilePath: Specification.ZipFilePath,
                                toExtract: entry.NewName,
                                extractTo: Path.GetDirectoryName(destination)
                            );
                            // xcopy /e copies all subfolders, empty ones included, and /y
                            // overwrites without asking, so existing target content is merged
                            // rather than replaced.
                            using(Process tempProcess = new Process()) {
                                tempProcess.StartInfo.FileName = "xcopy.exe";
                                tempProcess.StartInfo.Arguments = @"""" + Path.Combine(Path.GetDirectoryName(destination), entry.NewName) + @"\*.*"" """ + destination + @"\"" /e /y";
                                tempProcess.StartInfo.UseShellExecute = false;
                                tempProcess.StartInfo.CreateNoWindow = true;
                                // Standard input is redirected and closed at once so xcopy cannot
                                // wait on a prompt. Standard output is read to the end before
                                // WaitForExit so a full pipe cannot stall the child.
                                tempProcess.StartInfo.RedirectStandardInput = true;
                                tempProcess.StartInfo.RedirectStandardOutput = true;
                                tempProcess.Start();
                                tempProcess.StandardInput.Close();
                                tempProcess.StandardOutput.ReadToEnd();
                                tempProcess.WaitForExit();
                            } // using Process
                            // The extracted copy under NewName is deleted recursively once its
                            // contents are merged into the target.
                            Directory.Delete(Path.Combine(Path.GetDirectoryName(destination), entry.NewName), true);
                        } else {
                            // Without a NewName, the folder is extracted under its own name into
                            // RestoreToPath or the Source folder.
                            SevenZipOperations.ExtractItems(
                                isPartOfRestore: true,
                                isAutomaticBackup: false,
                                zipFilePath: Specification.ZipFilePath,
                                toExtract: entry.OriginalName,
                                extractTo: (entry.RestoreToPath != null) ? entry.RestoreToPath : Path.GetDirectoryName( entry.Source )
                            );
                        }
                    }
                }
                // The working directory is reset, because 7-Zip calls made while adding items can
                // change it.
                Directory.SetCurrentDirectory(CommonProperties.InitialWorkingDirectory);
                // Raised only when every chosen category finished without an exception.
                InvokeReportRestoreFinished();
            } catch (Exception ex) {
                // Any exception from any step lands here. Later categories are skipped and no
                // finished event is raised.
                OnRestoreError(ex);
            }
        }
    }
}

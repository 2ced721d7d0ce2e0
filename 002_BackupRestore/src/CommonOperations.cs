/*
 * Builds the lists of files that the backup and restore program offers: federal and state pricing
 * files, setup files and letters, scheduler files, database and e-file files, and the tax returns
 * found in the data folders. Every folder location comes from one tax setup object, which the
 * static constructor loads and ReloadTaxSetupData replaces, combined with CommonProperties. The
 * folder getters therefore only work once that object is loaded. Each Get...Files method scans a
 * folder and groups related files into SetupFile or SystemFile entries dated by their newest write
 * time, then sweeps up any leftover files as one entry each. GetReturnInfoForCurrentYear turns
 * encoded folder names back into return IDs, names each return from the name index or
 * PBOps.ReadDemo, and hands the list to an AsyncReturnWalker; errors can be appended to text logs
 * in the setup folder.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Net.NetworkInformation;
using System.Threading.Tasks;
using System.Threading;

namespace BackupRestore
{
    static public class CommonOperations
    {
        /// <summary>
        /// Holds the loaded tax setup that every folder getter reads. The static constructor sets
        /// it and ReloadTaxSetupData replaces it as a whole.
        /// </summary>
        static private ObroLin.TaxSetup BelritecTaxSetup = null;
        /// <summary>
        /// Has a leading backslash because GetIndexFilePath joins it to the database folder by
        /// plain string concatenation, not Path.Combine; e.g. "C:\Data\DBF" becomes
        /// "C:\Data\DBF\name_ndx".
        /// </summary>
        static private String nameIndex = @"\name_ndx";

        #region Operations

        /// <summary>
        /// The class cannot work without the tax setup. If the config file fails to load, the user
        /// is shown a message and the process is killed at once, so no later member ever sees a
        /// null BelritecTaxSetup.
        /// </summary>
        static CommonOperations()
        {
            // Construction and the file read share one try, so a failing constructor and a missing
            // or unreadable file both land in the catch below.
            try
            {
                // Paths resolve against the parent of the working directory, e.g.
                // InitialWorkingDirectory "C:\App\Bin" and LastTwoOfTaxYear "23" give
                // "C:\App\CF\config.23", and the FT path resolves to "C:\App\FT".
                BelritecTaxSetup = new ObroLin.TaxSetup(
                    Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, @"..\CF", "config." + CommonProperties.LastTwoOfTaxYear))
                    , CommonProperties.TaxYear
                    , Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, @"..\FT"))
                    , ObroLin.TaxSetup.WhoCalled.PRO_BACKUP);
                BelritecTaxSetup.ReadTaxSetupFile(false);
            }
            catch (Exception)
            {
                // Any exception from constructing or reading reaches this point whatever its
                // cause, and the message always names the config file.
                MessageBox.Show("The Belritec configuration file cannot be found (CF\\config." + CommonProperties.LastTwoOfTaxYear + ")" +
                    "; the backup restore program is unable to function without this file.", "Unable to load Belritec Configuration",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Kill ends the process without unwinding, so finally blocks and other shutdown
                // code do not run after the message box closes.
                Process.GetCurrentProcess().Kill();
            }
        }

        /// <summary>
        /// Builds the same paths as the static constructor and swaps in a new setup object, so
        /// folder getters called afterward see the current settings. There is no catch here, so a
        /// failure propagates to the caller instead of ending the process.
        /// </summary>
        static public void ReloadTaxSetupData()
        {
            BelritecTaxSetup = new ObroLin.TaxSetup(
                    Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, @"..\CF", "config." + CommonProperties.LastTwoOfTaxYear))
                    , CommonProperties.TaxYear
                    , Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, @"..\FT"))
                    , ObroLin.TaxSetup.WhoCalled.PRO_BACKUP);
            // The field has already been replaced by this point, so if this read throws, the field
            // keeps the new, unread object rather than the previous one.
            BelritecTaxSetup.ReadTaxSetupFile(false);
        }

        /// <summary>
        /// Root of the return data; GetReturnInfoForCurrentYear scans its single-character
        /// subfolders.
        /// </summary>
        static public string GetCurrentDataDirectory()
        {
            return BelritecTaxSetup.pdataPath;
        }

        /// <summary>
        /// With a shared drive letter configured, paths are built under
        /// "&lt;letter&gt;\Belritec&lt;yy&gt;\..."; otherwise under "&lt;root of working
        /// dir&gt;Belritec&lt;yy&gt;\...". The same rule is used for CF, Help and SCHEDULE.
        /// </summary>
        static public string GetPricingDataDirectory()
        {
            // A non-empty shared drive letter selects the shared location, and an empty one
            // selects the drive root of the working directory. The comparison is only against
            // String.Empty, so a null letter would also take the first branch and concatenate as
            // empty text.
            if (BelritecTaxSetup.oSU.SharedDriveLetter != String.Empty)
                return @"" + BelritecTaxSetup.oSU.SharedDriveLetter + @"\Belritec" + CommonProperties.LastTwoOfTaxYear + @"\PR";
            else
                return Path.GetPathRoot(CommonProperties.InitialWorkingDirectory) + @"Belritec" + CommonProperties.LastTwoOfTaxYear + @"\PR";
        }

        /// <summary>
        /// Same shared-drive rule as the pricing folder, ending in CF. Setup files, letter files,
        /// DMSSetup.ini and both error logs are resolved from here.
        /// </summary>
        static public string GetSetupFileDirectory()
        {
            if (BelritecTaxSetup.oSU.SharedDriveLetter != String.Empty)
                return @"" + BelritecTaxSetup.oSU.SharedDriveLetter + @"\Belritec" + CommonProperties.LastTwoOfTaxYear + @"\CF";
            else
                return Path.GetPathRoot(CommonProperties.InitialWorkingDirectory) + @"Belritec" + CommonProperties.LastTwoOfTaxYear + @"\CF";
        }

        /// <summary>
        /// Same shared-drive rule as the pricing folder, ending in Help.
        /// </summary>
        static public string GetUpdatesDirectory()
        {
            return BelritecTaxSetup.oSU.SharedDriveLetter != String.Empty ? @"" + BelritecTaxSetup.oSU.SharedDriveLetter + @"\Belritec" + CommonProperties.LastTwoOfTaxYear + @"\Help" 
                : Path.GetPathRoot(CommonProperties.InitialWorkingDirectory) + @"Belritec" + CommonProperties.LastTwoOfTaxYear + @"\Help";
        }

        /// <summary>
        /// Database folder from the setup file; the name index, the system files and the e-file
        /// folders are all resolved from it.
        /// </summary>
        static public string GetDatabaseFileDirectory()
        {
            return BelritecTaxSetup.DBFPath;
        }

        /// <summary>
        /// Same shared-drive rule as the pricing folder, ending in SCHEDULE; GetSchedulerFiles
        /// scans it.
        /// </summary>
        static public string GetSchedulerDirectory()
        {

            if (BelritecTaxSetup.oSU.SharedDriveLetter != String.Empty)
                return @"" + BelritecTaxSetup.oSU.SharedDriveLetter + @"\Belritec" + CommonProperties.LastTwoOfTaxYear + @"\SCHEDULE";
            else
                return Path.GetPathRoot(CommonProperties.InitialWorkingDirectory) + @"Belritec" + CommonProperties.LastTwoOfTaxYear + @"\SCHEDULE";
        }

        /// <summary>
        /// Reads the archive location from DMSSetup.ini in the setup folder. It falls back to a
        /// fixed folder on the working directory's drive root when the file is absent or has no
        /// Data Path line.
        /// </summary>
        static public string GetDDMArchivePath()
        {
            var setupFile = Path.Combine(
                GetSetupFileDirectory(),
                @"DMSSetup.ini");
            string returnedPath = null;
            if (File.Exists(setupFile))
            {
                var settings = File.ReadAllLines(
                    setupFile);
                foreach (var setting in settings)
                {
                    // Only the first line starting with "Data Path" counts, compared
                    // case-sensitively; the break below stops at it.
                    if (setting.StartsWith("Data Path"))
                    {
                        // Keeps everything after the first '='. When there is no '=', IndexOf
                        // returns -1, so the substring starts at 0 and the whole line is kept.
                        returnedPath = setting.Substring(setting.IndexOf('=') + 1).Trim();
                        // A single leading backslash is treated as drive-relative: "\Archive" with
                        // working directory "C:\App\Bin" becomes "C:\Archive". A UNC value
                        // starting with two backslashes is left as it is.
                        if (returnedPath.StartsWith(@"\") && !returnedPath.StartsWith(@"\\"))
                            returnedPath = Path.Combine(Path.GetPathRoot(CommonProperties.InitialWorkingDirectory),
                                returnedPath.Substring(1));
                        else if (returnedPath.StartsWith("."))
                        {
                            // A value starting with a dot resolves against the working directory:
                            // ".\Arch" from "C:\App\Bin" gives "C:\App\Bin\Arch". Any other value,
                            // such as a full drive path, is used unchanged.
                            returnedPath = Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory,
                                returnedPath));
                        }
                        break;
                    }
                }
                // Reached when the file exists but no line starts with "Data Path".
                if (returnedPath == null)
                    returnedPath = Path.Combine(Path.GetPathRoot(CommonProperties.InitialWorkingDirectory), @"BelritecDDM\");
            }
            else
                returnedPath = Path.Combine(Path.GetPathRoot(CommonProperties.InitialWorkingDirectory), @"BelritecDDM\");
            return returnedPath;
        }

        /// <summary>
        /// Account number as read from the setup file.
        /// </summary>
        static public string GetSFPAccountNumber()
        {
            return BelritecTaxSetup.acctNum;
        }

        /// <summary>
        /// Inverse of EncryptSSN: it reverses the folder name, reads the result as hex, subtracts
        /// 235 and pads it to nine digits.
        /// </summary>
        static public string DecryptTaxReturnId(string folderName)
        {
            var reversed = folderName.Reverse();
            // E.g. "CE000000" reversed is "000000EC" = 236, and 236 - 235 = 1 gives "000000001". A
            // name that is not valid hex makes Convert.ToInt32 throw FormatException, which the
            // return scan uses to skip non-return folders.
            var newint = (Convert.ToInt32(new String(reversed.ToArray()), 16) - 235).ToString("000000000");
            return newint;
        }

        /// <summary>
        /// Builds the federal pricing list in four passes: FED.* data files grouped by return code,
        /// all ORG organizer files as one 1040 entry, and PRF.* proforma files grouped by return
        /// code. A last pass adds one entry for each leftover file in the pricing folder that is
        /// not a state pricing file.
        /// </summary>
        static public List<SetupFile> GetFederalPricingFiles()
        {
            List<SetupFile> returnedFileInfo = new List<SetupFile>();
            // Paths are upper-cased so that the later grouping and Except calls all compare in
            // upper case. Only FED files whose names contain one of Common.PricingReturnTypes are
            // kept.
            var fileList = Directory.GetFiles(GetPricingDataDirectory(), "FED.*")
                .AsEnumerable()
                .Select(f => f.ToUpper())
                .Where(f => { var fileName = Path.GetFileName(f); return Common.PricingReturnTypes.Any(p => fileName.Contains(p)); });

            // The group key is the full path with its last extension cut when the path holds
            // exactly two dots, so "...\PR\FED.PER.001" and "...\PR\FED.PER" both give
            // "...\PR\FED.PER". The dots are counted across the whole path, not only the file
            // name.
            var dataFileGroups = fileList.Select(f => f.Substring(0, f.Count(c => c == '.') == 2 ? f.LastIndexOf('.') : f.Length).ToUpper())
                .GroupBy(f => f);

            // Bare names of the kept FED files; each group below claims the names that contain its
            // return code.
            var sourceFileNameOnlyList = fileList.Select(f => Path.GetFileName(f));

            foreach (var dataFileGroup in dataFileGroups)
            {
                // parts[1] is the return code, e.g. "FED.PER" splits into "FED" and "PER".
                var parts = Path.GetFileName(dataFileGroup.Key).Split('.');
                var currentSetupFile = new SetupFile() { Type = SetupFileType.FEDERAL_PRICING };
                // The date comes from a fresh directory search for names starting with the key
                // (e.g. FED.PER*), not from the group's own members.
                if (dataFileGroup.Any())
                    currentSetupFile.LastModifiedDate = Directory.GetFiles(GetPricingDataDirectory(), Path.GetFileName(dataFileGroup.Key) + "*").Select(f => new FileInfo(f).LastWriteTime).Max();
                // An unknown code leaves ReturnType unset, and the entry is still added.
                switch (parts[1])
                {
                    case "PER":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1040;
                        break;
                    case "CRP":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1120;
                        break;
                    case "SBS":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1120S;
                        break;
                    case "PTR":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1065;
                        break;
                    case "FID":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1041;
                        break;
                    case "EST":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_706;
                        break;
                    case "TEX":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_990;
                        break;
                    default:
                        break;
                }

                // A FED file joins every group whose code appears anywhere in its name, so a name
                // holding two codes is listed under both groups.
                currentSetupFile.SourceFileNames.AddRange(sourceFileNameOnlyList.Where(f => f.Contains(parts[1])));
                returnedFileInfo.Add(currentSetupFile);
            }

            // Every ORG*.PER* file goes into a single 1040 organizer entry, dated by the newest of
            // them.
            var orgFiles = Directory.GetFiles(GetPricingDataDirectory(), "ORG*.PER*")
                .AsEnumerable()
                .Select(f => f.ToUpper());
            if (orgFiles.Any())
            {
                var org1040FormData = new SetupFile() { Type = SetupFileType.FEDERAL_PRICING, ReturnType = ReturnType.RETURN_TYPE_1040, Description = "1040 Organizer Form Order", LastModifiedDate = orgFiles.Max(f => new FileInfo(f).LastWriteTime) };
                org1040FormData.SourceFileNames.AddRange(orgFiles.Select(f => Path.GetFileName(f)));
                returnedFileInfo.Add(org1040FormData);
            }

            var proformaFiles = Directory.GetFiles(GetPricingDataDirectory(), "PRF.*")
                .AsEnumerable()
                .Select(f => f.ToUpper());
            // Groups by the first seven characters of the name, so "PRF.PER.01" and "PRF.PER" both
            // give "PRF.PER".
            var proformaFileGroups = proformaFiles.GroupBy(f => Path.GetFileName(f).Substring(0, 7));
            foreach (var proformaFilesGroup in proformaFileGroups)
            {
                var parts = Path.GetFileName(proformaFilesGroup.Key).Split('.');
                var currentSetupFile = new SetupFile() { Type = SetupFileType.FEDERAL_PRICING };
                switch (parts[1].ToUpper())
                {
                    case "PER":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1040;
                        break;
                    case "CRP":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1120;
                        break;
                    case "SBS":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1120S;
                        break;
                    case "PTR":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1065;
                        break;
                    case "FID":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1041;
                        break;
                    case "EST":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_706;
                        break;
                    case "TEX":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_990;
                        break;
                    default:
                        break;
                }
                // The description is looked up from the code found by the switch, so it depends on
                // the switch having set ReturnType.
                currentSetupFile.Description = EnumToStringMapper.ReturnTypeToShortDescription[currentSetupFile.ReturnType.Value] + " Proforma Form Order";
                currentSetupFile.LastModifiedDate = proformaFilesGroup.Max(f => new FileInfo(f).LastWriteTime);
                currentSetupFile.SourceFileNames.AddRange(proformaFilesGroup.Select(f=>Path.GetFileName(f)));
                returnedFileInfo.Add(currentSetupFile);
            }

            // Same filter as GetStatePricingFiles: the prefix before the first dot must be a state
            // according to Common.IsState, and the name must contain a pricing return type.
            // Removing these here keeps state files in the state list only.
            var remainingFederalDataFiles = Directory.GetFiles(GetPricingDataDirectory())
                .AsEnumerable()
                .Select(f => f.ToUpper())
                .Where(f =>
                {
                    var fileName = Path.GetFileName(f);
                    return !fileName.StartsWith("FED.") && !fileName.StartsWith("ORG") && !fileName.StartsWith("PRF.")
                    && fileName.Contains('.') && Common.IsState(fileName.Substring(0, fileName.IndexOf('.'))) && Common.PricingReturnTypes.Any(p => fileName.Contains(p));
                });
            // Every pricing-folder file not already claimed by the FED, state, ORG or PRF lists.
            // All sides are upper-cased full paths, so Except matches exactly.
            var remainingFederalFileList = Directory.GetFiles(GetPricingDataDirectory())
                    .AsEnumerable()
                    .Select(f => f.ToUpper())
                    .Except(fileList)
                    .Except(remainingFederalDataFiles)
                    .Except(orgFiles)
                    .Except(proformaFiles);
            // Each leftover file becomes its own entry, with no return type and its name as the
            // description.
            foreach (var f in remainingFederalFileList)
            {
                var currentSetupFile = new SetupFile() { Type = SetupFileType.FEDERAL_PRICING };
                var fileName = Path.GetFileName(f);
                currentSetupFile.Description = fileName;
                currentSetupFile.LastModifiedDate = new FileInfo(f).LastWriteTime;
                currentSetupFile.SourceFileNames.Add(fileName);
                returnedFileInfo.Add(currentSetupFile);
            }
            return returnedFileInfo;
        }

        /// <summary>
        /// Lists state pricing files as one entry for each state and return-code pair. It uses the
        /// same filter that the federal method uses to exclude these files.
        /// </summary>
        static public List<SetupFile> GetStatePricingFiles()
        {
            List<SetupFile> returnedFileInfo = new List<SetupFile>();
            var stateFilteredFileList = Directory.GetFiles(GetPricingDataDirectory())
                    .AsEnumerable()
                    .Select(f => f.ToUpper())
                    .Where(f =>
                    {
                        var fileName = Path.GetFileName(f);
                        return !fileName.StartsWith("FED.") && !fileName.StartsWith("ORG") && !fileName.StartsWith("PRF.")
                        && fileName.Contains('.') && Common.IsState(fileName.Substring(0, fileName.IndexOf('.'))) && Common.PricingReturnTypes.Any(p => fileName.Contains(p));
                    });
            // The key is the first six characters of the name, which fits a two-letter prefix:
            // "NY.PER.01" and "NY.PER" both give "NY.PER", which is split below into state "NY"
            // and code "PER".
            var fileGroups = stateFilteredFileList.GroupBy(f => { var fileName = Path.GetFileName(f); return fileName.Substring(0, 6); });
            foreach (var fileGroup in fileGroups)
            {
                var parts = Path.GetFileName(fileGroup.Key).Split('.');
                var currentSetupFile = new SetupFile() { Type = SetupFileType.STATE_PRICING };
                currentSetupFile.State = parts[0];
                // A group always has at least one member, so this always runs. The date covers
                // every file in the folder whose name starts with the key.
                if (fileGroup.Count() >= 1)
                    currentSetupFile.LastModifiedDate = Directory.GetFiles(GetPricingDataDirectory(), Path.GetFileName(fileGroup.Key) + "*").Select(f => new FileInfo(f).LastWriteTime).Max();
                switch (parts[1])
                {
                    case "PER":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1040;
                        break;
                    case "CRP":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1120;
                        break;
                    case "SBS":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1120S;
                        break;
                    case "PTR":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1065;
                        break;
                    case "FID":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_1041;
                        break;
                    case "EST":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_706;
                        break;
                    case "TEX":
                        currentSetupFile.ReturnType = ReturnType.RETURN_TYPE_990;
                        break;
                    default:
                        break;
                }
                // Unlike the federal list, the source names here come from the group's own
                // members.
                currentSetupFile.SourceFileNames.AddRange(fileGroup.Select(f => Path.GetFileName(f)));
                returnedFileInfo.Add(currentSetupFile);
            }
            return returnedFileInfo;
        }

        /// <summary>
        /// Checks each known letter file in the setup folder and lists only those present, carrying
        /// over their description and record number.
        /// </summary>
        static public List<SetupFile> GetCommunicationEditorFiles()
        {
            var returnedFileInfo = new List<SetupFile>();
            var letters = LetterInfo.LetterFilesAndDescriptions;
            foreach (var letter in letters)
            {
                var path = Path.Combine(GetSetupFileDirectory(), letter.FileName);
                if (File.Exists(path))
                {
                    var currentSetupFile = new SetupFile() { Type = SetupFileType.COMMUNICATION_EDITOR };
                    currentSetupFile.Description = letter.Description;
                    currentSetupFile.RecordNumber = letter.RecordNumber;
                    currentSetupFile.LastModifiedDate = new FileInfo(path).LastWriteTime;
                    currentSetupFile.SourceFileNames.Add(letter.FileName);
                    returnedFileInfo.Add(currentSetupFile);
                }
            }
            return returnedFileInfo;
        }

        /// <summary>
        /// Gathers setup items from several places: each SetupFileType that maps to a file present
        /// in the setup folder, the individual screen setup in a PER folder, and every subfolder of
        /// the setup folder. Any remaining files in the setup folder are then listed one entry
        /// each.
        /// </summary>
        static public List<SetupFile> GetSetupFiles()
        {
            var returnedFileInfo = new List<SetupFile>();
            // The excluded types are covered elsewhere: pricing and letters by their own methods,
            // and the screen setup and other items further down in this method.
            foreach (var s in Enum.GetValues(typeof(SetupFileType)).Cast<SetupFileType>()
                .Except(new SetupFileType[] { SetupFileType.FEDERAL_PRICING, SetupFileType.STATE_PRICING, SetupFileType.COMMUNICATION_EDITOR, SetupFileType.INDIVIDUAL_SCREEN_SETUP, SetupFileType.OTHER_SETUP_ITEM }))
            {
                var currentSetupFile = new SetupFile();
                currentSetupFile.Type = s;
                var possiblePath = Path.Combine(GetSetupFileDirectory(), EnumToStringMapper.SetupFileTypeToFileName[s]);
                if (File.Exists(possiblePath))
                {
                    currentSetupFile.SourceFileNames.Add(EnumToStringMapper.SetupFileTypeToFileName[s]);
                    currentSetupFile.LastModifiedDate = new FileInfo(possiblePath).LastWriteTime;
                    returnedFileInfo.Add(currentSetupFile);
                }
            }
            var possibleIndividualSetupPath = Path.GetFullPath(Path.Combine(Directory.GetCurrentDirectory(), @"..\PER", EnumToStringMapper.SetupFileTypeToFileName[SetupFileType.INDIVIDUAL_SCREEN_SETUP]));
            if (File.Exists(possibleIndividualSetupPath))
            {
                var currentSetupFile = new SetupFile();
                currentSetupFile.Type = SetupFileType.INDIVIDUAL_SCREEN_SETUP;
                currentSetupFile.SourceFileNames.Add(EnumToStringMapper.SetupFileTypeToFileName[SetupFileType.INDIVIDUAL_SCREEN_SETUP]);
                currentSetupFile.LastModifiedDate = new FileInfo(possibleIndividualSetupPath).LastWriteTime;
                returnedFileInfo.Add(currentSetupFile);
            }
            foreach (var d in Directory.GetDirectories(GetSetupFileDirectory()))
            {
                var currentSetupFile = new SetupFile();
                currentSetupFile.Type = SetupFileType.OTHER_SETUP_ITEM;
                // The "name\*" source stands for the whole folder, and SubFiles holds its
                // recursive contents.
                currentSetupFile.SourceFileNames.Add(Path.Combine(Path.GetFileName(d), "*"));
                currentSetupFile.Description = Path.GetFileName(d) + " Folder";
                currentSetupFile.SubFiles = BuildDirectoryContentsInfo(d, null, true);
                // Dated by the newest file or subfolder inside; an empty folder falls back to its
                // own write time.
                if (currentSetupFile.SubFiles.Any())
                    currentSetupFile.LastModifiedDate = currentSetupFile.SubFiles.Max(f => f.LastModifiedAt);
                else
                    currentSetupFile.LastModifiedDate = new DirectoryInfo(d).LastWriteTime;
                returnedFileInfo.Add(currentSetupFile);
            }

            var letters = LetterInfo.LetterFilesAndDescriptions;
            // Collects every name already listed plus every known letter file name, lower-cased,
            // so letter files stay only in the communication list.
            List<string> fileNameList = returnedFileInfo.SelectMany(f => f.SourceFileNames.Select(g => g.ToLower())).Union(letters.Select(f => f.FileName.ToLower())).ToList();
            // These two names are also kept out of the leftover list.
            fileNameList.Add("descr.ltr");
            fileNameList.Add("automaticbackup.log");
            // The comparison uses lower-cased bare names, so the leftover entries carry
            // lower-cased names as both source and description.
            var otherSetupFilesList = Directory.GetFiles(GetSetupFileDirectory()).Select(f => Path.GetFileName(f).ToLower()).Except(fileNameList);
            foreach (var o in otherSetupFilesList)
            {
                var currentSetupFile = new SetupFile();
                currentSetupFile.Type = SetupFileType.OTHER_SETUP_ITEM;
                currentSetupFile.SourceFileNames.Add(Path.GetFileName(o));
                currentSetupFile.Description = o;
                currentSetupFile.LastModifiedDate = new FileInfo(Path.Combine(GetSetupFileDirectory(), o)).LastWriteTime;
                returnedFileInfo.Add(currentSetupFile);
            }

            return returnedFileInfo;
        }

        /// <summary>
        /// Builds the scheduler entries: one for each client file group, one for all appointment
        /// files, and one for the batch update report together with the text files. Every remaining
        /// file then gets its own entry.
        /// </summary>
        static public List<SystemFile> GetSchedulerFiles()
        {
            var returnedFileInfo = new List<SystemFile>();
            var schedulerFiles = Directory.GetFiles(GetSchedulerDirectory(), "*");
            // Files are grouped by name without extension, so "C001.sch" and "C001.idx" form one
            // group keyed "C001".
            var schedulerFileGroups = schedulerFiles.GroupBy(f => Path.GetFileNameWithoutExtension(f));
            // Skips appointment groups and any group holding an .html or .txt file. EndsWith is
            // case-sensitive here, so ".TXT" does not trigger the skip.
            foreach (var schedulerFileGroup in schedulerFileGroups.Where(g => g.Key.ToLower() != "appts"
                                                                        && !g.Key.ToLower().StartsWith("appts_")
                                                                        && g.All(f => !(f.EndsWith(".html") || f.EndsWith(".txt")))))
            {
                var currentSetupFile = new SystemFile() { Type = SystemFileType.SCHEDULER };
                var client = schedulerFileGroup.Key;
                currentSetupFile.Description = client + " Scheduler Information";
                currentSetupFile.LastModifiedDate = schedulerFileGroup.Max(f => new FileInfo(f).LastWriteTime);
                currentSetupFile.SourceFileNames.AddRange(schedulerFileGroup.Select(f => Path.GetFileName(f)));
                returnedFileInfo.Add(currentSetupFile);
            }
            // All appts*.sch files are listed under one entry, which is added only when at least
            // one such file exists.
            var schedulerAppointments = new SystemFile() { Type = SystemFileType.SCHEDULER, Description = "All Appointments" };
            var apptsFiles = Directory.GetFiles(GetSchedulerDirectory(), "appts*.sch");
            schedulerAppointments.SourceFileNames.AddRange(apptsFiles.Select(f => Path.GetFileName(f)));
            if (schedulerAppointments.SourceFileNames.Any())
            {
                schedulerAppointments.LastModifiedDate = apptsFiles.Max(f => new FileInfo(f).LastWriteTime);
                returnedFileInfo.Add(schedulerAppointments);
            }

            var schedulerUpdateReport = new SystemFile() { Type = SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT };
            // The entry holds the report's first mapped file name, if present, plus every .txt
            // file in the folder.
            var batchUpdateReportFileName = EnumToStringMapper.SystemFileTypeToFileName[SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT].First();
            if (File.Exists(Path.Combine(GetSchedulerDirectory(), batchUpdateReportFileName)))
                schedulerUpdateReport.SourceFileNames.Add(batchUpdateReportFileName);
            schedulerUpdateReport.SourceFileNames.AddRange(Directory.GetFiles(GetSchedulerDirectory(), "*.txt").Select(f => Path.GetFileName(f)));
            if (schedulerUpdateReport.SourceFileNames.Any())
            {
                // Names are joined back to the folder so that each file's write time can be read.
                schedulerUpdateReport.LastModifiedDate = schedulerUpdateReport.SourceFileNames.Select(f => Path.Combine(GetSchedulerDirectory(), f)).Max(f => new FileInfo(f).LastWriteTime);
                returnedFileInfo.Add(schedulerUpdateReport);
            }

            // The loop below adds one entry for each scheduler file that no earlier group claimed.
            var otherSchedulerFiles = schedulerFiles
                                        .Select(f => Path.Combine(GetSchedulerDirectory(), f))
                                        .Except(returnedFileInfo.SelectMany(s => s.SourceFileNames).Select(f => Path.Combine(GetSchedulerDirectory(), f)));
            // schedulerFiles already holds full paths, and Path.Combine returns a rooted second
            // argument unchanged, so both sides of the Except compare full paths. For example, an
            // "appts.html" file claimed by no group ends up here.
            foreach (var f in otherSchedulerFiles)
            {
                var fileName = Path.GetFileName(f);
                var currentSetupFile = new SystemFile() { Type = SystemFileType.SCHEDULER, Description = fileName };
                currentSetupFile.SourceFileNames.Add(fileName);
                currentSetupFile.LastModifiedDate = new FileInfo(f).LastWriteTime;
                returnedFileInfo.Add(currentSetupFile);
            }
            return returnedFileInfo;
        }

        /// <summary>
        /// Collects the e-file set as one entry: the mapped EF files in the database folder, plus
        /// the top-level files of five folders beside it. Each folder is listed as "name\*" only
        /// when it has files, and LastModifiedDate is raised to any newer write time seen.
        /// </summary>
        static public SystemFile GetEFFile()
        {
            SystemFile returnedFileInfo = new SystemFile() { Type = SystemFileType.EF };
            var sourceFileNames = EnumToStringMapper.SystemFileTypeToFileName[SystemFileType.EF];

            foreach (var file in sourceFileNames)
            {
                var possiblePath = Path.Combine(GetDatabaseFileDirectory(), file);
                if (File.Exists(possiblePath))
                {
                    returnedFileInfo.SourceFileNames.Add(file);
                    var fi = new FileInfo(possiblePath);
                    if (fi.LastWriteTime > returnedFileInfo.LastModifiedDate)
                        returnedFileInfo.LastModifiedDate = fi.LastWriteTime;
                }
            }
            // Parent of the database folder: "C:\X\DBF" combined with "..\" resolves to "C:\X\".
            var efFilesFolder = Path.GetFullPath(Path.Combine(GetDatabaseFileDirectory(), @"..\"));
            // Each of the five folders must exist, or Directory.GetFiles throws
            // DirectoryNotFoundException. Only top-level files are read, not subfolders.
            var bankFiles = Directory.GetFiles(Path.Combine(efFilesFolder, "Bank"));
            if (bankFiles.Any())
                returnedFileInfo.SourceFileNames.Add(@"Bank\*");
            foreach (var f in bankFiles)
            {
                var fi = new FileInfo(f);
                if (fi.LastWriteTime > returnedFileInfo.LastModifiedDate)
                    returnedFileInfo.LastModifiedDate = fi.LastWriteTime;
            }
            // The BNK, ACK, bankack and STATEACK folders below repeat the same steps as Bank.
            var bnkFiles = Directory.GetFiles(Path.Combine(efFilesFolder, "BNK"));
            if (bnkFiles.Any())
                returnedFileInfo.SourceFileNames.Add(@"BNK\*");
            foreach (var f in bnkFiles)
            {
                var fi = new FileInfo(f);
                if (fi.LastWriteTime > returnedFileInfo.LastModifiedDate)
                    returnedFileInfo.LastModifiedDate = fi.LastWriteTime;
            }
            var ackFiles = Directory.GetFiles(Path.Combine(efFilesFolder, "ACK"));
            if (ackFiles.Any())
                returnedFileInfo.SourceFileNames.Add(@"ACK\*");
            foreach (var f in ackFiles)
            {
                var fi = new FileInfo(f);
                if (fi.LastWriteTime > returnedFileInfo.LastModifiedDate)
                    returnedFileInfo.LastModifiedDate = fi.LastWriteTime;
            }
            var bankackFiles = Directory.GetFiles(Path.Combine(efFilesFolder, "bankack"));
            if (bankackFiles.Any())
                returnedFileInfo.SourceFileNames.Add(@"bankack\*");
            foreach (var f in bankackFiles)
            {
                var fi = new FileInfo(f);
                if (fi.LastWriteTime > returnedFileInfo.LastModifiedDate)
                    returnedFileInfo.LastModifiedDate = fi.LastWriteTime;
            }
            var stateackFiles = Directory.GetFiles(Path.Combine(efFilesFolder, "STATEACK"));
            if (stateackFiles.Any())
                returnedFileInfo.SourceFileNames.Add(@"STATEACK\*");
            foreach (var f in stateackFiles)
            {
                var fi = new FileInfo(f);
                if (fi.LastWriteTime > returnedFileInfo.LastModifiedDate)
                    returnedFileInfo.LastModifiedDate = fi.LastWriteTime;
            }
            return returnedFileInfo;
        }

        /// <summary>
        /// Builds the database folder list in three passes: each SystemFileType with at least one
        /// mapped file present, each subfolder, and each remaining file. Scheduler, e-file and the
        /// two "other" types are excluded from the first pass because other methods or the later
        /// passes cover them.
        /// </summary>
        static public List<SystemFile> GetDatabaseFiles()
        {
            //Get Regular Files
            var returnedFileInfo = new List<SystemFile>();
            List<string> sourceFileNames;
            foreach (var s in Enum.GetValues(typeof(SystemFileType)).Cast<SystemFileType>()
                .Except(new SystemFileType[] { SystemFileType.SCHEDULER, SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT, SystemFileType.EF, SystemFileType.OTHER_DBF_DIRECTORY, SystemFileType.OTHER_DBF_FILE }))
            {
                var currentSetupFile = new SystemFile();
                currentSetupFile.Type = s;
                // A type can map to several file names; only those that exist are listed, and the
                // newest write time among them is kept.
                sourceFileNames = EnumToStringMapper.SystemFileTypeToFileName[s];
                foreach (var file in sourceFileNames)
                {
                    var possiblePath = Path.Combine(GetDatabaseFileDirectory(), file);
                    if (File.Exists(possiblePath))
                    {
                        currentSetupFile.SourceFileNames.Add(file);
                        var lwt = new FileInfo(possiblePath).LastWriteTime;
                        if (lwt > currentSetupFile.LastModifiedDate)
                            currentSetupFile.LastModifiedDate = lwt;
                    }
                }
                // A type with none of its files present is left out.
                if (currentSetupFile.SourceFileNames.Any())
                    returnedFileInfo.Add(currentSetupFile);
            }

            //Get Other Folders
            foreach (var d in Directory.GetDirectories(GetDatabaseFileDirectory()))
            {
                var currentSetupFile = new SystemFile();
                currentSetupFile.Type = SystemFileType.OTHER_DBF_DIRECTORY;
                currentSetupFile.SourceFileNames.Add(Path.Combine(Path.GetFileName(d), "*"));
                currentSetupFile.Description = Path.GetFileName(d) + " Folder";
                currentSetupFile.SubFiles = BuildDirectoryContentsInfo(d, null, true);
                if (currentSetupFile.SubFiles.Any())
                    currentSetupFile.LastModifiedDate = currentSetupFile.SubFiles.Max(f => f.LastModifiedAt);
                else
                    currentSetupFile.LastModifiedDate = new DirectoryInfo(d).LastWriteTime;
                returnedFileInfo.Add(currentSetupFile);
            }

            //Get Other DBF files
            var fileNameList = returnedFileInfo.SelectMany(f => f.SourceFileNames.Select(g => g.ToLower())).Union(EnumToStringMapper.SystemFileTypeToFileName[SystemFileType.EF].Select(e => e.ToLower()));
            // EF file names are excluded too, so the files GetEFFile lists are not repeated as
            // leftovers. The comparison uses lower-cased names.
            var otherSetupFilesList = Directory.GetFiles(GetDatabaseFileDirectory()).Select(f => Path.GetFileName(f).ToLower()).Except(fileNameList);
            foreach (var o in otherSetupFilesList)
            {
                var currentSetupFile = new SystemFile();
                currentSetupFile.Type = SystemFileType.OTHER_DBF_FILE;
                currentSetupFile.SourceFileNames.Add(Path.GetFileName(o));
                currentSetupFile.Description = o;
                currentSetupFile.LastModifiedDate = new FileInfo(Path.Combine(GetDatabaseFileDirectory(), o)).LastWriteTime;
                returnedFileInfo.Add(currentSetupFile);
            }
            return returnedFileInfo;
        }

        /// <summary>
        /// Gets Information on Returns for the current year.
        /// </summary>
        /// <param name="includeContentInfo">Include digest information for each return.</param>
        /// <param name="token">Token for canceling this operation.</param>
        /// <returns>A Tuple of an <see cref="AsyncReturnWalker"/> and the <see cref="BackupReturn"/> list for all discovered returns. 
        /// *The <see cref="AsyncReturnWalker"/> still needs to be started.<para/>
        /// **The <see cref="BackupReturn"/> data returned is not completed; it is sent along with the <see cref="AsyncReturnWalker"/>, which updates it.</returns>
        static public Tuple<AsyncReturnWalker, List<BackupReturn>> GetReturnInfoForCurrentYear(Boolean includeContentInfo, CancellationToken? token = null)
        {
            // Shared by the parallel workers below; every add goes through listLock.
            List<BackupReturn> result = new List<BackupReturn>();
            object resultLock = new object();

            // Cancellation is checked before and after reading the name index, and again for each
            // return folder.
            if (token?.IsCancellationRequested == true) token?.ThrowIfCancellationRequested();
            // Read once up front; the worker threads only read from this dictionary.
            Dictionary<string, Tuple<String, ReturnType>> nameIndexData = GetNameIndexInfo();

            if (token?.IsCancellationRequested == true) token?.ThrowIfCancellationRequested();

            object listLock = new Object();
            // A separate lock so that only one worker calls PBOps.ReadDemo at a time,
            // independently of the list adds under listLock.
            object pbLock = new Object();
            // The "?" pattern matches single-character folder names, and each such folder is
            // handled by a parallel worker.
            Parallel.ForEach(Directory.EnumerateDirectories(GetCurrentDataDirectory(), @"?"), (directory) =>
            {
                // Only folders whose name is a digit pass, e.g. "3"; that name becomes the Folder
                // number below.
                if (!Char.IsDigit(directory.Substring(directory.Length - 1)[0]))
                    return;
                foreach (var folder in Directory.EnumerateDirectories(directory))
                {
                    if (token?.IsCancellationRequested == true) token?.ThrowIfCancellationRequested();
                    string resultId = null;
                    try
                    {
                        // A folder name that is not valid hex throws here and is skipped.
                        resultId = DecryptTaxReturnId(Path.GetFileName(folder));
                    }
                    catch (Exception)
                    {
                        //There was a folder that is in the returns folder but not a tax return id
                        continue;
                    }
                    // A folder with no files at any depth is skipped.
                    if (!Directory.EnumerateFiles(folder, "*", SearchOption.AllDirectories).Any())
                    {
                        //Empty folders are skipped
                        continue;
                    }

                    var currentTaxReturn = new BackupReturn();
                    currentTaxReturn.Folder = int.Parse(Path.GetFileName(directory));
                    currentTaxReturn.HashedId = Path.GetFileName(folder);
                    currentTaxReturn.Id = resultId;


                    // When the ID is in the name index, the name and type come from there and the
                    // return is always added.
                    if (nameIndexData.TryGetValue(resultId, out Tuple<String, ReturnType> nameIndexInfo))
                    {
                        currentTaxReturn.EntityName = nameIndexInfo.Item1;
                        currentTaxReturn.Type = nameIndexInfo.Item2;
                        lock (listLock)
                        {
                            result.Add(currentTaxReturn);
                        }
                    }
                    else
                    {
                        // When the ID is not in the index, PBOps.ReadDemo receives it by ref, and
                        // its result text replaces demoRetVal.
                        string demoRetVal = resultId;
                        lock (pbLock)
                        {
                            PBOps.ReadDemo(ref demoRetVal, resultId.Length);
                        }
                        const String retvalNoData = @"No Client data was found for this year or for last year.";
                        const String retvalNoInfo = @"No Information found on Screen 1";
                        // Any text other than the two fixed messages is treated as '|'-separated
                        // fields. The no-data message drops the return entirely.
                        if (demoRetVal != retvalNoData && demoRetVal != retvalNoInfo)
                        {
                            var demoData = demoRetVal.Split('|');
                            // If either of the first two fields is set, the name is field 1, a
                            // comma and field 0, so "B|A|X|1" gives "A, B". Otherwise field 2 is
                            // used.
                            if (!String.IsNullOrEmpty(demoData[0]) || !String.IsNullOrEmpty(demoData[1]))
                                currentTaxReturn.EntityName = demoData[1] + ", " + demoData[0];
                            else
                                currentTaxReturn.EntityName = demoData[2];
                            // The last field is parsed as the numeric ReturnType value. A number
                            // matching no case leaves Type unset while the return is still added,
                            // and a non-numeric field throws FormatException inside the worker.
                            int formId = int.Parse(demoData.Last());
                            switch (formId)
                            {
                                case (int)ReturnType.RETURN_TYPE_1040:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_1040;
                                    break;
                                case (int)ReturnType.RETURN_TYPE_1120:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_1120;
                                    break;
                                case (int)ReturnType.RETURN_TYPE_1120S:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_1120S;
                                    break;
                                case (int)ReturnType.RETURN_TYPE_1065:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_1065;
                                    break;
                                case (int)ReturnType.RETURN_TYPE_1041:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_1041;
                                    break;
                                case (int)ReturnType.RETURN_TYPE_990:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_990;
                                    break;
                                case (int)ReturnType.RETURN_TYPE_706:
                                    currentTaxReturn.Type = ReturnType.RETURN_TYPE_706;
                                    break;
                                default:
                                    break;
                            }
                            lock (listLock)
                            {
                                result.Add(currentTaxReturn);
                            }
                        }
                        else if (demoRetVal == retvalNoInfo)
                        {
                            // Throwing and catching at once gives the exception a stack trace,
                            // which RecordBackupError writes to the backup error log along with
                            // the folder path.
                            try
                            {
                                throw new Exception($"An empty or corrupt data file was found at '{folder}'");
                            }
                            catch (Exception ex)
                            {
                                RecordBackupError(includeContentInfo, ex);
                            }
                            // Takes the type from the first data file named "<folder>.D?<year
                            // digit>", where the wildcard letter is the second-to-last character;
                            // e.g. "CE000000.DI3" gives "I", which maps to 1040. Without such a
                            // file the return is not added.
                            var firstDataFile = Directory.EnumerateFiles(folder, Path.GetFileName(folder) + ".D?" + CommonProperties.YearDigit).FirstOrDefault();
                            if (!String.IsNullOrEmpty(firstDataFile))
                            {
                                switch (firstDataFile.Substring(firstDataFile.Length - 2, 1))
                                {
                                    case "I":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_1040;
                                        break;
                                    case "P":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_1065;
                                        break;
                                    case "C":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_1120;
                                        break;
                                    case "S":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_1120S;
                                        break;
                                    case "F":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_1041;
                                        break;
                                    case "T":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_990;
                                        break;
                                    case "E":
                                        currentTaxReturn.Type = ReturnType.RETURN_TYPE_706;
                                        break;
                                    default:
                                        break;
                                }
                                lock (listLock)
                                {
                                    result.Add(currentTaxReturn);
                                }
                            }
                        }
                    }
                    // Removes NUL characters from the name. The entry may already be in the list,
                    // but only this worker refers to it.
                    if (!String.IsNullOrEmpty(currentTaxReturn.EntityName))
                        currentTaxReturn.EntityName = currentTaxReturn.EntityName.Replace("\0", String.Empty);
                }
            });
            // The walker is built over the same list that is returned and is not started here;
            // cancellation reaches it through testCancelAction.
            var returnedWalker = new AsyncReturnWalker(result, getFileMetaOnly: false, getFileContentInfo: includeContentInfo, testCancelAction: () =>
            {
                if (token?.IsCancellationRequested == true) token?.ThrowIfCancellationRequested();
            });
            Tuple<AsyncReturnWalker, List<BackupReturn>> returnVal = Tuple.Create(returnedWalker, result);
            return returnVal;
        }

        /// <summary>
        /// Get the data from name_ndx for the current district directory
        /// </summary>
        /// <returns>A dictionary of tax id (string), paired with a Tuple containing the taxpayer's name (string),
        /// And the ReturnType (<see cref="ReturnType"/>).</returns>
        static public Dictionary<string, Tuple<string, ReturnType>> GetNameIndexInfo()
        {
            // Reads every record of the name index and maps its ID number to the trimmed name and
            // a return type from the one-letter code. Any code not listed in the switch, including
            // an empty one, maps to 1040.
            ObroLin.ReadNameNDX readNameNDX = new ObroLin.ReadNameNDX();
            var result = new Dictionary<string, Tuple<string, ReturnType>>();
            ReturnType FormId;
            string nameIndexFileLocation = GetIndexFilePath();
            // Without an index file the dictionary stays empty, so every return falls back to
            // PBOps.ReadDemo.
            if (File.Exists(nameIndexFileLocation))
            {
                foreach (ObroLin.ReadNameNDX r in readNameNDX.ReadNameNDXFile(nameIndexFileLocation))
                {
                    var retType = r.ReturnType;
                    var name = r.TaxPayerName.Trim();
                    var tin = r.IDNumber;
                    var email = r.Email;
                    var extra = r.Extra;
                    var encTin = !String.IsNullOrEmpty(tin) && tin.All(c => c >= '0' && c <= '9') ? EncryptSSN(r.IDNumber) : null;
                    var tinLastFour = r.IDNumberLastFour;
                    switch (retType)
                    {
                        case "C":
                            FormId = ReturnType.RETURN_TYPE_1120;
                            break;
                        case "S":
                            FormId = ReturnType.RETURN_TYPE_1120S;
                            break;
                        case "P":
                            FormId = ReturnType.RETURN_TYPE_1065;
                            break;
                        case "F":
                            FormId = ReturnType.RETURN_TYPE_1041;
                            break;
                        case "T":
                            FormId = ReturnType.RETURN_TYPE_990;
                            break;
                        case "E":
                            FormId = ReturnType.RETURN_TYPE_706;
                            break;
                        default:
                            FormId = ReturnType.RETURN_TYPE_1040;
                            break;
                    }
                    
                    // The raw ID number is the key, so a lookup matches only when it equals
                    // DecryptTaxReturnId's nine-digit, zero-padded output. On duplicate IDs the
                    // first record wins.
                    if (!result.ContainsKey(tin))
                        result.Add(tin, Tuple.Create<String, ReturnType>(name.Trim(), FormId));
                }
            }
            return result;
        }

        /// <summary>
        /// Adds 235, writes the sum as upper-case hex padded to at least eight digits, and reverses
        /// the characters: "1" gives 236 = "EC", padded to "000000EC", reversed to "CE000000".
        /// DecryptTaxReturnId undoes these steps in reverse order.
        /// </summary>
        static private string EncryptSSN(string iDNumber)
        {
            var val = Convert.ToInt64(iDNumber) + 235;
            var hexNum = val.ToString("X");
            hexNum = hexNum.PadLeft(8, '0');
            var letters = hexNum.ToCharArray();
            Array.Reverse(letters);
            var encVal = new String(letters);
            return encVal;
        }

        /// <returns>The full path to the name index file in the database file directory.</returns>
        static private string GetIndexFilePath()
        {
            return GetDatabaseFileDirectory() + nameIndex;
        }

        /// <summary>
        /// Returns the address of the first interface that is not loopback, wireless (802.11) or
        /// tunnel, as hex digits without separators (e.g. "001A2B3C4D5E"). It returns null when no
        /// interface qualifies, and it takes interfaces in the order the system lists them.
        /// </summary>
        static public string GetWiredMACAddress()
        {
            var firstMac = NetworkInterface.GetAllNetworkInterfaces()
                .FirstOrDefault(d =>
                    d.NetworkInterfaceType != NetworkInterfaceType.Loopback
                    && d.NetworkInterfaceType != NetworkInterfaceType.Wireless80211
                    && d.NetworkInterfaceType != NetworkInterfaceType.Tunnel);
            return firstMac == null ? null : firstMac.GetPhysicalAddress().ToString();
        }

        /// <summary>
        /// Walks startingDirectory breadth-first: each folder's files are listed before its
        /// subfolders, and each subfolder gets its own entry ending in "\" before being queued. The
        /// starting folder itself is not listed.
        /// </summary>
        static public List<SimpleFileEntry> BuildDirectoryContentsInfo(string startingDirectory, Action testCancelAction = null, bool getFolderDateTimesToo = true)
        {
            var returnedFileList = new List<SimpleFileEntry>();
            var filesToGetInfoFor = new Queue<string>();
            filesToGetInfoFor.Enqueue(startingDirectory);
            while (filesToGetInfoFor.Any())
            {
                // testCancelAction runs twice for each folder and may throw to stop the walk; the
                // callers in this class pass null.
                testCancelAction?.Invoke();
                string currentDirectory = filesToGetInfoFor.Dequeue();
                var currentDirFiles = Directory.GetFiles(currentDirectory);
                foreach (var file in currentDirFiles)
                {
                    var info = new SimpleFileEntry()
                    {
                        Source = file,
                        LastModifiedAt = File.GetLastWriteTime(file)
                    };
                    returnedFileList.Add(info);
                }

                testCancelAction?.Invoke();
                var currentDirDirectory = Directory.GetDirectories(currentDirectory);

                foreach (var subDirectory in currentDirDirectory)
                {
                    // When getFolderDateTimesToo is false, folder entries get default(DateTime),
                    // which is lower than any real write time in a Max.
                    returnedFileList.Add(new SimpleFileEntry { Source = subDirectory + @"\", LastModifiedAt = getFolderDateTimesToo ? Directory.GetLastWriteTime(subDirectory) : default(DateTime) });
                    filesToGetInfoFor.Enqueue(subDirectory);
                }
            }

            return returnedFileList;
        }

        #endregion

        #region Error Logs

        /// <summary>
        /// Appends one line to BackupErrorLog.txt in the setup folder, creating the file if needed.
        /// The line holds the time, an optional "AUTOMATIC " marker, the message, and the stack
        /// trace flattened to one line with " -&gt; " between frames and tabs removed. A null stack
        /// trace leaves the part after "---" empty.
        /// </summary>
        public static void RecordBackupError(Boolean isAutomaticBackup, Exception e)
        {
            var logMsg = $"{DateTime.Now}: {(isAutomaticBackup ? "AUTOMATIC " : string.Empty)}{e.Message} --- {e.StackTrace?.Replace(Environment.NewLine, " -> ").Replace("\t", string.Empty)}{Environment.NewLine}";
            File.AppendAllText(Path.Combine(GetSetupFileDirectory(), "BackupErrorLog.txt"), logMsg);
        }

        /// <summary>
        /// Same line format without the automatic marker, written to RestoreErrorLog.txt in the
        /// setup folder.
        /// </summary>
        public static void RecordRestoreError(Exception e)
        {
            var logMsg = $"{DateTime.Now}: {e.Message} --- {e.StackTrace?.Replace(Environment.NewLine, " -> ").Replace("\t", string.Empty)}{Environment.NewLine}";
            File.AppendAllText(Path.Combine(GetSetupFileDirectory(), "RestoreErrorLog.txt"), logMsg);
        }

        #endregion

    }
}

/*
 * Wraps the 7z.exe tool in the initial working directory in synchronous calls that add, rename and
 * extract archive items. Each call starts one process, reads its standard error and turns the text
 * into exceptions. "not enough space" becomes InsufficientMemoryException, and other errors or
 * warnings become InvalidOperationException. When adding a file that another process has locked,
 * the code copies it to the temp folder, adds the copy and renames it inside the archive to its
 * original path. Extraction retries a failing run, up to four attempts in all.
 */
using System;
using System.Linq;
using System.Diagnostics;
using System.IO;

namespace BackupRestore {
    public static class SevenZipOperations {
        /// <summary>
        /// The two extra names are aliases with the same value as OVERWRITE, so they reach the
        /// OVERWRITE case and produce -aoa.
        /// </summary>
        public enum OverwriteMode {
            OVERWRITE,
            SKIP,
            AUTO_RENAME,
            OverwriteWithoutPrompt = OVERWRITE,
            OVERWRITE_MODE_OVERWRITE_SILENT = OVERWRITE
        }

        static string ZipExePath {
            get { return Path.Combine(CommonProperties.InitialWorkingDirectory, "7z.exe"); }
        }

        public static void AddItems(string zipFilePath, string listFilePath, string files, bool useAbsolutePaths = false) {
            using(Process p = new Process()) {
                File.WriteAllText(listFilePath, files);
                p.StartInfo.FileName = ZipExePath;
                p.StartInfo.Arguments = @"a " + (useAbsolutePaths ? @"-spf" : String.Empty) + " \"" + zipFilePath + "\" @\"" + listFilePath + "\"";
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.RedirectStandardError = true;
                p.Start();
                // Standard error is read fully before WaitForExit so the child cannot block on a
                // full pipe. It is lowercased, so every later check is case-insensitive.
                string error = p.StandardError.ReadToEnd().ToLower();
                p.WaitForExit();
                if(error.Contains("error")) {
                    if (error.Contains("not enough space")) {
                        throw new InsufficientMemoryException(error.Replace(Environment.NewLine, " "));
                    } else {
                        throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                    }
                } else if (error.Contains(AccessDeniedMessage)) {
                    // Any text containing "error" is handled first and throws. The locked-file
                    // message contains "warning", so it is tested before the generic warning
                    // branch.
                    string[] errorLines = error.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                    // Each locked-file warning line is expected to be followed by its path line.
                    // For the pair ("warning: the process cannot access…", "dbf\a.dbf"), sourceDir
                    // is "dbf\" and fileName is "A.DBF". Any other line in a warning position
                    // throws.
                    for(int i = 0; i < errorLines.Length-1; i += 2) {
                        string errLine1 = errorLines[i];
                        if(errLine1.Contains(AccessDeniedMessage)) {
                            string errLine2 = errorLines[i + 1];
                            string sourceDir = errLine2.Substring(0, errLine2.LastIndexOf('\\') + 1);
                            string fileName = errLine2.Substring(errLine2.LastIndexOf('\\') + 1).ToUpper();
                            string filePath = Path.Combine(Directory.GetCurrentDirectory(), errLine2);
                            File.Copy(filePath, Path.Combine(Path.GetTempPath(), fileName), true);
                            string tempDir = Directory.GetCurrentDirectory();
                            // Switching to the temp folder makes fileName a relative path, so the
                            // copy is stored at the archive root. Renaming then moves it to
                            // sourceDir + fileName, and the old working directory is restored.
                            Directory.SetCurrentDirectory(Path.GetTempPath());
                            AddItem(zipFilePath, fileName, false);
                            RenameItems(zipFilePath, fileName, sourceDir+fileName);
                            Directory.SetCurrentDirectory(tempDir);
                            File.Delete(Path.Combine(Path.GetTempPath(), fileName));
                        } else {
                            throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                        }
                    }
                } else if(error.Contains("warning")) {
                    throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                }
            }
        }

        /// <summary>
        /// Same error and locked-file handling as AddItems, for a single path. The locked-file
        /// branch calls this method again on the temp copy.
        /// </summary>
        public static void AddItem(string zipFilePath, string toAdd, bool useAbsolutePaths = false) {
            using(Process p = new Process()) {
                p.StartInfo.FileName = ZipExePath;
                p.StartInfo.Arguments = @"a " + (useAbsolutePaths ? @"-spf" : String.Empty) + " \"" + zipFilePath + "\" \"" + toAdd + "\"";
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.RedirectStandardError = true;
                p.Start();
                string error = p.StandardError.ReadToEnd().ToLower();
                p.WaitForExit();
                if(error.Contains("error")) {
                    if (error.ToLower().Contains("not enough space")) {
                        throw new InsufficientMemoryException(error.Replace(Environment.NewLine, " "));
                    } else {
                        throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                    }
                } else if(error.Contains(AccessDeniedMessage)) {
                    string[] errorLines = error.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                    for(int i = 0; i < errorLines.Length - 1; i += 2) {
                        string errLine1 = errorLines[i];
                        if(errLine1.Contains(AccessDeniedMessage)) {
                            string errLine2 = errorLines[i + 1];
                            string sourceDir = errLine2.Substring(0, errLine2.LastIndexOf('\\') + 1);
                            string fileName = errLine2.Substring(errLine2.LastIndexOf('\\') + 1).ToUpper();
                            string filePath = Path.Combine(Directory.GetCurrentDirectory(), errLine2);
                            File.Copy(filePath, Path.Combine(Path.GetTempPath(), fileName), true);
                            string tempDir = Directory.GetCurrentDirectory();
                            Directory.SetCurrentDirectory(Path.GetTempPath());
                            AddItem(zipFilePath, fileName, false);
                            RenameItems(zipFilePath, fileName, sourceDir + fileName);
                            Directory.SetCurrentDirectory(tempDir);
                            File.Delete(Path.Combine(Path.GetTempPath(), fileName));
                        } else {
                            throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                        }
                    }
                } else if(error.Contains("warning")) {
                    throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                }
            }
        }

        /// <summary>
        /// Runs the 7-Zip "rn" command and waits for it to exit. Its output is not read, so a
        /// failed rename raises nothing.
        /// </summary>
        public static void RenameItems(string zipFilePath, string toRename, string renameTo) {
            using(Process p = new Process()) {
                p.StartInfo.FileName = ZipExePath;
                p.StartInfo.Arguments = "rn \"" + zipFilePath + "\" \"" + toRename + "\" \"" + renameTo + "\"";
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.CreateNoWindow = true;
                p.Start();
                p.WaitForExit();
            }
        }

        /// <summary>
        /// Compared against lowercased output, so the text must stay lowercase.
        /// </summary>
        static string AccessDeniedMessage = "warning: the process cannot access the file because it is being used by another process";

        /// <summary>
        /// The default mode is OVERWRITE and the default is to keep directory structure.
        /// isPartOfRestore and isAutomaticBackup only choose where retried failures are recorded.
        /// </summary>
        public static void ExtractItems(bool isPartOfRestore, bool isAutomaticBackup, string zipFilePath, string toExtract, string extractTo, OverwriteMode mode = OverwriteMode.OVERWRITE, bool preserveDirectoryStructure = true) {
            int count = 0;
            int max = 4;
            while (count < max) {
                using(Process p = new Process()) {
                    p.StartInfo.FileName = ZipExePath;
                    // "x" keeps archive paths and "e" extracts flat. A call with the defaults
                    // builds: x "a.7z" -o"C:\Out" "CF\*" -y -aoa.
                    p.StartInfo.Arguments = (preserveDirectoryStructure ? @"x" : @"e") + " \"" + zipFilePath + "\" -o\"" + extractTo + "\" \"" + toExtract + "\" -y ";
                    switch(mode) {
                        case OverwriteMode.OVERWRITE:
                            p.StartInfo.Arguments += "-aoa";
                            break;
                        case OverwriteMode.SKIP:
                            p.StartInfo.Arguments += "-aos";
                            break;
                        case OverwriteMode.AUTO_RENAME:
                            p.StartInfo.Arguments += "-aou";
                            break;
                    }
                    p.StartInfo.UseShellExecute = false;
                    p.StartInfo.CreateNoWindow = true;
                    p.StartInfo.RedirectStandardError = true;
                    p.Start();
                    string error = p.StandardError.ReadToEnd();
                    // A "not enough space" error throws at once without retrying. Other errors are
                    // recorded and retried after a one-second pause, and the fourth failure, when
                    // count equals 3, throws instead.
                    if(error.ToLower().Contains("error")) {
                        Debug.WriteLine("Here!");
                        if(error.ToLower().Contains("not enough space")) {
                            throw new InsufficientMemoryException(error.Replace(Environment.NewLine, " "));
                        } else {
                            if(count == (max - 1)) {
                                throw new InvalidOperationException(error.Replace(Environment.NewLine, " "));
                            } else {
                                if(isPartOfRestore) {
                                    CommonOperations.RecordRestoreError(new InvalidOperationException("Extraction error (will retry) - " + error.Replace(Environment.NewLine, " ")));
                                    System.Threading.Thread.Sleep(1000);
                                } else {
                                    CommonOperations.RecordBackupError(isAutomaticBackup, new InvalidOperationException("Extraction error (will retry) - " + error.Replace(Environment.NewLine, " ")));
                                    System.Threading.Thread.Sleep(1000);
                                }
                            }
                        }
                    }
                    p.WaitForExit();
                    // Output without "error" counts as success and ends the loop. Otherwise count
                    // advances and 7z runs again.
                    if(!error.ToLower().Contains("error"))
                        break;
                    count++;
                } // using(Process p = new Process())
            }
        }
    }
}

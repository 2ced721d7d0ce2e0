using System.IO;
using System.Text.RegularExpressions;

namespace BridaVia.TaxDev.IO.Environment
{
    public static class BelritecPaths
    {
        public static readonly string DefaultDrive = "C:" + Path.DirectorySeparatorChar;

        #region Get Source Method(s)

        public static string GetSourceYYFromPath(this string filePath)
        {
            if (filePath == null) return "";
            // Match the various forms of a path with source yy in it. Using ToUpper instead of RegEx ignore case to improve performance
            var result = Regex.Match(filePath.ToUpperInvariant(), @"(^|[\\/]{1})(SOURCE\d{2})($|[\\/]{1})");
            return !result.Success ? "" : result.Groups[2].Value;
        }

        #endregion

        #region Get Product(s) Methods
        /// <summary>
        /// A federal package folder is tried first. A three-letter-plus-B segment that is not a
        /// known source name gives None and skips the State check.
        /// </summary>
        public static BelritecProduct GetProductFromPath(this string filePath)
        {
            if (filePath == null) return BelritecProduct.None;
            var passedIn = filePath.ToUpperInvariant();
            
            // Possible Package format - xxxB
            var result = Regex.Match(passedIn, @"(^|[\\/]{1})(\w{3}B)($|[\\/]{1})");
            if (result.Success)
            {
                // Does it have enough information
                return result.Groups[2].Value.ToBelritecPackage() != BelritecPackage.None ? BelritecProduct.Federal : BelritecProduct.None;
            }
            
            // Possible State format - STATE/xx
            result = Regex.Match(passedIn, @"(^|[\\/]{1})STATE[\\/]{1}(\w{2})($|[\\/]{1})");
            // The two characters after a STATE segment are passed to ToBelritecProduct, e.g.
            // "...\STATE\GA\..." gives "GA".
            if (result.Success) return result.Groups[2].Value.ToBelritecProduct();
            
         // None of the patterns were matched
            return BelritecProduct.None;
        }
        #endregion

        #region Get Package(s) Methods(s)

        /// <summary>
        /// The checks run in order and the first hit wins. A xxxB segment anywhere in the path
        /// takes priority over the file name, so "PERB\LinkBack\1040.I.MDF" resolves from PERB.
        /// </summary>
        public static BelritecPackage GetPackageFromPath(this string filePath)
        {
            if (string.IsNullOrEmpty(filePath)) return BelritecPackage.None;
            var passedIn = filePath.ToUpperInvariant();
            // one of four location formats supported - /xxxB/, .xxx.mdf, /SCREENS/ or /HELP/. 
            // Using ToUpper instead of RegEx ignore case to improve performance
            // First location format - /XXXB/
            var result = Regex.Match(passedIn, @"(^|[\\/]{1,})(\w{3}B)($|[\\/]{1,})");
            if (result.Success) return result.Groups[2].Value.ToBelritecPackage();
            if (Regex.IsMatch(passedIn, @"^.*\.MDF\d*")) return passedIn.GetPackageFromMdfPath();
            // Second location format - SCREENS/xxx_xxx.xml
            if (Regex.IsMatch(passedIn, @"^.*[\\/]{1}SCREENS[\\/]{1}.*\.XML")) return passedIn.GetPackageFromScreenPath();
            // Third location format - /HELP/
            if (Regex.IsMatch(passedIn, @"^.*[\\/]{1}HELP[\\/]{1}.*")) return passedIn.GetPackageFromHelpPath();
            // None of the location options were matched
            return BelritecPackage.None;
        }

        /// <summary>
        /// The package letter sits before the MDF extension. For "1040.I.MDF" the name without
        /// extension is "1040.I", whose extension ".I" becomes "I" (Individual). Extensions longer
        /// than one letter give None. Exceptions from invalid path characters also give None.
        /// </summary>
        public static BelritecPackage GetPackageFromMdfPath(this string filePath)
        {
            if (string.IsNullOrEmpty(filePath)) return BelritecPackage.None;
            try
            {
                var mdfName = Path.GetFileNameWithoutExtension(filePath);
                if (!Path.HasExtension(mdfName)) return BelritecPackage.None;
                var packageName = Path.GetExtension(mdfName);
                return packageName.Length > 2 ? BelritecPackage.None : packageName.Substring(1).ToUpperInvariant().ToBelritecPackage();
            }
            catch
            {
                return BelritecPackage.None;
            }
        }

        /// <summary>
        /// Tries a xxxB folder directly above SCREENS first, then a state-style "123_PER.xml" name.
        /// Either way the three-letter capture is resolved as a ShortName.
        /// </summary>
        public static BelritecPackage GetPackageFromScreenPath(this string filePath)
        {
            if (string.IsNullOrEmpty(filePath)) return BelritecPackage.None;
            var passedIn = filePath.ToUpperInvariant();
            var packageAbbrev = "";
            // Possible pattern - /XXXB/Screens
            var result = Regex.Match(passedIn, @"^.*[\\/]{1}(\w{3})B[\\/]{1}SCREENS");
            // Possible pattern - 000_XXX.xml
            if (!result.Success) result = Regex.Match(passedIn, @"^.*[\\/]{1}\d{1,3}_(\w{3})\.XML");
            if (result.Success) packageAbbrev = result.Groups[1].Value;
            return packageAbbrev.ToBelritecPackage();
        }

        /// <summary>
        /// The fallback takes a three-letter extension at the end of the path, as in state help
        /// files such as "005.PER".
        /// </summary>
        public static BelritecPackage GetPackageFromHelpPath(this string filePath)
        {
            if (string.IsNullOrEmpty(filePath)) return BelritecPackage.None;
            var passedIn = filePath.ToUpperInvariant();
            var packageAbbrev = "";
            // Possible patterns - /XXXB/Help, .xxx
            var result = Regex.Match(passedIn, @"^.*[\\/]{1}(\w{3})B[\\/]{1}HELP");
            // Possibly pattern - .xxx
            if (!result.Success) result = Regex.Match(passedIn, @"^.*\.(\w{3})$");
            if (result.Success) packageAbbrev = result.Groups[1].Value;
            return packageAbbrev.ToBelritecPackage();
        }
        #endregion

        #region Get LD Path Information
        /// <summary>
        /// Maps "...\PGEF\1040.PGF" to "...\LD\1040.LDF", or to "1040.LDF2" when duplex is set. All
        /// Replace calls act on the upper-cased path, so the result is upper case. If the specific
        /// file is missing and the name contains STM, a shared STM file is used instead, and that
        /// one is not checked for existence.
        /// </summary>
        public static string GetLdPathFromPgPath(this string pgFilePath, bool isDuplex = false)
        {
            if (string.IsNullOrEmpty(pgFilePath)) return "";
            
            // Does it look like a PG path? Using ToUpper instead of RegEx ignore case to improve performance
            var passedIn = pgFilePath.ToUpperInvariant();
            // Test for pgef to short circuit
            if (!Regex.Match(passedIn, @".*[\\/]{1}PGEF[\\/]{1}.*PG.*").Success) return "";
            
            try
            {
                // Test for pg and include '.'
                var ldFileName = Path.GetFileNameWithoutExtension(passedIn);
                // Test for pgf and change to ld
                var ldExtension = Path.GetExtension(passedIn).Replace("PG", "LD");
                if (isDuplex) ldExtension += "2";
                // Replaces every "PGEF" in the directory, not only the last segment.
                var ldDirName = Path.GetDirectoryName(passedIn)?.Replace("PGEF", "LD") ?? "";
                var ldPath = Path.Combine(ldDirName, ldFileName + ldExtension);
                if (!File.Exists(ldPath) && ldFileName.Contains("STM"))
                {
                    // Try generic STM name
                    ldPath = Path.Combine(ldDirName, "STM" + ldExtension);
                }
                return ldPath;
            }
            catch
            {
                // Not a valid file path or not a pgf file
                return "";
            }
        }

        /// <summary>
        /// Maps "...\DRKPG\1040.DRKPG" to "...\LD\1040.LD", with the same duplex and STM fallback
        /// rules as GetLdPathFromPgPath.
        /// </summary>
        public static string GetLdPathFromZaldetecPgPath(this string zaldetecPgFilePath, bool isDuplex = false)
        {
            if (string.IsNullOrEmpty(zaldetecPgFilePath)) return "";
            
            // Does it look like a DRKPG path? Using ToUpper instead of RegEx ignore case to improve performance
            var newPath = zaldetecPgFilePath.ToUpperInvariant();
            // Test for drkpgef to short circuit
            if (!Regex.Match(newPath, @".*[\\/]{1}DRKPG[\\/]{1}.*DRKPG.*").Success) return "";
            
            try
            {
                // Test for drkpg and include '.'
                var ldFileName = Path.GetFileNameWithoutExtension(newPath);
                // Test for drkpgf and change to ld
                var ldExtension = Path.GetExtension(newPath).Replace("DRKPG", "LD");
                if(isDuplex) ldExtension += "2";
                var ldDirName = Path.GetDirectoryName(newPath)?.Replace("DRKPG", "LD") ?? "";
                var ldPath = Path.Combine(ldDirName, ldFileName + ldExtension);
                if (!File.Exists(ldPath) && ldFileName.Contains("STM"))
                {
                    // Try generic STM name
                    ldPath = Path.Combine(ldDirName, "STM" + ldExtension);
                }
                return ldPath;
            }
            catch
            {
                // Not a valid file path or not a drkpg file
                return "";
            }
        }
        #endregion

        #region Get PG Path Information

        public static string GetSourceDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            // A null drive or year becomes empty, so the result can be relative. Path.Combine
            // drops empty parts.
            return Path.Combine(drive ?? "", sourceYY ?? "", GetProductPackageForPath(product, package));
        }

        public static string GetPgDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            return Path.Combine(GetSourceDirectoryPath(drive, sourceYY, product, package), "PGEF");
        }

        /// <summary>
        /// Normalizes formName to a .PG name. ".LD" becomes ".PG", and a link-back name
        /// "1040.I.MDF" becomes "1040.PG". A name with no PG extension gets ".PG" appended. A
        /// rewritten name comes back upper-cased, while an appended name keeps its original case.
        /// An empty formName returns the PGEF directory.
        /// </summary>
        public static string GetPgFilePath(string sourceYY, BelritecProduct product, BelritecPackage package, string formName, string drive = null)
        {
            var tmpFormName = "";
            if (!string.IsNullOrEmpty(formName))
            {
                tmpFormName = formName;
                // Using ToUpper instead of RegEx ignore case to improve performance
                var upperForm = formName.ToUpperInvariant();
                // Ok, there is a chance that the extension already exists. ToUpper instead of ignore case for performance
                if (upperForm.Contains(".LD"))
                {
                    tmpFormName = upperForm.Replace(".LD", ".PG");
                }
                else if (Regex.IsMatch(upperForm, @"^.*\.[A-Z]{1}\.MDF\d*"))
                {
                    tmpFormName = Regex.Replace(upperForm, @"\.[A-Z]{1}\.MDF", ".PG");
                }
                else if (!upperForm.Contains(".PG"))
                {
                    tmpFormName = tmpFormName + ".PG";
                }
            }
            return Path.Combine(GetPgDirectoryPath(drive ?? DefaultDrive, sourceYY, product, package), tmpFormName);
        }
        #endregion

        #region Get Screens Path Information
        public static string GetScreenDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            return Path.Combine(drive ?? "", sourceYY ?? "", GetProductPackageForPath(product, package), "Screens");
        }

        public static string GetScreenFilePath(string sourceYY, BelritecProduct product, BelritecPackage package, int screenNumber, string drive = null)
        {
            var basePath = GetScreenDirectoryPath(drive ?? DefaultDrive, sourceYY, product, package);
            // Outside 1 to 999 the screens directory itself is returned, not a file path.
            if (screenNumber < 1 || screenNumber > 999) return basePath;
            return product == BelritecProduct.Federal
                ? Path.Combine(basePath, $"{screenNumber}.xml")
                : Path.Combine(basePath, GetScreenFileName(product, package, screenNumber));
        }
        #endregion

        #region Get Linkback Path Information
        public static string GetLinkbackDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            return Path.Combine(drive ?? "", sourceYY ?? "", GetProductPackageForPath(product, package), "LinkBack");
        }

        /// <summary>
        /// A ".LD" or ".PG" extension is replaced with ".&lt;char&gt;.MDF", and a name with neither
        /// has it appended, e.g. "1040" for Individual gives "1040.I.MDF". A package without a
        /// character name gives "1040..MDF".
        /// </summary>
        public static string GetLinkbackFilePath(string sourceYY, BelritecProduct product, BelritecPackage package, string formName, string drive = null)
        {
            var tmpFormName = "";
            if (!string.IsNullOrEmpty(formName))
            {
                tmpFormName = formName;
                // Using ToUpper instead of RegEx ignore case to improve performance
                var upperForm = formName.ToUpperInvariant();
                // Ok, there is a chance that the extension already exists. ToUpper instead of ignore case for performance
                if (upperForm.Contains(".LD"))
                {
                    tmpFormName = upperForm.Replace(".LD", $".{package.GetPackageInfo().CharacterName}.MDF");
                }
                else if (upperForm.Contains(".PG"))
                {
                    tmpFormName = upperForm.Replace(".PG", $".{package.GetPackageInfo().CharacterName}.MDF");
                } 
                else if (!upperForm.Contains(".MDF"))
                {
                    tmpFormName = tmpFormName + $".{package.GetPackageInfo().CharacterName}.MDF";
                }
            }
            return Path.Combine(GetLinkbackDirectoryPath(drive ?? DefaultDrive, sourceYY, product, package), tmpFormName);
        }
        #endregion

        #region Get BelritecPapyrus Path Information
        public static string GetZaldetecPgDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            return Path.Combine(drive ?? "", sourceYY ?? "", GetProductPackageForPath(product, package), "ZaldetecPg");
        }

        public static string GetZaldetecPgFilePath(string sourceYY, BelritecProduct product, BelritecPackage package, string formName, string drive = null)
        {
            var tmpFormName = "";
            if (!string.IsNullOrEmpty(formName))
            {
                tmpFormName = formName;
                // Using ToUpper instead of RegEx ignore case to improve performance
                var upperForm = formName.ToUpperInvariant();
                // Ok, there is a chance that the extension already exists. ToUpper instead of ignore case for performance
                if (upperForm.Contains(".LD"))
                {
                    // The check runs on the upper-cased name, but the replacement is written
                    // mixed-case as ".ZaldetecPg". Input that already contains ".DRKPG" also contains
                    // ".PG", so it is rewritten here instead of being kept.
                    tmpFormName = upperForm.Replace(".LD", ".ZaldetecPg");
                }
                else if (upperForm.Contains(".PG"))
                {
                    tmpFormName = upperForm.Replace(".PG", ".ZaldetecPg");
                }
                else if (!upperForm.Contains(".DRKPG"))
                {
                    tmpFormName = tmpFormName + ".ZaldetecPg";
                }
            }
            return Path.Combine(GetZaldetecPgDirectoryPath(drive ?? DefaultDrive, sourceYY, product, package), tmpFormName);
        }

        public static string GetZaldetecPgPathFromPgPath(this string pgFilePath)
        {
            if (string.IsNullOrEmpty(pgFilePath)) return "";
            
            // Does it look like a PG path? Using ToUpper instead of RegEx ignore case to improve performance
            var passedIn = pgFilePath.ToUpperInvariant();
            // Test for pgef to short circuit
            if (!Regex.Match(passedIn, @".*[\\/]{1}PGEF[\\/]{1}.*PG.*").Success) return "";
            
            try
            {
                // Test for pg and include '.'
                var zaldetecPgFileName = Path.GetFileNameWithoutExtension(passedIn);
                // Test for pgf and change to drkpg
                var zaldetecPgExtension = Path.GetExtension(passedIn).Replace("PG", "ZaldetecPg");
                var zaldetecPgDirName = Path.GetDirectoryName(passedIn)?.Replace("PGEF", "DRKPG") ?? "";
                var zaldetecPgPath = Path.Combine(zaldetecPgDirName, zaldetecPgFileName + zaldetecPgExtension);
                if (!File.Exists(zaldetecPgPath) && zaldetecPgFileName.Contains("STM"))
                {
                    // Try generic STM name
                    zaldetecPgPath = Path.Combine(zaldetecPgDirName, "STM" + zaldetecPgExtension);
                }
                return zaldetecPgPath;
            }
            catch
            {
                // Not a valid file path or not a pgf file
                return "";
            }
        }
        #endregion

        #region Get Info Path Information

        public static string GetInfoDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            return Path.Combine(drive ?? "", sourceYY ?? "", GetProductPackageForPath(product, package), "INFO");
        }

        /// <summary>
        /// State products prefix the state short name, e.g. "GAMENU.PER". This relies on every
        /// state value sorting above Federal in BelritecProduct.
        /// </summary>
        public static string GetMenuFilePath(string sourceYY, BelritecProduct product, BelritecPackage package, string drive = null)
        {
            var menuName = $"MENU.{package.GetPackageInfo().ShortName}";
            if(product > BelritecProduct.Federal) menuName = $"{product.GetProductInfo().ShortName}{menuName}";
            return Path.Combine(GetInfoDirectoryPath(drive ?? DefaultDrive, sourceYY, product, package), menuName);
        }
        #endregion

        #region Get Help Path Information

        public static string GetHelpDirectoryPath(string drive, string sourceYY, BelritecProduct product, BelritecPackage package)
        {
            return Path.Combine(drive ?? "", sourceYY ?? "", GetProductPackageForPath(product, package), "HELP");
        }

        public static string GetHelpFilePath(string sourceYY, BelritecProduct product, BelritecPackage package, int screenNumber, string drive = null)
        {
            var basePath = GetHelpDirectoryPath(drive ?? DefaultDrive, sourceYY, product, package);
            return screenNumber < 1 || screenNumber > 999 ? basePath : Path.Combine(basePath, GetHelpFileName(product, package, screenNumber));
        }

        /// <summary>
        /// Builds a help path as a sibling of SCREENS under the same parent. Product, package and a
        /// screen number of 1 to 999 must all resolve, or the result is empty.
        /// </summary>
        public static string GetHelpPathFromScreenPath(this string screenFilePath)
        {
            if (string.IsNullOrEmpty(screenFilePath)) return "";
            var result = Regex.Match(screenFilePath, @"(.*[\\/]{1})SCREENS[\\/]{1}.*XML", RegexOptions.IgnoreCase);
            if (!result.Success) return "";
            var product = screenFilePath.GetProductFromPath();
            var package = screenFilePath.GetPackageFromScreenPath();
            if (product == BelritecProduct.None || package == BelritecPackage.None) return "";
            var screenNumber = screenFilePath.GetScreenNumberFromPath();
            // For a state product the help name is padded to three digits with the short name as
            // extension, e.g. screen 5 of PER gives "005.PER". A federal screen 5 gives "005".
            return screenNumber != 0 ? Path.Combine(result.Groups[1].Value, "HELP", GetHelpFileName(product, package, screenNumber)) : "";
        }

        public static string GetScreenPathFromHelpPath(this string helpFilePath)
        {
            if (string.IsNullOrEmpty(helpFilePath)) return "";
            var result = Regex.Match(helpFilePath, @"(.*[\\/]{1})HELP[\\/]{1}.*", RegexOptions.IgnoreCase);
            if (!result.Success) return "";
            try
            {
                var product = helpFilePath.GetProductFromPath();
                var package = helpFilePath.GetPackageFromHelpPath();
                if (product == BelritecProduct.None || package == BelritecPackage.None) return "";
                var helpNum = Path.GetFileNameWithoutExtension(helpFilePath);
                // Only a purely numeric help name works, so "005" gives screen 5 and "005.PER"
                // without its extension also works.
                if (int.TryParse(helpNum, out int screenNum))
                {
                    return Path.Combine(result.Groups[1].Value, "SCREENS", GetScreenFileName(product, package, screenNum));
                }
            }
            catch
            {
                // ignored
            }
            return "";
        }

        /// <summary>
        /// Accepts "12.xml" or "12_PER.xml" with 1 to 3 digits. Anything else, or an invalid path,
        /// gives 0.
        /// </summary>
        public static int GetScreenNumberFromPath(this string screenFilePath)
        {
            if (string.IsNullOrEmpty(screenFilePath)) return 0;
            string fileName;
            try {
                fileName = Path.GetFileName(screenFilePath);
            } catch (System.Exception) {
                return 0;
            }
            var result = Regex.Match(fileName, @"^(\d{1,3})\.xml", RegexOptions.IgnoreCase);
            if (!result.Success) result = Regex.Match(fileName, @"^(\d{1,3})_\w{3}\.xml", RegexOptions.IgnoreCase);
            if (!result.Success) return 0;
            int.TryParse(result.Groups[1].Value, out int num);
            return num;
        }

        #endregion

        /// <summary>
        /// Takes a bare folder name, not a full path. A null value throws.
        /// </summary>
        public static bool IsProductionStateDirectory(this string dir)
        {
            var subDir = dir.ToUpperInvariant();
            if ("INCLUDES".Equals(subDir)) return false;
            if ("TRAINING".Equals(subDir)) return false;
            if ("TRAINING TEMPLATES".Equals(subDir)) return false;
            return true;
        }

        #region Private Method(s)

        /// <summary>
        /// Gives "PERB"-style folders for federal packages and "State\&lt;short&gt;" for states.
        /// None or All for either the product or the federal package gives an empty segment.
        /// </summary>
        private static string GetProductPackageForPath(BelritecProduct product, BelritecPackage package)
        {
            if (product == BelritecProduct.None || product == BelritecProduct.All) return "";
            return product == BelritecProduct.Federal
                ? package == BelritecPackage.None || package == BelritecPackage.All ? "" : package.GetPackageInfo().SourceName
                : Path.Combine("State", product.GetProductInfo().ShortName);
        }

        private static string GetScreenFileName(BelritecProduct product, BelritecPackage package, int screenNumber)
        {
            return product == BelritecProduct.Federal
                ? $"{screenNumber}.xml"
                : $"{screenNumber}_{package.GetPackageInfo().ShortName}.xml";
        }

        private static string GetHelpFileName(BelritecProduct product, BelritecPackage package, int screenNumber)
        {
            return product == BelritecProduct.Federal
                ? $"{screenNumber:D3}"
                : $"{screenNumber:D3}.{package.GetPackageInfo().ShortName}";
        }
        #endregion
    }
}

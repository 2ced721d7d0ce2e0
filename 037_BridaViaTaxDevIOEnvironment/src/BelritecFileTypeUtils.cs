using BridaVia.TaxDev.IO.Environment;

namespace BridaVia.TaxDev.IO.Environment
{
    public static class BelritecFileTypeUtils
    {
        /// <summary>
        /// Returns None for a null or empty path, a directory or a missing file, so the file must
        /// exist on disk to be classified. Matching runs on an upper-cased copy, so extensions and
        /// folder names match in any case, with '/' read as '\' so folder names match on either
        /// kind of path.
        /// </summary>
        public static BelritecFileType ToBelritecFileType(this string filePath)
        {
            if (string.IsNullOrEmpty(filePath)) return BelritecFileType.None;
            if (System.IO.Directory.Exists(filePath)) return BelritecFileType.None;
            if (!System.IO.File.Exists(filePath)) return BelritecFileType.None;
            
            var upperPath = filePath.ToUpper();
            var fileName = System.IO.Path.GetFileName(upperPath);
            upperPath = upperPath.Replace('/', '\\');
            var extIndex = fileName.LastIndexOf('.');
            if (extIndex == -1)
            {
                // No extension
                if (upperPath.Contains(@"\HELP") || upperPath.Contains(@"\SHELP")) return BelritecFileType.Help;
                return BelritecFileType.Other;
            }
            
            var extension = fileName.Substring(extIndex);
            switch (extension)
            {
                case ".BAS":
                    return BelritecFileType.Bas;
                case ".INC":
                    return BelritecFileType.Inc;
                case ".EFX":
                    return BelritecFileType.Efx;
                case ".XSD":
                    return BelritecFileType.Xsd;
                case ".XML":
                    if (upperPath.Contains(@"\SCREENS")) return BelritecFileType.Screen;
                    // Fall through so we can check if it is >>INFO<< below
                    break;
                default:
                    // Uses Contains rather than equality so numbered or suffixed extensions still
                    // match, e.g. ".PGF" gives Pg and ".MDF2" gives LinkBack. Order matters:
                    // ".DRKPG" contains ".PG", so it is caught by the Pg check first.
                    if (extension.Contains(".PG")) return BelritecFileType.Pg;
                    if (extension.Contains(".LD")) return BelritecFileType.Ld;
                    if (extension.Contains(".DRKPG")) return BelritecFileType.ZaldetecPg;
                    if (extension.Contains(".MDF")) return BelritecFileType.LinkBack;
                    if (extension.Contains(".UP")) return BelritecFileType.Up;
                    if (upperPath.Contains(@"\INFO")) return BelritecFileType.Info;
                    return BelritecFileType.Other;
            }
            // Reached only for ".XML" files outside a SCREENS folder.
            if (upperPath.Contains(@"\INFO")) return BelritecFileType.Info;
            return BelritecFileType.Xml;
        }
    }
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace BackupRestore
{
    /// <summary>
    /// What a backup holds and where it goes. The backup engine writes it into the archive as
    /// Manifest.xml; the restore side reads it back. The file paths (ZipFilePath) and the merge
    /// lists are filled in at run time and are not part of the manifest's meaning.
    /// </summary>
    [XmlInclude(typeof(RestoreSpecification))]
    [XmlInclude(typeof(MergedSpecification))]
    public class BackupSpecification
    {
        /// <summary>
        /// Whether the DDM archive cabinet (the "Clients" folder of the archive) is part of the
        /// backup. The restore drivers name the "not included" value NOT_INCLUDED and NO_DDM.
        /// </summary>
        public enum DDMIncludeMode
        {
            DontInclude = 0,
            IncludeAll = 1,

            NOT_INCLUDED = DontInclude,
            NO_DDM = DontInclude
        }

        public DateTime BackupDateTime { get; set; }
        public string BackupDescription { get; set; }
        public string TaxSoftwareUserName { get; set; }
        public string BackupFileSize { get; set; }

        [XmlIgnore]
        public string ZipFilePath { get; set; }
        public string SFPZipFileName { get; set; }
        public string BackupFSDestination { get; set; }
        public bool SendBackupToSFP { get; set; }

        public bool DoFullBackup { get; set; }
        public bool IsDeltaBackup { get; set; }
        public string PreviousBackupFilePath { get; set; }
        public string PreviousBackupFileName { get; set; }
        public bool PreviousBackupSentToSFP { get; set; }

        public DDMIncludeMode IncludeDDM { get; set; }

        public List<BackupReturn> BackupReturns { get; set; } = new List<BackupReturn>();
        public List<SetupFile> BackupSetupFiles { get; set; } = new List<SetupFile>();
        public List<SystemFile> BackupSystemFiles { get; set; } = new List<SystemFile>();
        public List<CustomBackupEntry> BackupCustomFiles { get; set; } = new List<CustomBackupEntry>();
        public List<CustomBackupEntry> BackupCustomFolders { get; set; } = new List<CustomBackupEntry>();

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(BackupSpecification));

        public static BackupSpecification Deserialize(string manifestPath)
        {
            using (StreamReader sr = new StreamReader(manifestPath))
            {
                return Serializer.Deserialize(sr) as BackupSpecification;
            }
        }

        public static void Serialize(BackupSpecification specification, string manifestPath)
        {
            using (StreamWriter sw = new StreamWriter(manifestPath))
            {
                Serializer.Serialize(sw, specification);
            }
        }

        /// <summary>
        /// Reads the manifest of a backup archive: Manifest.xml is unpacked into a scratch folder,
        /// read, and the folder removed. Returns null when the archive holds no manifest.
        /// </summary>
        public static BackupSpecification ExtractAndDeserialize(string zipFilePath)
        {
            string extractTo = Path.Combine(Path.GetTempPath(), "BelritecManifest_" + Guid.NewGuid().ToString("N"));
            try
            {
                SevenZipOperations.ExtractItems(false, false, zipFilePath, "Manifest.xml", extractTo, SevenZipOperations.OverwriteMode.OVERWRITE, false);
                string manifestPath = Path.Combine(extractTo, "Manifest.xml");
                return File.Exists(manifestPath) ? Deserialize(manifestPath) : null;
            }
            finally
            {
                if (Directory.Exists(extractTo))
                    Directory.Delete(extractTo, true);
            }
        }
    }
}

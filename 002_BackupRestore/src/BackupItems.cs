using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace BackupRestore
{
    /// <summary>
    /// The kinds of tax return. Each value is the form id the demographics reader (PBOps.ReadDemo)
    /// puts last in its answer; the second set of names are the ones the selection pages use.
    /// </summary>
    public enum ReturnType
    {
        RETURN_TYPE_1040 = 1040,
        RETURN_TYPE_1120 = 1120,
        RETURN_TYPE_1120S = 1121,
        RETURN_TYPE_1065 = 1065,
        RETURN_TYPE_1041 = 1041,
        RETURN_TYPE_990 = 990,
        RETURN_TYPE_706 = 706,

        Individual = RETURN_TYPE_1040,
        Corporation = RETURN_TYPE_1120,
        SCorporation = RETURN_TYPE_1120S,
        Partnership = RETURN_TYPE_1065,
        Fiduciary = RETURN_TYPE_1041,
        ExemptOrganization = RETURN_TYPE_990,
        Estate = RETURN_TYPE_706
    }

    /// <summary>
    /// The setup items of the CF, PR and PER folders. FederalPricing, StatePricing and
    /// PaymentCommision (letters and bills) are the names the setup page uses.
    /// </summary>
    public enum SetupFileType
    {
        APP_CONFIG,
        FIRM,
        PREPARERS,
        SECURITY,
        BACKUP_CONFIG,
        REPORT_FILTERS,
        EF_REPORT_FILTERS,
        SCHEDULER_FILTERS,
        CUSTOM_REPORTS,
        CUSTOM_BILL_PARAGRAPH,
        LETTER_ADJUSTMENTS,
        MACRO,
        UPDATE_OPTIONS,
        ERROR_LOG,
        DDM_SETUP,
        DDM_FOLDERS,
        INDIVIDUAL_SCREEN_SETUP,
        COMMUNICATION_EDITOR,
        FEDERAL_PRICING,
        STATE_PRICING,
        OTHER_SETUP_ITEM,

        FederalPricing = FEDERAL_PRICING,
        StatePricing = STATE_PRICING,
        PaymentCommision = COMMUNICATION_EDITOR
    }

    /// <summary>
    /// The system items of the DBF and SCHEDULE folders. SSIS_PACKAGE is the name the system page
    /// uses for the scheduler batch update report.
    /// </summary>
    public enum SystemFileType
    {
        CLIENT_STATUS_MANAGER,
        CLIENT_NAME,
        EIN,
        EF,
        SCHEDULER,
        SCHEDULER_BATCH_UPDATE_REPORT,
        OTHER_DBF_DIRECTORY,
        OTHER_DBF_FILE,

        SSIS_PACKAGE = SCHEDULER_BATCH_UPDATE_REPORT
    }

    /// <summary>
    /// Base of every item a backup can hold: the newest write time among its files.
    /// </summary>
    public class ModifiedDateObject
    {
        public DateTime LastModifiedDate { get; set; }
    }

    /// <summary>
    /// One file or folder (folders end with a backslash) and its write time.
    /// </summary>
    public class SimpleFileEntry
    {
        public string Source { get; set; }
        public DateTime LastModifiedAt { get; set; }
    }

    /// <summary>
    /// A tax return folder, DATA\&lt;Folder&gt;\&lt;HashedId&gt;. ParentSpecifications lists the
    /// backups that hold it when several backups are merged; it is not written to the manifest.
    /// </summary>
    public class BackupReturn : ModifiedDateObject
    {
        public string Id { get; set; }
        public string HashedId { get; set; }
        public int Folder { get; set; }
        public string EntityName { get; set; }
        public ReturnType Type { get; set; }
        public List<SimpleFileEntry> ReturnFolderContent { get; set; } = new List<SimpleFileEntry>();

        [XmlIgnore]
        public List<BackupSpecification> ParentSpecifications { get; set; } = new List<BackupSpecification>();
    }

    /// <summary>
    /// A setup item; SourceFileNames are relative to the CF (or PR) folder, "name\*" for a folder.
    /// </summary>
    public class SetupFile : ModifiedDateObject
    {
        public SetupFileType Type { get; set; }
        public ReturnType? ReturnType { get; set; }
        public string State { get; set; }

        /// <summary>The item's own description, else its type's (the lists set none for the single-file types).</summary>
        public string Description
        {
            get { string typeDescription; return description ?? (EnumToStringMapper.SetupFileTypeToDescription.TryGetValue(Type, out typeDescription) ? typeDescription : null); }
            set { description = value; }
        }
        private string description;
        public int RecordNumber { get; set; }
        public List<string> SourceFileNames { get; set; } = new List<string>();
        public List<SimpleFileEntry> SubFiles { get; set; } = new List<SimpleFileEntry>();

        [XmlIgnore]
        public List<BackupSpecification> ParentSpecifications { get; set; } = new List<BackupSpecification>();
    }

    /// <summary>
    /// A system item; SourceFileNames are relative to the DBF (or SCHEDULE) folder.
    /// </summary>
    public class SystemFile : ModifiedDateObject
    {
        public SystemFileType Type { get; set; }

        /// <summary>The item's own description, else its type's.</summary>
        public string Description
        {
            get { string typeDescription; return description ?? (EnumToStringMapper.SystemFileTypeToDescription.TryGetValue(Type, out typeDescription) ? typeDescription : null); }
            set { description = value; }
        }
        private string description;
        public List<string> SourceFileNames { get; set; } = new List<string>();
        public List<SimpleFileEntry> SubFiles { get; set; } = new List<SimpleFileEntry>();

        [XmlIgnore]
        public List<BackupSpecification> ParentSpecifications { get; set; } = new List<BackupSpecification>();
    }

    /// <summary>
    /// A file or folder the user added. NewName is the name it is stored under in the archive when
    /// its own name is taken; RestoreToPath is where a restore puts it instead of its source folder.
    /// </summary>
    public class CustomBackupEntry
    {
        public string Source { get; set; }
        public string Description { get; set; }
        public string OriginalName { get; set; }
        public string NewName { get; set; }
        public string RestoreToPath { get; set; }

        [XmlIgnore]
        public List<BackupSpecification> ParentSpecifications { get; set; } = new List<BackupSpecification>();
    }
}

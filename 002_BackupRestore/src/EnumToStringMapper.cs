/*
 * Maps each return type, setup file type and system file type to fixed display text, category
 * names and on-disk file names, held in static dictionaries. The static constructor fills every
 * table once, before the first use of any member, and the tables live for the rest of the process.
 * Some names take the tax-year suffix from CommonProperties.LastTwoOfTaxYear as it stands at that
 * moment. Not every table covers the same enum values, so reading a missing key with the indexer
 * throws KeyNotFoundException, while TryGetValue returns false instead.
 */
using System.Collections.Generic;

namespace BackupRestore
{
    /// <summary>
    /// Has no instance state: every table is a static property with a private setter, so only this
    /// class can replace a whole table. Any caller can still change a table's contents, and every
    /// other caller then sees that change.
    /// </summary>
    public static class EnumToStringMapper
    {
        /// <summary>
        /// Both return-type tables have the same seven keys, so a key found in one is also found in
        /// the other.
        /// </summary>
        public static Dictionary<ReturnType, string> ReturnTypeToShortDescription  { get; private set; }
        public static Dictionary<ReturnType, string> ReturnTypeToDescription { get; private set; }

        /// <summary>
        /// The three setup-file tables have different key sets, so a key found in one is not always
        /// found in the others.
        /// </summary>
        public static Dictionary<SetupFileType, string> SetupFileTypeToDescription { get; private set; }
        public static Dictionary<SetupFileType, string> SetupFileTypeToTypeName { get; private set; }
        public static Dictionary<SetupFileType, string> SetupFileTypeToFileName { get; private set; }

        public static Dictionary<SystemFileType, string> SystemFileTypeToDescription { get; private set; }
        public static Dictionary<SystemFileType, string> SystemFileTypeToTypeName { get; private set; }
        /// <summary>
        /// Each system file type maps to a list, because one logical item can span a data file and
        /// one or more index files.
        /// </summary>
        public static Dictionary<SystemFileType, List<string>> SystemFileTypeToFileName { get; private set; }
        /// <summary>
        /// The runtime runs this once per process, before the first access to any property. An
        /// exception thrown here, for example by CommonProperties, would leave the type unusable.
        /// </summary>
        static EnumToStringMapper()
        {
            // Short descriptions are the bare form numbers, for example RETURN_TYPE_1120S gives
            // "1120S".
            ReturnTypeToShortDescription = new Dictionary<ReturnType, string>
            {
            {ReturnType.RETURN_TYPE_1040, "1040" },
            {ReturnType.RETURN_TYPE_1120, "1120" },
            {ReturnType.RETURN_TYPE_1120S, "1120S" },
            {ReturnType.RETURN_TYPE_1065, "1065" },
            {ReturnType.RETURN_TYPE_1041, "1041" },
            {ReturnType.RETURN_TYPE_990, "990" },
            {ReturnType.RETURN_TYPE_706, "706" },
            };

            // Gives a plain-word category for the same seven keys, for example RETURN_TYPE_1041
            // gives "Fiduciary".
            ReturnTypeToDescription = new Dictionary<ReturnType, string>
            {
            {ReturnType.RETURN_TYPE_1040, "Individual" },
            {ReturnType.RETURN_TYPE_1120, "Corporate" },
            {ReturnType.RETURN_TYPE_1120S, "Sub-Corporate" },
            {ReturnType.RETURN_TYPE_1065, "Partnership" },
            {ReturnType.RETURN_TYPE_1041, "Fiduciary" },
            {ReturnType.RETURN_TYPE_990, "Tax-Exempt" },
            {ReturnType.RETURN_TYPE_706, "Estate" },
            };

            // Has 17 entries. COMMUNICATION_EDITOR, FEDERAL_PRICING, STATE_PRICING and
            // OTHER_SETUP_ITEM have no description here.
            SetupFileTypeToDescription = new Dictionary<SetupFileType, string>
            {
                {SetupFileType.APP_CONFIG, "Application Configuration"},
                {SetupFileType.FIRM, "All Firms"},
                {SetupFileType.PREPARERS, "All preparers"},
                {SetupFileType.SECURITY, "Security Configuration"},
                {SetupFileType.BACKUP_CONFIG, "Automatic Backup Configuration"},
                {SetupFileType.REPORT_FILTERS, "Regular Report Filters"},
                {SetupFileType.EF_REPORT_FILTERS, "EF Report Filters"},
                {SetupFileType.SCHEDULER_FILTERS, "Scheduler Report Filters"},
                {SetupFileType.CUSTOM_REPORTS, "Custom Reports"},
                {SetupFileType.CUSTOM_BILL_PARAGRAPH, "Custom Bill Paragraph"},
                {SetupFileType.LETTER_ADJUSTMENTS, "Letter Printing Adjustments"},
                {SetupFileType.MACRO, "Custom Keyboard Macros"},
                {SetupFileType.UPDATE_OPTIONS, "Update Prior Year Data Options"},
                {SetupFileType.ERROR_LOG, "Application Error Log"},
                {SetupFileType.DDM_SETUP, "Document Manager Configuration"},
                {SetupFileType.DDM_FOLDERS, "Document Manager Default Folder Layout"},
                {SetupFileType.INDIVIDUAL_SCREEN_SETUP, "Federal Individual Data Entry Setup"},
            };

            // This is the only setup table with all 21 keys. Most map to "Setup", and only the
            // communication editor and the two pricing types get their own category.
            SetupFileTypeToTypeName = new Dictionary<SetupFileType, string>
            {
                {SetupFileType.APP_CONFIG, "Setup"},
                {SetupFileType.FIRM, "Setup"},
                {SetupFileType.PREPARERS, "Setup"},
                {SetupFileType.SECURITY, "Setup"},
                {SetupFileType.BACKUP_CONFIG, "Setup"},
                {SetupFileType.REPORT_FILTERS, "Setup"},
                {SetupFileType.EF_REPORT_FILTERS, "Setup"},
                {SetupFileType.SCHEDULER_FILTERS, "Setup"},
                {SetupFileType.CUSTOM_REPORTS, "Setup"},
                {SetupFileType.LETTER_ADJUSTMENTS, "Setup"},
                {SetupFileType.MACRO, "Setup"},
                {SetupFileType.UPDATE_OPTIONS, "Setup"},
                {SetupFileType.CUSTOM_BILL_PARAGRAPH, "Setup"},
                {SetupFileType.ERROR_LOG, "Setup"},
                {SetupFileType.DDM_SETUP, "Setup"},
                {SetupFileType.DDM_FOLDERS, "Setup"},
                {SetupFileType.INDIVIDUAL_SCREEN_SETUP, "Setup" },
                {SetupFileType.COMMUNICATION_EDITOR, "Letter or Bill"},
                {SetupFileType.FEDERAL_PRICING, "Federal Pricing"},
                {SetupFileType.STATE_PRICING, "State Pricing"},
                {SetupFileType.OTHER_SETUP_ITEM, "Setup"},

            };
        
            // Has the same 17 keys as the description table. The year suffix is joined in once, so
            // if LastTwoOfTaxYear yields 24, APP_CONFIG maps to "config.24" and UPDATE_OPTIONS to
            // "UPOPTS.24", and a later change to the year does not update these values.
            SetupFileTypeToFileName = new Dictionary<SetupFileType, string>
            {
                {SetupFileType.APP_CONFIG, "config." + CommonProperties.LastTwoOfTaxYear},
                {SetupFileType.FIRM, "TAXFIRM"},
                {SetupFileType.PREPARERS, "TAXPREP"},
                {SetupFileType.SECURITY, "GROUPSEC"},
                {SetupFileType.BACKUP_CONFIG, "BackupSettings.xml"},
                {SetupFileType.REPORT_FILTERS, "Filter"},
                {SetupFileType.EF_REPORT_FILTERS, "EFFilter"},
                {SetupFileType.SCHEDULER_FILTERS, "Filter.Sch"},
                {SetupFileType.CUSTOM_REPORTS, "Custom.Rpt"},
                {SetupFileType.LETTER_ADJUSTMENTS, "Letter.ini"},
                {SetupFileType.MACRO, "TAXMACRO"},
                {SetupFileType.UPDATE_OPTIONS, "UPOPTS." + CommonProperties.LastTwoOfTaxYear},
                {SetupFileType.CUSTOM_BILL_PARAGRAPH, "billpara.txt"},
                {SetupFileType.ERROR_LOG, "ERRORLOG.TXT"},
                {SetupFileType.DDM_SETUP, "DMSSetup.ini"},
                {SetupFileType.DDM_FOLDERS, "DDMFLDRS.cfg"}, // .cfg
                {SetupFileType.INDIVIDUAL_SCREEN_SETUP, "MENUEXFD.PER" }
            };

            // Has five entries. SCHEDULER, OTHER_DBF_DIRECTORY and OTHER_DBF_FILE have a type name
            // below but no description here.
            SystemFileTypeToDescription = new Dictionary<SystemFileType, string>
            {
                {SystemFileType.CLIENT_STATUS_MANAGER, "Client Status Manager (CSM) Database"},
                {SystemFileType.CLIENT_NAME, "Name Index" },
                {SystemFileType.EIN, "EIN Database"},
                {SystemFileType.EF, "E-Filing Related Databases" },
                {SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT, "Scheduler Batch Update Report"},
            };

            // Has all eight system keys and sorts each into either "Database" or "Scheduler".
            SystemFileTypeToTypeName = new Dictionary<SystemFileType, string>
            {
                {SystemFileType.CLIENT_STATUS_MANAGER, "Database"},
                {SystemFileType.CLIENT_NAME, "Database" },
                {SystemFileType.EIN, "Database"},
                {SystemFileType.EF, "Database" },
                {SystemFileType.SCHEDULER, "Scheduler"},
                {SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT, "Scheduler" },
                {SystemFileType.OTHER_DBF_DIRECTORY, "Database" },
                {SystemFileType.OTHER_DBF_FILE, "Database" }
            };

            // Has the same five keys as the description table. Each list holds one to three names,
            // for example EF gives EF_DB plus two index files. CLIENT_NAME's single name has the
            // year built in, so a suffix of 24 gives "NAME24.NDX".
            SystemFileTypeToFileName = new Dictionary<SystemFileType, List<string>>
            {
                {SystemFileType.CLIENT_STATUS_MANAGER, new List<string>{"CSM_DB", "CSM.NDX"} },
                {SystemFileType.CLIENT_NAME, new List<string>{"NAME" + CommonProperties.LastTwoOfTaxYear +".NDX"}},
                {SystemFileType.EIN, new List<string>{"EIN_DB", "EIN.NDX"}},
                {SystemFileType.EF, new List<string>{"EF_DB", "EFSSN.NDX", "EFNAM.NDX"}},
                {SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT, new List<string>{"SchBatch.html"}},
            };
        }
    }
}

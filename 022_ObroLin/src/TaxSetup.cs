using System;
using System.IO;
using System.Text;

namespace ObroLin
{
    /// <summary>
    /// Reads the tax program's setup file (CF\config.YY). The file is one fixed-width record; the
    /// fields read here sit at the offsets the other readers of the same file use:
    /// data path 0-255, account number 1226-1235, document manager flag 3846 ("1" = DDM),
    /// ERO password 4239-4253, shared drive letter 4410-4411.
    /// </summary>
    public class TaxSetup
    {
        public enum WhoCalled { SFT, eCLIENT, PRO_BACKUP }

        /// <summary>The document manager the tax program is set to use.</summary>
        public enum WhichDDM { Internal, DDM }

        /// <summary>The setup values held by the ERO setup screen.</summary>
        public class SetupInfo
        {
            public string AccountNumber { get; set; } = string.Empty;
            public string SharedDriveLetter { get; set; } = string.Empty;
            public string EROPW { get; set; } = string.Empty;
        }

        private const int DataPathAt = 0, DataPathLength = 256;
        private const int AccountAt = 1226, AccountLength = 10;
        private const int DocumentManagerAt = 3846;
        private const int EROPasswordAt = 4239, EROPasswordLength = 15;
        private const int SharedDriveAt = 4410, SharedDriveLength = 2;

        public TaxSetup(string configFile, string taxYear, string ftPath, WhoCalled caller)
        {
            ConfigFile = configFile;
            TaxYear = taxYear;
            FTPath = ftPath;
            Caller = caller;
        }

        public string ConfigFile { get; private set; }
        public string TaxYear { get; private set; }
        public string FTPath { get; private set; }
        public WhoCalled Caller { get; private set; }

        public SetupInfo oSU { get; private set; } = new SetupInfo();
        public string acctNum { get; private set; } = string.Empty;
        public string pdataPath { get; private set; } = string.Empty;
        public string DBFPath { get; private set; } = string.Empty;
        public WhichDDM SelectedDDM { get; private set; } = WhichDDM.Internal;

        /// <summary>
        /// Reads the setup file. A missing file throws FileNotFoundException and a file too short
        /// for the record throws ArgumentOutOfRangeException; the callers catch both. The selected
        /// document manager is read only when readDocumentManager is true.
        /// </summary>
        public void ReadTaxSetupFile(bool readDocumentManager)
        {
            string record = File.ReadAllText(ConfigFile, Encoding.GetEncoding("iso-8859-1"));
            string root = (Path.GetPathRoot(ConfigFile) ?? string.Empty).TrimEnd('\\', '/');

            string dataPath = record.Substring(DataPathAt, DataPathLength).Trim();
            if (dataPath.Contains("#"))
                dataPath = dataPath.TrimEnd('\\').TrimEnd('#');
            if (dataPath.StartsWith("\\"))
                dataPath = root + dataPath;
            pdataPath = dataPath;

            acctNum = record.Substring(AccountAt, AccountLength).Trim();
            oSU = new SetupInfo
            {
                AccountNumber = acctNum,
                EROPW = record.Substring(EROPasswordAt, EROPasswordLength).Trim(),
                SharedDriveLetter = record.Substring(SharedDriveAt, SharedDriveLength).Trim()
            };

            // The database folder is BELRITECyy\DBF on the shared drive, or on this drive when no
            // shared drive is set.
            string drive = oSU.SharedDriveLetter != string.Empty ? oSU.SharedDriveLetter : root;
            DBFPath = drive + @"\BELRITEC" + TaxYear.Substring(2, 2) + @"\DBF";

            if (readDocumentManager)
            {
                int flag;
                SelectedDDM = int.TryParse(record.Substring(DocumentManagerAt, 1), out flag) && flag != 0 ? WhichDDM.DDM : WhichDDM.Internal;
            }
        }
    }
}

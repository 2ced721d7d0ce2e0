/*
 * Holds process-wide static settings: the assembly's folder, captured once on first use of the
 * class, and fixed year values from which the timed backup task name is built.
 */
namespace BackupRestore
{
    public static class CommonProperties
    {
        static CommonProperties()
        {
            // The folder of this assembly.
            InitialWorkingDirectory = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
        }
        public static string SCodeFileKey = "CHANGEME";

        public static string InitialWorkingDirectory { get; set; }
        /// <summary>
        /// TaxYear and LastTwoOfTaxYear are separate literals, so changing one does not change the
        /// other or the task name.
        /// </summary>
        public static string TaxYear { get { return "2019"; } }
        public static string LastTwoOfTaxYear { get { return "19"; } }

        public static int YearDigit { get { return 8; } }
        public static string TimedBackupTaskName { get { return "Contoso" + LastTwoOfTaxYear + " Daily Automatic Backup"; } }
    }
}

// Stand-in for the tax program's report functions in NETTOPB.DLL (the real library and the tax
// program's return data can't be had here). The tax program's reports are kept as files in a data
// folder (NETTOPB_DATA, default "TaxData" beside the program): <folder>\<yy>\<id>.<report>, where
// yy is the tax year's last two digits and report is "1" to "5" (1 to 4: the prior-year summary
// parts, 5: the demographics export; tab-separated text as the tax program writes them).
using System;
using System.IO;
using System.Linq;

namespace NETTOPB
{
    public static class TaxProgram
    {
        /// <summary>The folder holding the tax program's reports.</summary>
        public static string DataFolder =>
            Environment.GetEnvironmentVariable("NETTOPB_DATA") is string folder && folder != ""
                ? folder
                : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TaxData");

        /// <summary>
        /// Writes report reportNumber of return id for tax year taxYear ("24") to a new file and puts
        /// its path, below the drive root (the caller adds the root), in outReportPath. Returns 1, or
        /// 0 when the return has no such report (outReportPath then stays as it was).
        /// </summary>
        public static int GetLanraFenReport(ref string id, ref string taxYear, ref string reportNumber, ref string outReportPath)
        {
            string source = Path.Combine(DataFolder, taxYear.Trim(), id.Trim() + "." + reportNumber.Trim());
            if (!File.Exists(source))
                return 0;
            string folder = Path.Combine(Path.GetTempPath(), "NETTOPB");
            Directory.CreateDirectory(folder);
            string report = Path.Combine(folder, Guid.NewGuid().ToString("N") + ".txt");
            File.Copy(source, report);
            outReportPath = report.Substring(Path.GetPathRoot(report).TrimEnd('\\', '/').Length);
            return 1;
        }

        /// <summary>
        /// Sets hasPriorYear to 1 when return id has reports for an earlier year but none for the
        /// current one (the latest year folder), else 0. Returns the same value.
        /// </summary>
        public static int HASPYDATANOCYDATA(ref string id, ref int hasPriorYear)
        {
            string key = id.Trim();
            string[] years = Directory.Exists(DataFolder) ? Directory.GetDirectories(DataFolder).Select(Path.GetFileName).OrderBy(y => y).ToArray() : new string[0];
            bool HasReports(string year) => Directory.GetFiles(Path.Combine(DataFolder, year), key + ".*").Length > 0;
            hasPriorYear = years.Length > 0 && !HasReports(years.Last()) && years.Take(years.Length - 1).Any(HasReports) ? 1 : 0;
            return hasPriorYear;
        }
    }
}

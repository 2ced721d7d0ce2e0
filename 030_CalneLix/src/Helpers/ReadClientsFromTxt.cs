using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using FileHelpers;

namespace CalneLix.Helpers
{
    /// <summary>
    /// Reads the tax program's client list for batch creation: the program's native library writes the
    /// preparer's clients as a tab-separated report ("clients", three header lines, one client a line:
    /// full name, first, last, ID, e-mail), read here with FileHelpers into ClientText records.
    /// </summary>
    public class ReadClientsFromTxt
    {
        public const string ClientListReport = "clients";

        /// <summary>
        /// The preparer's clients, or null (with a message) when the tax program has no list or it can't
        /// be read. The handle and the preparer's password are the tax program's (unused by its stand-in).
        /// </summary>
        public List<ClientText> GetCurrentClients(int handle, string password, string preparer)
        {
            string id = preparer ?? "";
            string taxYear = "";
            string report = ClientListReport;
            string reportPath = "";
            if (NETTOPB.TaxProgram.GetLanraFenReport(ref id, ref taxYear, ref report, ref reportPath) == 0)
            {
                MessageBox.Show("The tax program has no client list for " + preparer + ".", "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return null;
            }
            string fileName = Path.GetPathRoot(Path.GetTempPath()).TrimEnd('\\', '/') + reportPath;
            try
            {
                var engine = new FileHelperEngine<ClientText>();
                return engine.ReadFile(fileName).Where(c => !string.IsNullOrEmpty(c.TaxPayerFullName)).ToList();
            }
            catch (Exception ex)
            {
                MessageBox.Show("The client list could not be read: " + ex.Message, "SFP Settings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return null;
            }
            finally
            {
                File.Delete(fileName);
            }
        }
    }
}

using System;
using SFP.classes;

namespace SFP
{
    /// <summary>
    /// The client-create batch: signs in, then creates a client portal for each client of the list
    /// that the portal does not have yet, and updates the ones it has whose SSN differs or that have
    /// no e-mail. Writes the client creation report.
    /// </summary>
    public static class ProcessClientCreate
    {
        public static ExitCode Execute()
        {
            ExitCode exit = Login.Execute();
            if (exit != ExitCode.Success)
                return exit;

            foreach (ClientCreate client in Globals.Instance.createClientList)
            {
                PortalClient pClient = ClientFinder.FindClient(false, client);
                if (pClient == null)
                {
                    if (!client.errors)
                        client.CreateClient();
                }
                else if (pClient.encrytedSSN != client.encryptedSSN || string.IsNullOrEmpty(pClient.email))
                {
                    client.UpdateClient(pClient);
                }
                client.processed = true;
            }

            try
            {
                new statusReport().ExportClientCreateReport();
            }
            catch (Exception ex)
            {
                Logger.Instance.Log("Error exporting status report: " + ex.Message);
                exit = ExitCode.ErrorExportingReport;
            }
            return exit;
        }
    }
}

using System;
using System.Linq;
using SFP.classes;

namespace SFP
{
    /// <summary>
    /// The organizer batch (batch types Organizers and FileUploadSilent): each client of the upload
    /// list is found in the portal (alias file, linked or own encrypted SSN, name and last four), or
    /// gets a new client portal when Globals.CreatePortal is set; its files are uploaded to the
    /// firm's "from preparer" folder. No dialog is shown besides the upload progress. Clients not
    /// done are written back to the default organizer file for the next run, and the organizer
    /// report is written.
    /// </summary>
    public static class ProcessOrganizers
    {
        public static ExitCode Execute()
        {
            ExitCode exit = ExitCode.Success;
            Globals globals = Globals.Instance;

            foreach (Client tClient in globals.fileUploadList)
            {
                PortalClient pClient = ClientFinder.FindClient(true, tClient);
                if (pClient == null && !tClient.errors && globals.CreatePortal)
                {
                    tClient.CreateClient();
                    if (tClient.clientCreated)
                        pClient = ClientFinder.FindClient(false, tClient);
                }
                if (pClient == null)
                {
                    tClient.errors = true;
                    if (string.IsNullOrEmpty(tClient.errorMsg))
                        tClient.errorMsg = "No SFP client found.";
                    continue;
                }

                exit = tClient.UploadFiles(pClient, SFPFileType.Organizer);
                tClient.partiallyProcessed = !tClient.processed && tClient.files.Any(f => f.uploaded);
                if (exit == ExitCode.InsufficientPortalSpace)
                {
                    tClient.errors = true;
                    tClient.errorMsg += " Not enough space left in the portal.";
                    break;
                }
            }

            try
            {
                globals.SaveUnproccessedToFile();
            }
            catch (Exception ex)
            {
                Logger.Instance.Log("Error saving unprocessed items: " + ex.Message);
            }
            try
            {
                new statusReport().ExportOrganizerReport();
            }
            catch (Exception ex)
            {
                Logger.Instance.Log("Error exporting status report: " + ex.Message);
                if (exit == ExitCode.Success)
                    exit = ExitCode.ErrorExportingReport;
            }
            return exit;
        }
    }
}

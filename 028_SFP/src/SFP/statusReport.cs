/*
 * Writes and removes the HTML reports that show the outcome of a client-create, organizer or
 * file-upload batch. Each report goes to Globals.OutputReportPath when that is non-empty, and
 * otherwise to a fixed name under Globals.ReportsPath, so with an output path set all three kinds
 * share one file. The builders read the client lists in Globals at export time and filter them
 * with LINQ into sections. Each section becomes a table, or a one-line summary when it is empty.
 * Export errors are rethrown as a new Exception with the same message.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace SFP
{
    internal class statusReport
    {
        // Report file names
        private string _FileUploadReportName = Globals.Instance.ReportsPath + "FileUploadRPT.htm";
        /// <summary>
        /// The field initializers read ReportsPath each time a statusReport is created and append
        /// the name directly without a separator. ReportsPath therefore needs a trailing separator
        /// for the file to land inside that folder.
        /// </summary>
        private string _OrganizerReportName = Globals.Instance.ReportsPath + "OrganizerRPT.htm";
        private string _ClientCreateReportName = Globals.Instance.ReportsPath + "ClientCreateRPT.htm";


        /// <summary>
        /// Creates a new instance of the StatusReport
        /// </summary>
        public statusReport()
        {


        }

        /// <summary>
        /// OutputReportPath must not be null, because Equals is called on it; only the empty string
        /// selects the default name. A missing file is simply skipped.
        /// </summary>
        public void DeleteClientCreateReport()
        {
            //Delete the report
            string path = Globals.Instance.OutputReportPath.Equals(string.Empty) ? _ClientCreateReportName : Globals.Instance.OutputReportPath;
            if (File.Exists(path))
                File.Delete(path);
        }

        /// <summary>
        /// WriteAllText creates or overwrites the file. Any error is rethrown with only its
        /// message, so the original exception type and stack trace are lost.
        /// </summary>
        public void ExportClientCreateReport()
        {
            try
            {
                File.WriteAllText(
                    Globals.Instance.OutputReportPath.Equals(string.Empty) ? _ClientCreateReportName : Globals.Instance.OutputReportPath, ClientReport());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Builds the full page: a header with the current time, then a section for created clients
        /// and one for processed clients with errors.
        /// </summary>
        private string ClientReport()
        {
            StringBuilder sbContent = new StringBuilder();

            sbContent.AppendLine(@"<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">");
            sbContent.AppendLine(@"<html xmlns=""http://www.w3.org/1999/xhtml>""");
            sbContent.AppendLine(@"<head>");
            sbContent.AppendLine(@"<title></title>");
            sbContent.AppendLine(@"<link rel=""stylesheet"" href=""../HELP/SFPREPORT.CSS"" type=""text/css"" />");
            sbContent.AppendLine(@"</head>");
            sbContent.AppendLine(@"<body>");
            sbContent.Append(@"<h1>SFP Client Creation Report - ").Append(DateTime.Now.ToString()).AppendLine(@"</h1>");

            // The created section does not check processed, while the error section requires it. A
            // created client that also has errors appears in both.
            var clientCreated = from q in Globals.Instance.createClientList.AsQueryable() where q.clientCreated.Equals(true) select q;
            sbContent.Append(AppendClientCreateReportSection(clientCreated, "SFP Clients Created"));

            var ClientErrors = from q in Globals.Instance.createClientList.AsQueryable() where q.processed.Equals(true) && q.errors.Equals(true) select q;
            sbContent.Append(AppendClientCreateReportSection(ClientErrors, "Non-fatal Errors"));

            sbContent.AppendLine(@"</body>");
            sbContent.AppendLine(@"</html>");

            return sbContent.ToString();
        }

        /// <summary>
        /// Renders one section. Count() and the foreach each run the query over createClientList,
        /// so the list is filtered twice.
        /// </summary>
        private string AppendClientCreateReportSection(IQueryable<ClientCreate> items, string title)
        {
            StringBuilder sbContent = new StringBuilder();

            sbContent.AppendLine(@"<div class=""section"">");
            sbContent.Append(@"<h2>").Append(title).AppendLine(@"</h2>");
            if (items.Count() > 0)
            {
                sbContent.AppendLine(@"<table border=""1"">");
                sbContent.AppendLine(@"<thead>");
                sbContent.AppendLine(@"<tr>");
                sbContent.AppendLine(@"<th>First</th>");
                sbContent.AppendLine(@"<th>Last</th>");
                sbContent.AppendLine(@"<th>Email</th>");
                sbContent.AppendLine(@"<th>Last 4 SSN</th>");
                sbContent.AppendLine(@"<th>SFP Client Created</th>");
                sbContent.AppendLine(@"<th>Message</th>");

                sbContent.AppendLine(@"</tr>");
                sbContent.AppendLine(@"</thead>");

                sbContent.AppendLine(@"<tbody>");
                foreach (var client in items)
                {
                    sbContent.AppendLine(@"<tr>");
                    sbContent.Append(@"<td class=""Name"">").Append(client.first).AppendLine(@"</td>");
                    sbContent.Append(@"<td class=""Name"">").Append(client.last).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(client.email).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(client.last4).AppendLine(@"</td>");
                    // A true flag renders a cell with class Boolean holding "yes"; a false flag
                    // renders a plain cell holding "no".
                    sbContent.Append(@" <td").Append(client.clientCreated ? " class='Boolean'>yes" : ">no").AppendLine(@"</td>");
                    sbContent.Append(@"<td class=""Messages"">").Append(client.errorMsg).AppendLine(@"</td>");

                    sbContent.AppendLine(@"</tr>");
                }
                sbContent.AppendLine(@"</tbody>");
                sbContent.AppendLine(@"</table>");
            }
            else
            {
                // The title is lowercased into the summary, so "Non-fatal Errors" becomes "No
                // non-fatal errors".
                sbContent.Append(@"<div class=""Summary"">").Append(@"No ").Append(title.ToLower()).AppendLine(@"</div>");
            }
            sbContent.AppendLine(@"</div>");

            return sbContent.ToString();
        }

        /// <summary>
        /// Uses the same path rule as DeleteClientCreateReport, with the organizer report as the
        /// default.
        /// </summary>
        public void DeleteOrganizerReport()
        {
            //Delete the report
            string path = Globals.Instance.OutputReportPath.Equals(string.Empty) ? _OrganizerReportName : Globals.Instance.OutputReportPath;
            if (File.Exists(path))
                File.Delete(path);
        }

        /// <summary>
        /// Same overwrite and rethrow behavior as ExportClientCreateReport, writing the organizer
        /// report.
        /// </summary>
        public void ExportOrganizerReport()
        {
            try
            {
                File.WriteAllText(
                    Globals.Instance.OutputReportPath.Equals(string.Empty) ? _OrganizerReportName : Globals.Instance.OutputReportPath, OrganizerReport());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        private string OrganizerReport()
        {
            StringBuilder sbContent = new StringBuilder();

            sbContent.AppendLine(@"<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">");
            sbContent.AppendLine(@"<html xmlns=""http://www.w3.org/1999/xhtml>""");
            sbContent.AppendLine(@"<head>");
            sbContent.AppendLine(@"<title></title>");
            sbContent.AppendLine(@"<link rel=""stylesheet"" href=""../HELP/SFPREPORT.CSS"" type=""text/css"" />");
            sbContent.AppendLine(@"</head>");
            sbContent.AppendLine(@"<body>");
            sbContent.Append(@"<h1>Organizer Upload Report - ").Append(DateTime.Now.ToString()).AppendLine(@"</h1>");

            // The uploaded section takes processed or partially processed clients, and the
            // not-uploaded section takes every client whose processed flag is false. A client that
            // is partially but not fully processed is listed in both.
            var filesUploaded = from q in Globals.Instance.fileUploadList.AsQueryable() where q.processed.Equals(true) || q.partiallyProcessed.Equals(true) select q;
            sbContent.Append(AppendReportSection(filesUploaded, "Files Successfully Uploaded"));
            var filesNotUploaded = from q in Globals.Instance.fileUploadList.AsQueryable() where q.processed.Equals(false) select q;
            sbContent.Append(AppendReportSection(filesNotUploaded, "Files not Uploaded"));
            // The created and error sections are separate filters over the same list, so one
            // client can appear in several of the four sections.
            var clientCreated = from q in Globals.Instance.fileUploadList.AsQueryable() where q.clientCreated select q;
            sbContent.Append(AppendReportSection(clientCreated, "SFP Clients Created"));
            var errorOccurred = from q in Globals.Instance.fileUploadList.AsQueryable() where q.errors select q;
            sbContent.Append(AppendReportSection(errorOccurred, "Errors"));

            sbContent.AppendLine(@"</body>");
            sbContent.AppendLine(@"</html>");

            return sbContent.ToString();
        }

        /// <summary>
        /// Uses the same path rule as DeleteClientCreateReport, with the file upload report as the
        /// default.
        /// </summary>
        public void DeleteFileUploadReport()
        {
            //Delete the report
            string path = Globals.Instance.OutputReportPath.Equals(string.Empty) ? _FileUploadReportName : Globals.Instance.OutputReportPath;
            if (File.Exists(path))
                File.Delete(path);
        }

        /// <summary>
        /// Same overwrite and rethrow behavior as the other exports, writing the file upload
        /// report.
        /// </summary>
        public void ExportFileUploadReport()
        {
            try
            {
                File.WriteAllText(
                    Globals.Instance.OutputReportPath.Equals(string.Empty) ? _FileUploadReportName : Globals.Instance.OutputReportPath, FileUploadReport());
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Puts every client in fileUploadList into a single section, whatever its flags.
        /// </summary>
        private string FileUploadReport()
        {
            StringBuilder sbContent = new StringBuilder();

            sbContent.AppendLine(@"<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">");
            sbContent.AppendLine(@"<html xmlns=""http://www.w3.org/1999/xhtml>""");
            sbContent.AppendLine(@"<head>");
            sbContent.AppendLine(@"<title></title>");
            sbContent.AppendLine(@"<link rel=""stylesheet"" href=""../HELP/SFPREPORT.CSS"" type=""text/css"" />");
            sbContent.AppendLine(@"</head>");
            sbContent.AppendLine(@"<body>");
            sbContent.Append(@"<h1>File Upload Report - ").Append(DateTime.Now.ToString()).AppendLine(@"</h1>");

            sbContent.Append(AppendReportSection(Globals.Instance.fileUploadList.AsQueryable(), "File Upload Details"));

            sbContent.AppendLine(@"</body>");
            sbContent.AppendLine(@"</html>");

            return sbContent.ToString();
        }

        /// <summary>
        /// Renders one table row per client, listing the client's files three ways: all files,
        /// uploaded and not uploaded.
        /// </summary>
        private string AppendReportSection(IQueryable<Client> items, string title)
        {
            StringBuilder sbContent = new StringBuilder();

            sbContent.AppendLine(@"<div class=""section"">");
            sbContent.Append(@"<h2>").Append(title).AppendLine(@"</h2>");
            if (items.Count() > 0)
            {
                sbContent.AppendLine(@"<table border=""1"">");
                sbContent.AppendLine(@"<thead>");
                sbContent.AppendLine(@"<tr>");
                sbContent.AppendLine(@"<th>First</th>");
                sbContent.AppendLine(@"<th>Last</th>");
                sbContent.AppendLine(@"<th>Email</th>");
                sbContent.AppendLine(@"<th>Last 4 SSN</th>");
                sbContent.AppendLine(@"<th>File List</th>");
                sbContent.AppendLine(@"<th>Files Uploaded</th>");
                sbContent.AppendLine(@"<th>Files Not Uploaded</th>");
                sbContent.AppendLine(@"<th>SFP Client Created</th>");
                sbContent.AppendLine(@"<th>Recipient Client</th>");
                sbContent.AppendLine(@"<th>Message</th>");

                sbContent.AppendLine(@"</tr>");
                sbContent.AppendLine(@"</thead>");

                sbContent.AppendLine(@"<tbody>");
                foreach (var client in items)
                {
                    string fileList = "";
                    string fileUploaded = "";
                    string fileNotUploaded = "";
                    // Each path is added with a trailing ", " to the full list and to either the
                    // uploaded or the not-uploaded list.
                    foreach (ClientFile file in client.files)
                    {
                        fileList = fileList + file.filePath + ", ";
                        if (file.uploaded)
                            fileUploaded = fileUploaded + file.filePath + ", ";
                        else
                            fileNotUploaded = fileNotUploaded + file.filePath + ", ";
                    }
                    // Removing the last two characters drops the final ", ". Example: with a.pdf
                    // uploaded and b.pdf not, the cells are "a.pdf, b.pdf", "a.pdf" and "b.pdf". A
                    // client with no files gets three empty cells.
                    if (!String.IsNullOrEmpty(fileList)) fileList = fileList.Substring(0, fileList.Length - 2);
                    if (!String.IsNullOrEmpty(fileUploaded)) fileUploaded = fileUploaded.Substring(0, fileUploaded.Length - 2);
                    if (!String.IsNullOrEmpty(fileNotUploaded)) fileNotUploaded = fileNotUploaded.Substring(0, fileNotUploaded.Length - 2);

                    sbContent.AppendLine(@"<tr>");
                    sbContent.Append(@"<td class=""Name"">").Append(client.first).AppendLine(@"</td>");
                    sbContent.Append(@"<td class=""Name"">").Append(client.last).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(client.email).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(client.last4).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(fileList).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(fileUploaded).AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(fileNotUploaded).AppendLine(@"</td>");
                    sbContent.Append(@" <td").Append(client.clientCreated ? " class='Boolean'>yes" : ">no").AppendLine(@"</td>");
                    sbContent.Append(@"<td>").Append(client.portalUploadedTo).AppendLine(@"</td>");
                    sbContent.Append(@"<td class=""Messages"">").Append(client.errorMsg).AppendLine(@"</td>");

                    sbContent.AppendLine(@"</tr>");
                }
                sbContent.AppendLine(@"</tbody>");
                sbContent.AppendLine(@"</table>");
            }
            else
            {
                // As in the client-create section, the lowercased title forms the summary, so
                // "Errors" becomes "No errors".
                sbContent.Append(@"<div class=""Summary"">").Append(@"No ").Append(title.ToLower()).AppendLine(@"</div>");
            }
            sbContent.AppendLine(@"</div>");

            return sbContent.ToString();
        }
    }
}

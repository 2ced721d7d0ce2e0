/*
 * Runs one batch job from the command line. It clears the log, enables TLS 1.2 and checks a fixed
 * second argument. It then reads the batch type from the first argument and loads the tax setup
 * into the Globals singleton. Finally it either uploads files or organizers to the portal, or
 * creates portal clients. Validation and processing read the settings that setup stores in
 * Globals, so setup has to run first. Every outcome ends the process through Environment.Exit: 1
 * for a rejected argument, 5 for setup or parsing failures and 99 for unexpected exceptions;
 * otherwise the ExitCode value that was reached becomes the exit code.
 */
using SFP.classes;
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;

namespace SFP
{
    internal static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        private static void Main(string[] args)
        {
            // Starts as UnknownError. Both processing branches below assign ec before it becomes
            // the exit code.
            ExitCode ec = ExitCode.UnknownError;

            Logger.Instance.DeleteLog();
            // The |= adds TLS 1.2 to the protocols already enabled instead of replacing them.
            ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;  //Enables TLS 1.2

            // Each argument is followed by one space, so the logged list has a trailing space, and
            // an empty args array logs nothing after the colon.
            string allArgs = "";
            foreach (string argument in args)
            {
                allArgs = allArgs + argument + " ";
            }

            Logger.Instance.Log(DateTime.Now.ToString() + " SFP.exe has been called with these parameters: " + allArgs);

            try
            {
                // args[1] must equal one of the two literals, which differ only by the trailing
                // '&'. With fewer than two arguments this throws IndexOutOfRangeException, which
                // the outer catch turns into exit 99.
                if (!args[1].Equals("A4509#8DD&") && !args[1].Equals("A4509#8DD"))
                {

                    Logger.Instance.Log("Exiting with Code " + ExitCode.IDontKnowYou.ToString());
                    PortalError.Execute("Invalid Arguments", ExitCode.IDontKnowYou);

                    // The exit code here is the literal 1, not the value of ExitCode.IDontKnowYou
                    // shown in the log and dialog.
                    Environment.Exit(1);
                }
                else
                {
                    // Get tax setup 
                    try
                    {
                        // Enum.ToObject accepts any integer, even one with no BatchType member;
                        // such a value is validated and processed by neither branch below. A
                        // non-numeric args[0] throws FormatException, which the catch at the end
                        // of this block turns into exit 5.
                        Globals.Instance.batchType = (BatchType)Enum.ToObject(typeof(BatchType), Convert.ToInt32(args[0]));

                        try
                        {
                            // The config file is found relative to the executable's folder
                            // (..\CF\config. plus the two-digit year suffix). The FT path is
                            // resolved against the current working directory, because Path.Combine
                            // gets only one relative segment.
                            string executingPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
                            ObroLin.TaxSetup oTaxSetup = new ObroLin.TaxSetup(
                                Path.GetFullPath(Path.Combine(executingPath, @"..\CF", "config." + ObroLin.YearProperties.LastTwoOfTaxYear)), //Add the filename to be passed in or use default
                                ObroLin.YearProperties.TaxYear, //Use default or pass Tax Year to be used
                                Path.GetFullPath(Path.Combine(@"..\FT")), //Use default or pass FTWin Path to be used to find node id (SFT application directory path)
                                ObroLin.TaxSetup.WhoCalled.SFT); //Who Called the Tax Setup (SFT); needed to use default editorid(049) and default shared path whoiscalled 

                            oTaxSetup.ReadTaxSetupFile(true); //Reads preference file that has tax setup needed

                            //If this is signable form upload then account number must be entered.
                            if(string.IsNullOrEmpty(oTaxSetup.oSU.AccountNumber))
                            {
                                // A null FileUploadXmlObject counts as not signable. An empty
                                // account number therefore stops only signable uploads here, and
                                // other batches continue to the parse below.
                                if(Globals.Instance.FileUploadXmlObject?.DoSignableFormUpload ?? false)
                                {
                                    PortalError.Execute("Please go to Setup->ERO and enter a valid account number.", ExitCode.InvalidInputParms);
                                    Logger.Instance.Log("Exiting with Error code: " + 5.ToString() + "invalid ERO for signable)");
                                    Environment.Exit(5);
                                }
                            }
        
                            // Int32.Parse throws on an empty or non-numeric acctNum. The catch
                            // below then shows the same account-number message and exits 5.
                            Globals.Instance.AcctNum = Int32.Parse(oTaxSetup.acctNum);
                            // Only the DDM choice enables the archive cabinet, and only then is
                            // DMSSetup.ini read.
                            Globals.Instance.UseDDMArchiveCabinet = (oTaxSetup.SelectedDDM == ObroLin.TaxSetup.WhichDDM.DDM);

                            //Check here for DMS setup file to be renamed
                            if (Globals.Instance.UseDDMArchiveCabinet)
                            {
                               
                                string driveName = null;
                                // Only an exactly empty SharedDriveLetter selects the root of the
                                // initial working directory. For example, "S:" gives S:\Belritec,
                                // then the two-digit year, then \CF.
                                if (oTaxSetup.oSU.SharedDriveLetter != string.Empty)
                                    driveName = oTaxSetup.oSU.SharedDriveLetter + @"\Belritec" + CommonProperties.LastTwoOfTaxYear + @"\CF";
                                else
                                    driveName = Path.GetPathRoot(CommonProperties.InitialWorkingDirectory) + @"Belritec" + CommonProperties.LastTwoOfTaxYear + @"\CF";

                                var iniFilePath = Path.Combine(driveName, @"DMSSetup.ini");

                                // ReadAllLines throws if DMSSetup.ini is missing, which ends in
                                // the account-number message and exit 5.
                                var lines = System.IO.File.ReadAllLines(iniFilePath);
                                // The first line that starts exactly with "Data Path" is used. The
                                // match is case-sensitive, and a line with leading spaces does not
                                // match.
                                string resultLine = lines.Where(n => n.StartsWith(@"Data Path")).FirstOrDefault();

                                if (!string.IsNullOrEmpty(resultLine))
                                {
                                    // Keeps the text after the first '='. With no '=', IndexOf
                                    // returns -1, so the whole line is kept. Then one leading
                                    // backslash is removed: "Data Path = \DDMData" becomes
                                    // "DDMData".
                                    resultLine = resultLine.Substring(resultLine.IndexOf('=') + 1).Trim();
                                    if (resultLine.StartsWith("\\")) resultLine = resultLine.Substring(1);


                                    // A rooted value is used as is: "D:\DDM" gives
                                    // D:\DDM\Clients\. A relative one such as "DDMData" is placed
                                    // on the working directory's root, giving DDMData\Clients\
                                    // there.
                                    if (Path.IsPathRooted(resultLine))
                                        Globals.Instance.DDMClientsArchivePath = Path.Combine(resultLine, @"Clients\");
                                    else
                                        Globals.Instance.DDMClientsArchivePath = Path.Combine(Path.GetPathRoot(CommonProperties.InitialWorkingDirectory), resultLine, @"Clients\");
                                }
                                else
                                    Globals.Instance.DDMClientsArchivePath = Path.GetPathRoot(CommonProperties.InitialWorkingDirectory) + @"BelritecDDM\Clients\";

                              
                            }
                            
                            Globals.Instance.DTFolderPath = oTaxSetup.pdataPath;
                        }
                        catch (Exception ex)
                        {
                            // Any failure in the tax setup block gets this same message and exit
                            // 5, whether it comes from the config read, the account parse or the
                            // ini lookup.
                            PortalError.Execute("Please go to Setup->ERO and enter a valid account number.", ExitCode.InvalidInputParms);
                            Logger.Instance.Log("Exiting with Error code: " + (5.ToString() + ex.Message));
                            Environment.Exit(5);
                        }
                        // args[3] goes to validation only when present and is otherwise null; Main
                        // does not read args[2].
                        string stub = null;
                        if (args.Count() > 3) stub = args[3];
                        // Without a fifth argument OutputReportPath keeps its current value in
                        // Globals. The report methods compare that value to the empty string to
                        // pick their default file.
                        if (args.Length > 4)
                            Globals.Instance.OutputReportPath = args[4];
                        Logger.Instance.Log("Output report path: " + Globals.Instance.OutputReportPath);
                        // Organizers, FileUploadSilent and FileUpload share the upload validation
                        // and ClientCreate has its own. For any other batch type no validation
                        // runs and ec stays UnknownError.
                        if ((Globals.Instance.batchType == BatchType.Organizers) || (Globals.Instance.batchType == BatchType.FileUploadSilent) || Globals.Instance.batchType == BatchType.FileUpload)
                        {
                            ec = Globals.Instance.ValidateUploadFileInput(stub);
                        } 
                        else if (Globals.Instance.batchType == BatchType.ClientCreate)
                        {
                            ec = Globals.Instance.ValidateClientCreateInput(stub);
                        }

                        // Any nonzero code from validation ends the process with that code, before
                        // window setup or any portal call.
                        if (ec != 0)
                        {
                            Logger.Instance.Log("Exiting with Code " + ec.ToString());
                            Environment.Exit((int)ec);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Report error
                        Logger.Instance.Log("Exception:  " + ex.Message + " " + ex.InnerException?.Message);
                        // Failures in batch type parsing, tax setup logging or validation end
                        // here; only the message and inner message are logged.
                        Environment.Exit(5);
                    }


                    // These settings must be applied before any form is created, so they come
                    // before the login and processing steps.
                    Application.EnableVisualStyles();
                    Application.SetCompatibleTextRenderingDefault(false);


                    if ((Globals.Instance.batchType == BatchType.Organizers) || (Globals.Instance.batchType == BatchType.FileUploadSilent) || Globals.Instance.batchType == BatchType.FileUpload)
                    {
                        // Organizers and FileUploadSilent share the organizer report, while
                        // FileUpload uses the file upload report. A failure here is logged as
                        // UnknownError, but the steps below still run, and every path through them
                        // assigns ec again.
                        try
                        {
                            //Create blank report files so we know if the batch finished
                            if ((Globals.Instance.batchType == BatchType.Organizers) || (Globals.Instance.batchType == BatchType.FileUploadSilent))
                                new statusReport().DeleteOrganizerReport();
                            else
                                new statusReport().DeleteFileUploadReport();
                            //Create file to track the portal and whether the batch uploded the
                            //file or not
                            Globals.Instance.SaveUnproccessedToFile();
                        }
                        catch (Exception ex)
                        {
                            // Report error
                            Logger.Instance.Log("Exception:  " + ex.Message + " " + ex.InnerException?.Message);
                            ec = ExitCode.UnknownError;
                        }
                        try
                        {

                            // The wait cursor covers only the portal lookup. It is cleared on each
                            // path before Login, the no-portal dialog or the exception dialog.
                            Application.UseWaitCursor = true;

                            // AccountHasPortal throws a wrapped exception when the connection
                            // fails, which the catch below records as WebServiceUnavailable.
                            if (Utility.AccountHasPortal())
                            {
                                Application.UseWaitCursor = false;
                                ec = Login.Execute();

                                // Processing runs only after a successful login; otherwise Login's
                                // code is the exit code.
                                if (ec == ExitCode.Success)
                                {
                                    // FileUploadSilent goes through ProcessOrganizers, the same as
                                    // Organizers; only FileUpload uses ProcessUploadFiles.
                                    if ((Globals.Instance.batchType == BatchType.Organizers) || (Globals.Instance.batchType == BatchType.FileUploadSilent))
                                    {
                                        ec = ProcessOrganizers.Execute();
                                    }
                                    else
                                    {
                                        ec = ProcessUploadFiles.Execute();
                                    }
                                }
                            }
                            else
                            {
                                Application.UseWaitCursor = false;
                                ec = ExitCode.AccountHasNoPortal;
                                PortalError.Execute("No SecureFilePro account found for account number " + Globals.Instance.AcctNum.ToString() + ".", ec);
                            }
                        }
                        catch (Exception ex)
                        {
                            Application.UseWaitCursor = false;
                            ec = ExitCode.WebServiceUnavailable;
                            Logger.Instance.Log("Exception:  " + ex.Message + " " + ex.InnerException?.Message);
                            PortalError.Execute(ex.Message, ec);
                        }
                        finally
                        {
                            // This finally runs after both success and the catch, so every upload
                            // outcome exits with ec.
                            GC.Collect();
                            //Delete temporary file if created for signable file uploads
                            if (Globals.Instance.FileUploadXmlObject?.DoSignableFormUpload ?? false)
                            {
                                // For signable uploads, the metadata XML and the first file of the
                                // first client in fileUploadList are deleted. First() throws on an
                                // empty list, and that exception leaves the finally and reaches
                                // the outer catch, which exits 99.
                                File.Delete(Globals.Instance.FileUploadXmlObject.SignableDocumentMetadataXMLPath);
                                File.Delete(Globals.Instance.fileUploadList.First().files.First().filePath);
                            }
                            Logger.Instance.Log("Exiting with Code " + ec.ToString());
                            Environment.Exit((int)ec);
                        }
                    }
                    else if((Globals.Instance.batchType == BatchType.ClientCreate))
                    {
                        // Follows the upload pattern without a portal check or login. The previous
                        // client-create report is removed, then ProcessClientCreate supplies the
                        // exit code.
                        try
                        {
                            //Create blank report files so we know if the batch finished
                             new statusReport().DeleteClientCreateReport();

                            ec = ProcessClientCreate.Execute();
                        }
                        catch (Exception ex)
                        {
                            Application.UseWaitCursor = false;
                            ec = ExitCode.UnknownError;
                            Logger.Instance.Log("Exception:  " + ex.Message + " " + ex.InnerException?.Message);
                            PortalError.Execute(ex.Message, ec);
                        }
                        finally
                        {
                            Logger.Instance.Log("Exiting with Code " + ec.ToString());
                            Environment.Exit((int)ec);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches, for example, a missing args[1] or an exception thrown from one of the
                // finally blocks above. Newlines are stripped from the stack trace so the entry
                // stays on one log line.
                Logger.Instance.Log("Exception:  " + ex.Message + " " + (ex.InnerException?.Message) + ex.StackTrace.Replace("\n", "").Replace("\r", ""));
                PortalError.Execute("Unknown error encountered!", ExitCode.UnknownError);

                Environment.Exit(99);
            }
            // Reached only when no branch above has ended the process. Not in a finally: under
            // Mono a finally can still run while Environment.Exit ends the process after a dialog,
            // and its Exit would replace the exit code.
            Environment.Exit(5);
        }

        /// <summary>
        /// Runs the portal, login and processing steps of the upload path without the argument
        /// check, tax setup, reports or temp file cleanup. The incoming ec is overwritten on every
        /// path before it becomes the exit code. A non-numeric args[2] throws before the try, so
        /// that exception reaches the caller instead of the exit logic.
        /// </summary>
        private static void TestFunction(ExitCode ec, string[] args)
        {
            Globals.Instance.AcctNum = Convert.ToInt32(args[2]);
            try
            {
                Application.UseWaitCursor = true;

                if (Utility.AccountHasPortal())
                {
                    Application.UseWaitCursor = false;
                    ec = Login.Execute();

                    if (ec == ExitCode.Success)
                    {
                        if ((Globals.Instance.batchType == BatchType.Organizers) || (Globals.Instance.batchType == BatchType.FileUploadSilent))
                        {
                            ec = ProcessOrganizers.Execute();
                        }
                        else
                        {
                            ec = ProcessUploadFiles.Execute();
                        }
                    }
                }
                else
                {
                    Application.UseWaitCursor = false;
                    ec = ExitCode.AccountHasNoPortal;
                    PortalError.Execute("No SecureFilePro account found for account number " + Globals.Instance.AcctNum.ToString() + ".", ec);
                }
            }
            catch (Exception ex)
            {
                Application.UseWaitCursor = false;
                ec = ExitCode.WebServiceUnavailable;
                Logger.Instance.Log("Exception:  " + ex.Message + " " + ex.InnerException?.Message);
                PortalError.Execute(ex.Message, ec);
            }
            finally
            {
                Logger.Instance.Log("Exiting with Code " + ec.ToString());
                Environment.Exit((int)ec);
            }
        }
    }
}

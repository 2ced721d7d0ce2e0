/*
 * Client carries one client's identity and file list, creates or edits that client's portal record
 * through ApiOperations, and uploads the files to S3 storage. Every method that calls the API
 * first passes the Globals settings to ApiOperations.SetBaseApiCall. UploadFile and UploadFiles
 * check that each file exists and fits in the remaining space, build an S3 folder key and hand the
 * file to UploadFileS3, which transfers it and then posts its metadata. The string that comes back
 * decides whether the file is marked uploaded and whether the shared CurrentPortalData space
 * counters change. Most failures are caught and recorded in errors and errorMsg rather than
 * thrown, and the returned ExitCode only reports insufficient portal space.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ApiServices;
using ObroLin;

namespace SFP
{
	/// <summary>
	/// Used to upload files to client portal if
	/// 1.  Client found in client portal
	/// 
	/// When coming from organizer must have: first, last, email, last4 of SSN, encrypted SSN
	/// </summary>
	public class Client : IClientInfo
	{
		public Client() { }
		public string first { get; set; }
		public string last { get; set; }
		public string email { get; set; }
		public string last4 { get; set; }
		public string encryptedSSN { get; set; }
		public string linkSSN { get; set; }
		public List<ClientFile> files { get; set; }

		public bool processed { get; set; }
		public bool partiallyProcessed { get; set; }
		public bool clientCreated { get; set; }
		public bool clientUpdated { get; set; }
		/// <summary>
		/// Builds "Last, First (last4)" from trimmed names; for example first " Ann ", last "Lee",
		/// last4 "1234" gives "Lee, Ann (1234)", and a blank last gives "Ann (1234)". last4 is not
		/// trimmed.
		/// </summary>
		public string clientPortalName
		{
			get
			{
				if (!string.IsNullOrWhiteSpace(first) && !string.IsNullOrWhiteSpace(last))
					return last.Trim() + ", " + first.Trim() + " (" + last4 + ")";
				else if (!string.IsNullOrWhiteSpace(first) && string.IsNullOrWhiteSpace(last))
					return first.Trim() + " (" + last4 + ")";
				else
					return last.Trim() + " (" + last4 + ")";
			}
		}
		public string ddmDocumentPath { get; set; }
		public string aliasClientPortalName { get; set; }
		/// <summary>
		/// errors and errorMsg gather results across calls: some paths append to errorMsg and
		/// others replace it, so earlier text can be lost.
		/// </summary>
		public bool errors { get; set; }
		public string errorMsg { get; set; }
		public string portalUploadedTo { get; set; }
		/// <summary>
		/// Sent as the last argument of CreateClientPortalModel in CreateClient.
		/// </summary>
		public bool IsConnectUser { get; set; }
		public void CreateClient()
		{
			try
			{
				System.IntPtr acctPtr = System.IntPtr.Zero;
				ApiOperations.SetBaseApiCall(acctPtr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(), 
					Globals.Instance.UserName, Globals.Instance.Preparer);
				// 0 is passed when an email is present; the -1 case below covers a null or empty
				// email.
				int client = 0;
				if(string.IsNullOrEmpty(email))
				{
					client = -1; // as in not an email and not a text
				}
				ApiServices.Models.CreateClientPortalModel model = new ApiServices.Models.CreateClientPortalModel(0, clientPortalName, first, last, last4, email, "", encryptedSSN, client, IsConnectUser);
				
				ApiServices.Models.CreateClientPortalModel clientCreate = ApiOperations.CreateSFPClientPortalName(model);
				// ErrorText is lowered so the match ignores case. On success the portal client
				// list is reloaded, so later lookups such as ClientFinder can see the new record.
				if (clientCreate.ErrorText.ToLower().Contains("portal created"))
				{
					clientCreated = true;
					Utility.CallGetPortalClients();
				}
				else if(clientCreate.ErrorText.ToLower().Contains("this portal exists"))
				{
					errors = true;
					errorMsg = "An SFP client with this name already exists.";
				}
				else
				{
					errors = true;
					// Any other response appends the text from PortalXML instead of replacing
					// earlier messages.
					errorMsg += SFP.PortalXML.Instance.ErrorMessage();
				}
			}
			catch(Exception e)
			{
				errors = true;
				errorMsg += e.Message;
			}
		}

		/// <summary>
		/// Every model field comes from pClient, not from this object's own first, last or email,
		/// so the edit posts the portal record's values. The existing login and portal name are
		/// sent equal to the new ones.
		/// </summary>
		public void UpdateClient(PortalClient pClient)
		{
			try
			{
				System.IntPtr acctPtr = System.IntPtr.Zero;
				ApiOperations.SetBaseApiCall(acctPtr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(),
						Globals.Instance.UserName, Globals.Instance.Preparer);

				ApiServices.Models.EditClientPortalModel model = new ApiServices.Models.EditClientPortalModel();
				model.ID = pClient.ID;
				model.LoginID = pClient.login;
				model.Email = pClient.email;
				model.FirstName = pClient.first;
				model.LastName = pClient.last;
				model.TaxPayerID = pClient.last4;
				model.ClientPortalName = pClient.portalName;
				model.EncryptedSSN = pClient.encrytedSSN;

				model.ExistingLogin = pClient.login;
				model.ExistingPortalName = pClient.portalName;
				model.UserName = pClient.login;

				ApiOperations.ClientEditStatus status = ApiOperations.PostClient(model, "edit", "", "y");
				// A status not listed here leaves errors and errorMsg unchanged.
				switch (status)
				{
					case ApiOperations.ClientEditStatus.Success:
						clientCreated = false; // must be false so the user can be sent the Terms of Service upon portal login
						Utility.CallGetPortalClients();
						break;
					case ApiOperations.ClientEditStatus.ExceptionThrown:
						errors = true;
						errorMsg = "Client update failed";
						break;
					case ApiOperations.ClientEditStatus.PortalExists:
						errors = true;
						errorMsg = "Portal exists";
						break;
					case ApiOperations.ClientEditStatus.LoginExists:
						errors = true;
						errorMsg = "Login exista";
						break;
					case ApiOperations.ClientEditStatus.NoFirmMatchFound:
						errors = true;
						errorMsg = "No Firm match.";
						break;
				}
			}
			catch (System.Exception e)
			{
				errors = true;
				errorMsg = e.Message;
			}
		}
		/// <summary>
		/// Uploads one file into the folder named by clientPath. A missing file is reported through
		/// errors and errorMsg while the method still returns Success. Only a file larger than the
		/// remaining space changes the return value.
		/// </summary>
		public ExitCode UploadFile(string clientPath, ClientFile file, PortalClient pClient, bool bsendEmail, SFPFileType type)
		{
			ExitCode status = ExitCode.Success;
			try
			{ 
				if (!file.fileExists())
				{
					errors = true;
					errorMsg = errorMsg + " File " + file.filePath + " does not exist.";
				}
				else if (file.FileSizeKB > CurrentPortalData.Instance.PortalRemaining)
				{
					// The check uses whole kilobytes, so a file under 1024 bytes counts as 0 KB.
					status = ExitCode.InsufficientPortalSpace;
					
				}
				else
				{

					using (System.IO.FileStream stream = System.IO.File.OpenRead(file.filePath))
					{
						Byte[] bytes = new Byte[stream.Length];
						stream.Read(bytes, 0, (int)stream.Length);
						string fileName = Utility.FileName(file.filePath, "\\");

						string firmPath = "Users\\Clients\\" + clientPath;

						// Only the "amazon" storage location is handled. For any other value
						// nothing is uploaded and file.uploaded stays false.
						switch (CurrentPortalData.Instance.StorageLocation.ToLower())
						{
							case "amazon":
								// Example: DomainName "acme" and clientPath "Lee, Ann (1234)\\"
								// become "firms/acme/Users/Clients/Lee, Ann (1234)/" after the
								// backslashes are swapped and the end is trimmed to one slash.
								firmPath = "firms\\" + CurrentPortalData.Instance.DomainName + "\\Users\\Clients\\" + clientPath;
								char[] charsToTrim = { '/', '\\' };
								string returnMsg = string.Empty;
								ObroLin.S3Utilities s3 = new ObroLin.S3Utilities(CurrentPortalData.Instance.S3TempCredentials, CurrentPortalData.Instance.S3Bucket);
								string uploadPath = firmPath;
								uploadPath = uploadPath.Replace("\\", "/");
								uploadPath = uploadPath.Replace("\\\\", "/");
								string uploadPathFinal = uploadPath.TrimEnd(charsToTrim) + "/";

								// When OverrideCopyKey is set, it replaces the local file name as
								// the object name under the folder.
								returnMsg = UploadFileS3(uploadPathFinal, clientPath, bsendEmail, s3, 
									string.IsNullOrEmpty(file.OverrideCopyKey) ? fileName : file.OverrideCopyKey, type, file);

								// An "Email Error" reply still counts as uploaded, because the
								// transfer and metadata steps got far enough for a notification to
								// be tried. Only the email failure is added to errorMsg.
								if (returnMsg.Equals("OK") || returnMsg.Contains("Email Error"))
								{
									file.uploaded = true;
									portalUploadedTo = pClient.portalName;
									// The shared counters move by whole kilobytes, matching the
									// check above.
									CurrentPortalData.Instance.PortalRemaining -= file.FileSizeKB;
									CurrentPortalData.Instance.PortalUsed += file.FileSizeKB;
									if (!returnMsg.Equals("OK"))
									{
										errors = true;
										if (returnMsg.Contains("Parameter name: address"))
											errorMsg += " Could not send notification email - no email address defined";
										else
											errorMsg = errorMsg + " " + returnMsg;
									}
								}
								else
								{
									errors = true;
									errorMsg = errorMsg + " " + returnMsg;
								}
								break;
						}
					}
				}
			}
			catch (System.Exception e)
			{
				errors = true;
				errorMsg = e.Message;
			}
			return status;
		}
		/// <summary>
		/// Uploads one file as key uploadPath + fileToUpload and returns "OK", an API status
		/// string, or "" when the transfer did not finish as DoneSuccessful. Callers treat anything
		/// but "OK" or an "Email Error" text as a failure.
		/// </summary>
		private string UploadFileS3(string uploadPath, string cFolder, bool bsendEmail, ObroLin.S3Utilities s3, string fileToUpload, SFPFileType type, 
			ClientFile file)
		{
			string exitString = "";

			string filename = fileToUpload;
			List<ObroLin.GridProgressData> list = new List<ObroLin.GridProgressData>();
			string keyName = uploadPath + filename;
			long size = file.FileSize;
			ObroLin.GridProgressData fileobj = new GridProgressData();
			fileobj.S3Key = keyName;
			fileobj.FileName = filename;
			fileobj.FilePath = file.filePath;
			fileobj.SizeInBytes = size;
			list.Add(fileobj);

			if (list.Count > 0)
			{
				// UploadFilePB fills in Result on each list entry, which the loop then reads.
				s3.UploadFilePB(list);
				foreach (var data in list)
				{
					if (data.Result == ObroLin.TransmissionResultState.DoneSuccessful)
					{
						// Converts the S3 prefix back to the API's folder form; for example
						// "firms/acme/Users/Clients/X/" becomes "\\acme\\Users\\Clients\\X\\".
						string uploadNow = uploadPath.Replace("firms", "").Replace("/", "\\");
						System.IntPtr acctPtr = System.IntPtr.Zero;
						ApiOperations.SetBaseApiCall(acctPtr, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(),
								Globals.Instance.UserName, Globals.Instance.Preparer);
						if (type == SFPFileType.Organizer)
						{
							// The fifth argument is the negation of bsendEmail.
							ApiServices.Models.S3UploadMetaModel model = new ApiServices.Models.S3UploadMetaModel(uploadNow, data.FileName, data.SizeInBytes,
								string.Empty, !bsendEmail, string.Empty);

							string emailStatus = ApiOperations.S3UploadMetaDataOrganizer(model);
							// For organizers, any reply other than "OK" leaves exitString empty,
							// so the caller reports a blank failure message.
							if (emailStatus == "OK")
							{
								exitString = "OK";

							}
						}
						else
						{
							ApiServices.Models.S3UploadMetaModel model = new ApiServices.Models.S3UploadMetaModel(uploadNow, data.FileName, data.SizeInBytes,
							string.Empty, !bsendEmail, string.Empty);

							string status = ApiOperations.S3UploadMetaData(model);
							exitString = status;
						}
					}
				}
			}
			return exitString;
		}

		/// <summary>
		/// Uploads every file in files to pClient's portal folder plus FromPreparerFolder, always
		/// with bsendEmail true and never using OverrideCopyKey. It then sets processed from the
		/// uploaded flags.
		/// </summary>
		public ExitCode UploadFiles(PortalClient pClient, SFPFileType type)
		{
			ExitCode status = ExitCode.Success;
			try
			{
				// One S3Utilities instance is created up front and shared by every file in the
				// loop.
				ObroLin.S3Utilities s3 = null;

				switch (CurrentPortalData.Instance.StorageLocation.ToLower())
				{
					case "amazon":
						s3 = new ObroLin.S3Utilities(CurrentPortalData.Instance.S3TempCredentials, CurrentPortalData.Instance.S3Bucket);
						break;
				}

				foreach (ClientFile file in files)
				{
					if (!file.fileExists())
					{
						errors = true;
						errorMsg = errorMsg + " File " + file.filePath + " does not exist.";
					}
					else
					{
						if (file.FileSizeKB > CurrentPortalData.Instance.PortalRemaining)
						{
							status = ExitCode.InsufficientPortalSpace;
							// This break leaves the foreach, so later files are never tried and
							// processed ends up false.
							break;
						
						}
						else
						{
							Byte[] bytes;
							using (System.IO.FileStream stream = System.IO.File.OpenRead(file.filePath))
							{
								bytes = new Byte[stream.Length];
								stream.Read(bytes, 0, (int)stream.Length);
							}
							string fileName = Utility.FileName(file.filePath, "\\");

							string firmPath = "Users\\Clients\\" + pClient.portalName + CurrentPortalData.Instance.FromPreparerFolder;
							string cFolder = pClient.portalName + CurrentPortalData.Instance.FromPreparerFolder;

							switch (CurrentPortalData.Instance.StorageLocation.ToLower())
							{
								case "amazon":
									firmPath = "firms\\" + CurrentPortalData.Instance.DomainName + "\\Users\\Clients\\" + pClient.portalName + CurrentPortalData.Instance.FromPreparerFolder;
									char[] charsToTrim = { '/', '\\' };
									string returnMsg = string.Empty;
									string uploadPath = firmPath;
									uploadPath = uploadPath.Replace("\\", "/");
									uploadPath = uploadPath.Replace("\\\\", "/");
									string uploadPathFinal = uploadPath.TrimEnd(charsToTrim) + "/";
									// cFolder is passed but UploadFileS3 builds its key only from
									// uploadPathFinal and the file name.
									returnMsg = UploadFileS3(uploadPathFinal, cFolder, true, s3, fileName, type, file);
									if(returnMsg.Equals("OK") || returnMsg.Contains("Email Error"))
									{
										file.uploaded = true;
										portalUploadedTo = pClient.portalName;
										CurrentPortalData.Instance.PortalRemaining -= file.FileSizeKB;
										CurrentPortalData.Instance.PortalUsed += file.FileSizeKB;
										if (!returnMsg.Equals("OK"))
										{
											errors = true;
											
											if (returnMsg.Contains("Parameter name: address"))
												errorMsg += " Could not send notification email - no email address defined";
											else
												errorMsg = errorMsg + " " + returnMsg;
										}
									}
									else
									{
										errors = true;
										errorMsg = errorMsg + " " + returnMsg;
									}
									break;
							}
						}
					}
				}
			}
			catch (System.Exception e)
			{
				errors = true;
				errorMsg = e.Message;
			}
			// processed is true only when every file has uploaded set, including files marked in
			// earlier calls. An empty list also gives true.
			processed = files.Where(u => !u.uploaded).Select(p => p).Count() == 0;
			return status;
		}

	}
}

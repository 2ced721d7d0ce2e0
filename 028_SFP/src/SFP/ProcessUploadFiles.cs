/*
 * Shows a modal progress window that uploads every client in Globals.Instance.fileUploadList to
 * the portal on a BackgroundWorker thread. Load optionally prepares signable documents, decides
 * whether progress is reported, and starts the worker. DoWork resolves each client to a portal
 * client through a loop of dialogs, runs each dialog on the UI thread via Invoke, uploads the
 * files, and in signable mode also checks identity verification, handles name collisions, debits a
 * token and sends notifications. RunWorkerCompleted saves unprocessed items, exports the report
 * and closes the form. The _exit field is written on both threads and returned by Execute once the
 * dialog closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;
using System.Windows.Forms;
using System.Xml.Serialization;
using ApiServices;
using ApiServices.Models;
using MVCWEBAPI.Models;
using SFP.controls.Forms;
using SFP.controls.wizard;
using GalvaNex;
using SignableFormsCommon;

namespace SFP
{
	public class ProcessUploadFiles : Form
	{
		/// <summary>
		/// Result code returned by Execute. UserCancelled ends the dialog loop, and
		/// InsufficientPortalSpace or KBAFailed ends the whole client loop in DoWork.
		/// </summary>
		public ExitCode _exit = ExitCode.Success;

		private IContainer components = null;

		private ProgressBar progressBar1;

		private Label label1;

		private Label lblItem;

		private Label label3;

		private Label lblTotal;

		private Label label5;

		private BackgroundWorker backgroundWorker1;

		private Button button1;

		public ProcessUploadFiles()
		{
			InitializeComponent();
		}

		/// <summary>
		/// ShowDialog blocks until Close runs, either in RunWorkerCompleted or on Load's failure
		/// path, so _exit is final when it is read here.
		/// </summary>
		public static ExitCode Execute()
		{
			using (ProcessUploadFiles processUploadFiles = new ProcessUploadFiles())
			{
				processUploadFiles.ShowDialog();
				return processUploadFiles._exit;
			}
		}

		/// <summary>
		/// Runs on the UI thread before the worker starts. Any exception from signable-document
		/// processing cancels the whole run before any upload begins.
		/// </summary>
		private void ProcessOrganizers_Load(object sender, EventArgs e)
		{
			Globals instance = Globals.Instance;
			if (Globals.Instance.FileUploadXmlObject?.DoSignableFormUpload ?? false)
			{
				// This line sits outside the try, and First and Last throw on empty sequences, so
				// the list needs at least one client and that client needs at least one file.
				SignableDocumentProcessor signableDocumentProcessor = new SignableDocumentProcessor(instance.AcctNum, instance.FileUploadXmlObject.SignableDocumentMetadataXMLPath, instance.fileUploadList.First().files.Last().filePath);
				try
				{
					signableDocumentProcessor.ProcessFiles();
				}
				catch (Exception)
				{
					_exit = ExitCode.UserCancelled;
					// BeginInvoke posts the close so it runs after Load returns instead of inside
					// it.
					BeginInvoke(new Action(() => Close()));
					return;
				}
			}
			// The comparison is case-insensitive because of ToLower. DoWork checks the same value
			// before calling ReportProgress, which throws when WorkerReportsProgress is false.
			string text = CurrentPortalData.Instance.StorageLocation.ToLower();
			if (text == "amazon")
			{
				backgroundWorker1.WorkerReportsProgress = false;
				progressBar1.Visible = false;
			}
			else
			{
				backgroundWorker1.WorkerReportsProgress = true;
				progressBar1.Visible = true;
			}
			backgroundWorker1.RunWorkerAsync();
			Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath);
		}

		/// <summary>
		/// Runs on a worker thread. Every dialog and message box goes through Invoke, which blocks
		/// until the delegate finishes, so captured locals such as clientPath, nextDialog, pClient
		/// and bsendEmail are updated before the loop reads them again.
		/// </summary>
		private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
		{
			Globals globals = Globals.Instance;
			for (int i = 0; i < Globals.Instance.fileUploadList.Count(); i++)
			{
				Client tClient = Globals.Instance.fileUploadList[i];
				// Cancellation is checked before each client. ProcessCancel marks this client and
				// every later one as failed.
				if (backgroundWorker1.CancellationPending)
				{
					ProcessCancel(i);
					return;
				}
				bool bpClientExists = false;
				NextDialog nextDialog = NextDialog.FolderList;
				// The first lookup may match on a linked SSN. If a client is found, the loop
				// starts at folder choice or the signable path; otherwise it starts at client
				// creation.
				PortalClient pClient = ClientFinder.FindClient(useLinkedSSN: true, tClient);
				if (pClient != null)
				{
					bpClientExists = true;
					// The portal record is refreshed from local data only when there is no alias
					// and no link SSN, and either the SSN differs or the portal email is empty.
					if (string.IsNullOrWhiteSpace(tClient.aliasClientPortalName) && string.IsNullOrEmpty(tClient.linkSSN) && (pClient.encrytedSSN != tClient.encryptedSSN || string.IsNullOrEmpty(pClient.email)))
					{
						tClient.UpdateClient(pClient);
					}
					if (!(globals.FileUploadXmlObject?.DoSignableFormUpload ?? false))
					{
						nextDialog = NextDialog.FolderList;
					}
					else
					{
						nextDialog = NextDialog.UploadSignableDocument;
					}
				}
				else
				{
					nextDialog = NextDialog.CreateClient;
				}
				string clientPath = string.Empty;
				bool bsendEmail = false;
				bool createdNewClient = false;
				// State transitions work as follows. FolderList with no selection goes to
				// SelectClient. A cancelled CreateClient goes to SelectClient, and a successful
				// one goes to FolderList or UploadSignableDocument. SelectClient with no pick goes
				// to CreateClient. A confirmed pick goes forward, and a declined one shows the
				// list again. The loop exits once a path is set, the client has errors, or the
				// user cancels.
				while (clientPath == string.Empty && !tClient.errors && _exit != ExitCode.UserCancelled)
				{
					switch (nextDialog)
					{
					case NextDialog.FolderList:
						Invoke(new Action(delegate
						{
							using PortalFolderList portalFolderList = new PortalFolderList(pClient);
							portalFolderList.ShowDialog();
							_exit = portalFolderList._exit;
							bsendEmail = portalFolderList._bSendEmail;
							clientPath = portalFolderList._selectedPath;
							if (clientPath == string.Empty)
							{
								nextDialog = NextDialog.SelectClient;
							}
						}));
						break;
					case NextDialog.CreateClient:
						Invoke(new Action(delegate
						{
							using CreateClientPortal createClientPortal = new CreateClientPortal(tClient);
							createClientPortal.ShowDialog();
							if (createClientPortal._exit == ExitCode.UserCancelled)
							{
								nextDialog = NextDialog.SelectClient;
							}
							else
							{
								tClient.email = createClientPortal._tClient.email;
								if (!(globals.FileUploadXmlObject?.DoSignableFormUpload ?? false))
								{
									tClient.IsConnectUser = false;
								}
								else
								{
									tClient.IsConnectUser = true;
								}
								tClient.CreateClient();
								// After creation, the lookup does not use the linked SSN.
								pClient = ClientFinder.FindClient(useLinkedSSN: false, tClient);
								if (pClient != null)
								{
									bpClientExists = true;
									if (!(globals.FileUploadXmlObject?.DoSignableFormUpload ?? false))
									{
										nextDialog = NextDialog.FolderList;
									}
									else
									{
										nextDialog = NextDialog.UploadSignableDocument;
									}
									// Passed to SendSignatureUploadEmail so the notification knows
									// the client was just created.
									createdNewClient = true;
								}
								else
								{
									tClient.errorMsg = "Error creating SFP client.";
								}
							}
						}));
						break;
					case NextDialog.SelectClient:
						Invoke(new Action(delegate
						{
							using PortalClientList portalClientList = new PortalClientList(bpClientExists);
							portalClientList.ShowDialog();
							_exit = portalClientList._exit;
							if (portalClientList._pClient == null)
							{
								nextDialog = NextDialog.CreateClient;
							}
							else
							{
								string arg = portalClientList._pClient.first + " " + portalClientList._pClient.last;
								string arg2 = tClient.first + " " + tClient.last;
								string text = $"Do you want to associate '{arg2}' to '{arg}'?";
								if (MessageBox.Show(text, "Create SFP Client", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
								{
									pClient = portalClientList._pClient;
									// Replaces any existing *.ddmpsp marker files with one empty
									// file named after the chosen portal client. This only happens
									// if the document folder already exists.
									if (Directory.Exists(tClient.ddmDocumentPath))
									{
										foreach (string path in Directory.EnumerateFiles(tClient.ddmDocumentPath, "*.ddmpsp"))
										{
											File.Delete(path);
										}
										if (!Directory.Exists(tClient.ddmDocumentPath))
										{
											Directory.CreateDirectory(tClient.ddmDocumentPath);
										}
										File.WriteAllText(Path.Combine(tClient.ddmDocumentPath, pClient.portalName + ".ddmpsp"), string.Empty);
									}
									bpClientExists = true;
									if (!(globals.FileUploadXmlObject?.DoSignableFormUpload ?? false))
									{
										nextDialog = NextDialog.FolderList;
									}
									else
									{
										nextDialog = NextDialog.UploadSignableDocument;
									}
								}
							}
						}));
						break;
					case NextDialog.UploadSignableDocument:
						// Sets the destination without showing a dialog. For portal name "abc" the
						// path is "abc\AFF\SignableDocuments\".
						clientPath = pClient.portalName + "\\AFF\\SignableDocuments\\";
						break;
					}
					// A cancel from any dialog leaves the loop at once, before the while condition
					// is rechecked.
					if (_exit == ExitCode.UserCancelled)
					{
						break;
					}
				}
				// Clients with errors or no destination get no uploads.
				if (tClient.errors || !(clientPath != string.Empty))
				{
					continue;
				}
				if (globals.FileUploadXmlObject?.DoSignableFormUpload ?? false)
				{
					// Signable mode treats files[0] as the PDF and files[1] as the metadata, so at
					// least two files are required.
					ClientFile clientFile = tClient.files[0];
					string pdfName = Path.GetFileName(clientFile.filePath);
					ClientFile clientFile2 = tClient.files[1];
					string metadataName = Path.GetFileName(clientFile2.filePath);
					CheckKBAStatus checkKBAStatus = new CheckKBAStatus();
					// The KBA check uses the decrypted SSN and an empty user id. On failure the
					// file loop below stops before its first file, and the client loop then ends.
					checkKBAStatus.SSN = Utility.DecryptSSN(tClient.encryptedSSN);
					checkKBAStatus.UserId = "";
					CheckKBAStatus systemCheckParameter = checkKBAStatus;
					if (ApiOperations.HasFailedKBA(systemCheckParameter))
					{
						string text = "The number of identification attempts in a year has been exceeded for this client.\n\nThe signable document will not be uploaded and will need to be signed in person.";
						Invoke((Action)delegate
						{
							MessageBox.Show(text, "ID Verification Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
						});
						_exit = ExitCode.KBAFailed;
					}
					else
					{
						// A non-empty Item1 signals a name collision. Item1 becomes the metadata
						// copy key and Item2 the PDF copy key. Item2 must contain a dot; for
						// "Return_2.pdf" the name passed on is "Return_2".
						Tuple<string, string> tuple = global::SFP.classes.WebApi.DetermineSignableDocumentKeyOverrides(clientPath, metadataName, pdfName);
						if (!string.IsNullOrEmpty(tuple.Item1))
						{
							SignableDocumentProcessor.ModifyMetadataName(clientFile.filePath, tuple.Item2.Substring(0, tuple.Item2.IndexOf('.')));
							clientFile2.OverrideCopyKey = tuple.Item1;
							clientFile.OverrideCopyKey = tuple.Item2;
							Invoke((Action)delegate
							{
								MessageBox.Show("This file name already exists in SFP.\nThe signable document will be displayed with the following name:\n\n" + clientFile2.OverrideCopyKey.Substring(0, clientFile2.OverrideCopyKey.IndexOf('.')), "File Already Exist", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
							});
						}
					}
				}
				// Converts any message recorded during client resolution into the errors flag.
				if (!string.IsNullOrEmpty(tClient.errorMsg))
				{
					tClient.errors = true;
				}
				// num counts files 1-based out of num2. For example, 1 of 8 gives 12.5, and
				// rounding to even makes it 12; 3 of 8 gives 37.5, which becomes 38.
				int num = 1;
				decimal num2 = tClient.files.Count();
				using (List<ClientFile>.Enumerator enumerator2 = tClient.files.GetEnumerator())
				{
					while (enumerator2.MoveNext())
					{
						ClientFile file = enumerator2.Current;
						if (backgroundWorker1.CancellationPending)
						{
							ProcessCancel(i);
							break;
						}
						if (_exit == ExitCode.KBAFailed)
						{
							break;
						}
						ExitCode exitCode = ExitCode.Success;
						// The upload runs on the UI thread, and its result comes back through the
						// captured exitCode.
						Invoke((Action)delegate
						{
							exitCode = tClient.UploadFile(clientPath, file, pClient, bsendEmail, SFPFileType.OtherFile);
						});
						if (exitCode == ExitCode.InsufficientPortalSpace)
						{
							_exit = ExitCode.InsufficientPortalSpace;
							break;
						}
						// When storage is "amazon", progress is not reported, matching the setting
						// made in Load.
						string text2 = CurrentPortalData.Instance.StorageLocation.ToLower();
						if (text2 == "amazon")
						{
							continue;
						}
						int value = Convert.ToInt32(Math.Round((decimal)Convert.ToInt32(num) / num2 * 100.0m, 0, MidpointRounding.ToEven));
						backgroundWorker1.ReportProgress(value);
						num++;
					}
				}
				// Both of these codes stop processing for all remaining clients.
				if (_exit == ExitCode.InsufficientPortalSpace || _exit == ExitCode.KBAFailed)
				{
					break;
				}
				// processed is true when no file is left un-uploaded, which includes an empty file
				// list. Otherwise partiallyProcessed records whether at least one file went up.
				tClient.processed = tClient.files.Where((ClientFile u) => !u.uploaded).Select((ClientFile p) => p).Count() == 0;
				if (!tClient.processed)
				{
					tClient.partiallyProcessed = tClient.files.Where((ClientFile u) => u.uploaded).Select((ClientFile p) => p).Count() > 0;
					continue;
				}
				// Token debit and notifications happen only in signable mode after every file has
				// been uploaded.
				if (!(globals.FileUploadXmlObject?.DoSignableFormUpload ?? false))
				{
					continue;
				}
				try
				{
					// Debits one token. The response text is searched for three markers; each one
					// shows its own message and sets flag.
					uint newTokenBalance = 1u;
					string text3 = global::SFP.classes.WebApi.DebitSignableFormsToken(newTokenBalance);
					bool flag = false;
					if (text3.Contains("INVALID LOGIN"))
					{
						Invoke((Action)delegate
						{
							MessageBox.Show("An incorrect account number, e-File password, or SFP account information was entered.\n\nThe signable document will not be uploaded.", "Invalid SFP Login or Account", MessageBoxButtons.OK, MessageBoxIcon.Hand);
						});
						flag = true;
					}
					else if (text3.Contains("PURCHASE EXCEEDS AVAILABLE"))
					{
						Invoke((Action)delegate
						{
							MessageBox.Show("There are insufficient tokens available for the given Account for this document to be signed through SFP.", "Insufficient eSign Tokens", MessageBoxButtons.OK, MessageBoxIcon.Hand);
						});
						flag = true;
					}
					else if (text3.Contains("EROMISSING"))
					{
						Invoke((Action)delegate
						{
							MessageBox.Show("Please go to the ERO screen and verify the account number and/or EF passsword.", "Verify ERO information", MessageBoxButtons.OK, MessageBoxIcon.Hand);
						});
						flag = true;
					}
					// Rolls back the uploaded files by deleting each one by key. For domain "d",
					// path "abc\AFF\SignableDocuments\" and file "x.pdf", the key is
					// "firms/d/Users/Clients/abc/AFF/SignableDocuments/x.pdf". OverrideCopyKey is
					// used as the name when it is set. The throw then reaches the
					// InvalidOperationException handler below.
					if (flag)
					{
						IntPtr pBase = IntPtr.Zero;
						ApiOperations.SetBaseApiCall(pBase, Globals.Instance.ApiUrl, Globals.Instance.AcctNum.ToString(), Globals.Instance.UserName, Globals.Instance.Preparer);
						foreach (ClientFile item in tClient.files.Where((ClientFile f) => f.uploaded))
						{
							string text4 = string.IsNullOrEmpty(item.OverrideCopyKey) ? Path.GetFileName(item.filePath) : item.OverrideCopyKey;
							string pPath = "\\" + CurrentPortalData.Instance.DomainName + "\\Users\\Clients\\" + clientPath;
							RenameDeleteCreateContentModel clientParameter = new RenameDeleteCreateContentModel("firms" + pPath.Replace("\\", "/") + text4, "", "", text4, "", "");
							ApiOperations.S3DeleteFile(clientParameter);
						}
						throw new InvalidOperationException();
					}
					global::SFP.classes.WebApi.PushSignatureDocumentUploadNotification(pClient.ID);
					if (!string.IsNullOrEmpty(pClient.email))
					{
						// The document name is the first file's name without its extension, cut at
						// its first dot. For example, "Return.Form.pdf" becomes "Return". The name
						// must contain a dot.
						string text5 = Path.GetFileNameWithoutExtension(tClient.files.First().filePath);
						text5 = text5.Substring(0, text5.IndexOf('.'));
						global::SFP.classes.WebApi.SendSignatureUploadEmail(pClient, createdNewClient, text5);
					}
				}
				catch (InvalidOperationException)
				{
					// Marks the client as failed and every file as not uploaded, then moves on to
					// the next client with _exit set to UnknownError.
					classes.Logger.Instance.Log("Insufficient tokens or invalid credentials.");
					_exit = ExitCode.UnknownError;
					tClient.errors = true;
					tClient.errorMsg = "Insufficient eSign tokens or invalid credentials.";
					foreach (ClientFile file2 in tClient.files)
					{
						file2.uploaded = false;
					}
				}
				catch (Exception ex)
				{
					// Any other failure happens after the upload, so only a message is shown and
					// the client stays processed.
					Invoke((Action)delegate
					{
						MessageBox.Show("Error sending signature document upload notification.  The document was uploaded.\n\n" + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
					});
				}
			}
		}

		/// <summary>
		/// Cancels from the given index to the end of the list, then exports the report while
		/// leaving _exit set to UserCancelled.
		/// </summary>
		private void ProcessCancel(int index)
		{
			_exit = ExitCode.UserCancelled;
			for (int i = index; i < Globals.Instance.fileUploadList.Count(); i++)
			{
				Globals.Instance.fileUploadList[i].errors = true;
				Globals.Instance.fileUploadList[i].errorMsg = "Process cancelled by user";
			}
			ExportReport(bSetExitCode: false);
		}

		/// <summary>
		/// Raised on the UI thread by ReportProgress, with values from 0 to 100 calculated in
		/// DoWork.
		/// </summary>
		private void backgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			progressBar1.Value = e.ProgressPercentage;
			Text = "Uploading to SecureFilePro - " + e.ProgressPercentage.ToString() + " % Complete";
		}

		/// <summary>
		/// Runs on the UI thread after DoWork returns or throws; e.Error holds any unhandled
		/// exception. Closing here ends the ShowDialog call in Execute.
		/// </summary>
		private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			Cursor = Cursors.Default;
			if (e.Error != null)
			{
				MessageBox.Show("Unknown error encountered while uploading files: " + e.Error.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				classes.Logger.Instance.Log("Error uploading files: " + e.Error.Message + " " + e.Error.StackTrace.Replace("\n", "").Replace("\r", ""));
				_exit = ExitCode.UnknownError;
			}
			if (Globals.Instance.batchType == BatchType.Organizers || Globals.Instance.batchType == BatchType.FileUploadSilent)
			{
				try
				{
					Globals.Instance.SaveUnproccessedToFile();
				}
				catch (Exception ex2)
				{
					MessageBox.Show("Error saving unprocessed items: " + ex2.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
					_exit = ExitCode.UnknownError;
				}
			}
			ExportReport(bSetExitCode: false);
			if (_exit == ExitCode.InsufficientPortalSpace)
			{
				MessageBox.Show("You do not have enough space remaining in your SFP account to upload the selected files.  Log in to your SFP account at https://" + CurrentPortalData.Instance.DomainName + ".fileportal.example to purchase more space.", "Portal Storage Exceeded", MessageBoxButtons.OK, MessageBoxIcon.Hand);
			}
			Close();
		}

		/// <summary>
		/// A failed export only shows a message. Every call in this class passes false, so export
		/// failures leave _exit unchanged.
		/// </summary>
		private void ExportReport(bool bSetExitCode)
		{
			try
			{
				new statusReport().ExportFileUploadReport();
			}
			catch (Exception ex)
			{
				MessageBox.Show("Error exporting status report: " + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				if (bSetExitCode)
				{
					_exit = ExitCode.ErrorExportingReport;
				}
			}
		}

		/// <summary>
		/// CancelAsync only sets CancellationPending. DoWork sees it between clients or between
		/// files, not while a dialog or an upload is running.
		/// </summary>
		private void button1_Click(object sender, EventArgs e)
		{
			DialogResult dialogResult = MessageBox.Show("Are you sure you want to cancel?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
			if (dialogResult == DialogResult.Yes)
			{
				backgroundWorker1.CancelAsync();
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// WorkerSupportsCancellation must be true for CancelAsync to work. The Load handler later
		/// overrides WorkerReportsProgress, and the count labels start hidden.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(ProcessUploadFiles));
			this.progressBar1 = new System.Windows.Forms.ProgressBar();
			this.label1 = new System.Windows.Forms.Label();
			this.lblItem = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.lblTotal = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
			this.button1 = new System.Windows.Forms.Button();
			base.SuspendLayout();
			this.progressBar1.ForeColor = System.Drawing.Color.DarkGreen;
			this.progressBar1.Location = new System.Drawing.Point(12, 25);
			this.progressBar1.Name = "progressBar1";
			this.progressBar1.Size = new System.Drawing.Size(329, 23);
			this.progressBar1.TabIndex = 0;
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(30, 9);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(62, 13);
			this.label1.TabIndex = 5;
			this.label1.Text = "Processing ";
			this.label1.Visible = false;
			this.lblItem.AutoSize = true;
			this.lblItem.Location = new System.Drawing.Point(99, 9);
			this.lblItem.Name = "lblItem";
			this.lblItem.Size = new System.Drawing.Size(13, 13);
			this.lblItem.TabIndex = 6;
			this.lblItem.Text = "0";
			this.lblItem.Visible = false;
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(137, 9);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(19, 13);
			this.label3.TabIndex = 7;
			this.label3.Text = "of ";
			this.label3.Visible = false;
			this.lblTotal.AutoSize = true;
			this.lblTotal.Location = new System.Drawing.Point(163, 9);
			this.lblTotal.Name = "lblTotal";
			this.lblTotal.Size = new System.Drawing.Size(34, 13);
			this.lblTotal.TabIndex = 8;
			this.lblTotal.Text = "2000 ";
			this.lblTotal.Visible = false;
			this.label5.AutoSize = true;
			this.label5.Location = new System.Drawing.Point(204, 8);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(34, 13);
			this.label5.TabIndex = 9;
			this.label5.Text = "items.";
			this.label5.Visible = false;
			this.backgroundWorker1.WorkerReportsProgress = true;
			this.backgroundWorker1.WorkerSupportsCancellation = true;
			this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(backgroundWorker1_DoWork);
			this.backgroundWorker1.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(backgroundWorker1_ProgressChanged);
			this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(backgroundWorker1_RunWorkerCompleted);
			this.button1.Location = new System.Drawing.Point(131, 71);
			this.button1.Name = "button1";
			this.button1.Size = new System.Drawing.Size(75, 23);
			this.button1.TabIndex = 11;
			this.button1.Text = "&Cancel";
			this.button1.UseVisualStyleBackColor = true;
			this.button1.Click += new System.EventHandler(button1_Click);
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(353, 106);
			base.Controls.Add(this.button1);
			base.Controls.Add(this.label5);
			base.Controls.Add(this.lblTotal);
			base.Controls.Add(this.label3);
			base.Controls.Add(this.lblItem);
			base.Controls.Add(this.label1);
			base.Controls.Add(this.progressBar1);
			base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			base.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			base.Name = "ProcessUploadFiles";
			base.ShowIcon = false;
			base.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Sending Files";
			base.Load += new System.EventHandler(ProcessOrganizers_Load);
			base.ResumeLayout(false);
			base.PerformLayout();
		}
	}
}

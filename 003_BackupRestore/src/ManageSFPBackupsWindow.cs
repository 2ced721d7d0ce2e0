/*
 * Lists the one-time database backups kept in the firm's Recovery folder of an S3 bucket and
 * deletes the ones the user checks. On load, a background task lists the manifest keys, downloads
 * each manifest archive into a temp folder and extracts its Manifest.xml into a
 * BackupSpecification. It then fills the list on the UI thread through BeginInvoke. Sizes come
 * from a second listing of the data archives, matched by name in FormatFileSize. Deleting removes
 * both keys of each checked backup, reports each successful removal to the API, then clears the
 * list and reruns the load handler.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using ApiServices;
using ApiServices.Models;
using BackupRestore.Properties;
using BackupRestore.SFP;

using ObroLin;

namespace BackupRestore
{
	public partial class ManageSFPBackupsWindow : Form
	{
		/// <summary>
		/// Supplies the S3 credentials, the bucket and the domain name used in every key prefix, so
		/// it must be set before Load runs.
		/// </summary>
		private UserAuthentication AuthenticatedUser = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="ManageSFPBackupsWindow"/> class.
		/// </summary>
		public ManageSFPBackupsWindow(UserAuthentication authenticatedUser)
		{
			InitializeComponent();
			Icon = Resources.Belritec_Backup;

			AuthenticatedUser = authenticatedUser;
		}

		#region Event Handlers

		/// <summary>
		/// Handles the Load event of the ManageSFPBackupsWindow control.
		/// </summary>
		private void ManageSFPBackupsWindow_Load(object sender, EventArgs args)
		{
			// Stays disabled until the background task re-enables it, so Delete cannot act on a
			// half-filled list.
			Cursor = Cursors.WaitCursor;
			Enabled = false;

			Task.Factory.StartNew(() =>
			{
				// Shared fixed temp folder, which the finally block deletes recursively.
				var downloadDir = Path.Combine(Path.GetTempPath(), "SFPDownload");

				try
				{
					#region Setup

					Directory.CreateDirectory(downloadDir);

					S3Utilities utility = new S3Utilities(AuthenticatedUser.S3TempCredentials, AuthenticatedUser.BucketName);
					var objectKeys = utility.GetS3KeyList(@"firms/" + AuthenticatedUser.DomainName + @"/Recovery/D" + CommonProperties.LastTwoOfTaxYear + "_DB_MANIFEST");
					// Keys containing AUTO are dropped, leaving only one-time backups.
					var onTimeBackups = objectKeys.Where(k => !k.Contains("AUTO")).ToList();

					// Broader prefix with the manifests removed, leaving the data archives whose
					// sizes FormatFileSize reads.
					var totalSizeData = utility.GetS3KeyDetailList(@"firms/" + AuthenticatedUser.DomainName + @"/Recovery/D" + CommonProperties.LastTwoOfTaxYear + "_DB_")
						.Where(k => !k.FolderS3Key.Contains("MANIFEST")).ToList();

					var downloadFileInfo = onTimeBackups.Select(k => new UploadDownloadFileInfo()
					{
						S3Key = k,
						FilePath = Path.Combine(downloadDir, k.Substring(k.LastIndexOf('/') + 1))
					}).ToList();

					utility.DownloadFiles(downloadFileInfo);

					// A single failed download aborts the whole load through the catch block.
					if (downloadFileInfo.Any(f => f.Result == TransmissionResultState.RESULT_FAILURE))
						throw new Exception("One or more specification files failed to download.");

					List<BackupSpecification> specifications = new List<BackupSpecification>();
					var fileInfo = onTimeBackups.Select(k => Path.Combine(downloadDir, k.Substring(k.LastIndexOf('/') + 1)));

					#endregion

					// Each manifest is extracted into its own subfolder named after the archive
					// without its extension, so Manifest.xml files don't overwrite each other.
					foreach (var manifestZipInfo in fileInfo)
					{
						// Unzip the manifest to the temp folder.
						SevenZipOperations.ExtractItems(false, false, manifestZipInfo, "Manifest.xml",
							Path.Combine(downloadDir, Path.GetFileNameWithoutExtension(manifestZipInfo)),
							SevenZipOperations.OverwriteMode.OVERWRITE_MODE_OVERWRITE_SILENT, true);

						BackupSpecification specification = BackupSpecification.Deserialize(
							Path.Combine(downloadDir, Path.GetFileNameWithoutExtension(manifestZipInfo), "Manifest.xml"));

						// deleteButton_Click uses this rebuilt S3 key, and also derives the data
						// archive's key from it.
						specification.SFPZipFileName = @"firms/" + AuthenticatedUser.DomainName + @"/Recovery/" + Path.GetFileName(manifestZipInfo);
						specification.BackupFileSize = FormatFileSize(manifestZipInfo, totalSizeData);
						specifications.Add(specification);
					}

					// Done, add the backups to the list.
					BeginInvoke((Action)(() =>
					{
						// Controls are touched only inside BeginInvoke, on the UI thread.
						foreach (var spec in specifications)
						{
							backupView.Items.Add(new ListViewItem(new string[]
							{
								spec.BackupDescription,
								spec.BackupDateTime.ToString(),
								spec.BackupFileSize
							}) {Tag = spec});
						}

						Cursor = Cursors.Arrow;
						Enabled = true;
					}));
				}
				catch (Exception ex)
				{
					CommonOperations.RecordBackupError(false, ex);

					BeginInvoke((Action)(() =>
					{
						MessageBox.Show("An error occurred while attempting to load the one-time backups stored on SFP.\n\n" +
										"This window will close.", "Unable to Load SFP One-Time Backups", MessageBoxButtons.OK,
							MessageBoxIcon.Error);
						Close();
					}));
				}
				finally
				{
					// Runs whether the load succeeded or failed, so the downloaded manifests never
					// persist.
					Directory.Delete(downloadDir, true);

					BeginInvoke((Action)(() =>
					{
						Cursor = Cursors.Arrow;
						Enabled = true;
					}));
				}
			});
		}

		/// <summary>
		/// Formats the file size based on the byte value of the backup zip file.
		/// </summary>
		private string FormatFileSize(string zipPath, List<S3Utilities.S3FolderDetailList> detailFileNames)
		{
			// A manifest named X_DB_MANIFEST_Y is matched to the data archive X_DB_Y.
			var zipName = Path.GetFileName(zipPath).Replace("_DB_MANIFEST", "_DB");
			var detailName = detailFileNames.FirstOrDefault(x => Path.GetFileName(x.FolderS3Key) == zipName);
			// With no matching data archive, the size column is left blank.
			if (detailName == null)
				return string.Empty;
			string[] sizes = { "B", "KB", "MB", "GB" };

			decimal len = detailName.size;
			int order = 0;
			// The loop always divides at least once, so B is never shown, and each step rounds to
			// two decimals. For example, 500 bytes gives 0.49 KB, and 3221225472 bytes goes
			// 3145728 KB, then 3072 MB, then 3 GB. The loop stops at GB.
			do
			{
				len = decimal.Round(len / 1024, 2);
				order++;
			} while (len > 1024 && order < sizes.Length - 1);

			return $"{len.ToString()} {sizes[order]}";
		}

		/// <summary>
		/// Handles the Click event of the helpButton control.
		/// </summary>
		private void helpButton_Click(object sender, EventArgs e)
		{
			// Opens the help file in the Help folder one level above the initial working
			// directory, at topic 11462.
			Help.ShowHelp(this, Path.Combine(Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, "..\\")), "Help", "BelritecHlp.chm"), HelpNavigator.TopicId, "11462");
		}

		/// <summary>
		/// Handles the Click event of the deleteButton control.
		/// </summary>
		private void deleteButton_Click(object sender, EventArgs e)
		{
			try
			{
				// Any checked?
				if (!backupView.Items.Cast<ListViewItem>().Any(i => i.Checked))
				{
					MessageBox.Show("You must have checked at least one backup in order to delete any.", "No Backups Checked",
						MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				// Confirm again
				DialogResult response = MessageBox.Show("Once deleted, these backups are gone for good.\n\nAre you sure you want to delete them?",
										"Confirm Backup Deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
				if (response == DialogResult.No)
					return;

				// Get the checked backups
				var foldersToDelete = backupView.Items.Cast<ListViewItem>().Where(i => i.Checked).Select(s => s.Tag).Cast<BackupSpecification>();

				// Each checked item's Tag is the BackupSpecification stored at load, and every
				// backup yields two keys.
				var filesToDelete = new List<DeleteFileInfo>();

				foreach (var specification in foldersToDelete)
				{
					// Add metadata & zip deletion.
					filesToDelete.Add(new DeleteFileInfo { S3Key = specification.SFPZipFileName });
					// Removing MANIFEST_ turns …_DB_MANIFEST_X into the data archive key …_DB_X.
					filesToDelete.Add(new DeleteFileInfo { S3Key = specification.SFPZipFileName.Replace("MANIFEST_", string.Empty) });
				}

				S3Utilities utility = new S3Utilities(AuthenticatedUser.S3TempCredentials, AuthenticatedUser.BucketName);
				utility.DeleteFiles(filesToDelete);

				foreach (var file in filesToDelete.Where(f => f.Result == TransmissionResultState.RESULT_SUCCESS))
				{
					// Only successful S3 deletions are reported. For firms/dom/Recovery/f.zip,
					// this gives /dom/Recovery/ as the folder, and f.zip is passed separately.
					var ConstructDir = file.S3Key.Substring(file.S3Key.IndexOf("/"));
					ConstructDir = ConstructDir.Substring(0, ConstructDir.LastIndexOf("/") + 1);

					ApiOperations.S3DeleteFile(new RenameDeleteCreateContentModel(ConstructDir, null, null, Path.GetFileName(file.S3Key.Substring(file.S3Key.LastIndexOf('/') + 1)), null, null));
				}

				// Raised only after the successes have been reported, so partial deletions are
				// still recorded.
				if (filesToDelete.Any(f => f.Result == TransmissionResultState.RESULT_FAILURE))
					throw new Exception("One or more backups failed to delete.");
			}
			catch (Exception ex)
			{
				CommonOperations.RecordBackupError(false, ex);

				MessageBox.Show("Some of the checked backups may still exist in SFP.", "Error Deleting Backups",
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				// Also runs after the early returns for nothing checked or a No answer, so the
				// list reloads from S3 every time.
				backupView.Items.Clear();
				ManageSFPBackupsWindow_Load(this, null);
			}
		}

		#endregion

	}
}

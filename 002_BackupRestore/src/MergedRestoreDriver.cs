/*
 * Restores a merged backup by extracting selected items from each source archive with 7-Zip into
 * the application's setup, pricing, database, scheduler, data and DDM directories.
 * RestoreStepCount gives one main step plus one per selected category. PerformRestore then runs
 * the categories in a fixed order: setup files, system files, returns, DDM, custom files, custom
 * folders. Where every item of a category was selected, whole archive folders are extracted from
 * every source in list order. Otherwise only the listed items are extracted from each item's own
 * parent specifications. Any exception is passed to OnRestoreError instead of reporting
 * completion.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;

namespace BackupRestore
{
	public class MergedRestoreDriver : RestoreDriverBase
	{
		public RestoreSpecification RestoreSpecification { get; private set; }

		public MergedRestoreDriver(RestoreSpecification restoreSpecification) 
		{
			RestoreSpecification = restoreSpecification;
		}

		/// <summary>
		/// Counts one base step plus one for each category that has work. For example, with DDM
		/// included and only returns selected, the result is 1 + 1 + 1 = 3.
		/// </summary>
		public override int RestoreStepCount
		{
			get
			{
				int count = 1; //Main Restore
				if(RestoreSpecification.IncludeDDM != IncludeDDM.NO_DDM) count++;
				if(RestoreSpecification.BackupSetupFiles.Any()) count++;
				if(RestoreSpecification.BackupSystemFiles.Any()) count++;
				if(RestoreSpecification.BackupCustomFiles.Any()) count++;
				if(RestoreSpecification.BackupCustomFolders.Any()) count++;
				if (RestoreSpecification.BackupReturns.Any()) count++;

				return count;
			}
		}
		
		public override void PerformRestore()
		{
			try
			{
				// Extraction and Path.GetFullPath resolve relative paths against the current
				// directory, so the current directory is pinned to the initial working directory
				// before any step runs.
				Directory.SetCurrentDirectory(CommonProperties.InitialWorkingDirectory);

				// Materialized once so every "all items selected" branch walks the same source
				// list in the same order.
				IList<BackupSpecification> allSourceSpecifications = RestoreSpecification.SourceSpecifications.ToList();
				// Watcher polling stays suspended only while setup files are being overwritten. It
				// resumes right after the setup block.
				SuspendWatcherPolling();
				//If SetupFiles have been previously selected
				if (RestoreSpecification.BackupSetupFiles.Any())
				{
					InvokeReportRestoreProgress("Restoring setup files.");
					// The app config is taken from a single archive, the parent with the greatest
					// BackupDateTime. With two parents, the later one's zip is used.
					SetupFile appConfig = RestoreSpecification.BackupSetupFiles.FirstOrDefault(f => f.Type == SetupFileType.APP_CONFIG);
					
					if(appConfig != null)
					{
						BackupSpecification latest = null;
						foreach (BackupSpecification spec in appConfig.ParentSpecifications)
						{
							if (latest == null || latest.BackupDateTime < spec.BackupDateTime)
								latest = spec;
						}

						SevenZipOperations.ExtractItems(true, false, latest.ZipFilePath, @"CF\" + EnumToStringMapper.SetupFileTypeToFileName[SetupFileType.APP_CONFIG], CommonOperations.GetSetupFileDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);
						// Runs after the app config is overwritten so the tax setup data in memory
						// matches the restored file.
						CommonOperations.ReloadTaxSetupData();
					}

					//FOR INDIVIDUAL SCREEN SETUP
					SetupFile screenSetup = RestoreSpecification.BackupSetupFiles.FirstOrDefault(f => f.Type == SetupFileType.INDIVIDUAL_SCREEN_SETUP);
					
					if (screenSetup != null)
					{
						BackupSpecification latest = null;
						foreach (BackupSpecification spec in screenSetup.ParentSpecifications)
						{
							if (latest == null || latest.BackupDateTime < spec.BackupDateTime)
								latest = spec;
						}

						// Screen setup files go to a PER folder beside the initial working
						// directory, that is, one level above it.
						SevenZipOperations.ExtractItems(true, false, latest.ZipFilePath, @"PER\*", Path.GetFullPath(Path.Combine(CommonProperties.InitialWorkingDirectory, @"..\", @"PER")), SevenZipOperations.OverwriteMode.OVERWRITE, false);
					}
					
					// Full selection: CF and PR are extracted whole from every source in order, so
					// a later source overwrites files from an earlier one.
					if (RestoreSpecification.TotalSetupFileCount == RestoreSpecification.BackupSetupFiles.Count)
					{
						foreach (BackupSpecification spec in allSourceSpecifications)
						{
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"CF\*", Path.GetFullPath(Path.Combine(CommonOperations.GetSetupFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"PR\*", CommonOperations.GetPricingDataDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);

							// Wildcard setup items with no sub files have nothing to extract.
							// Their directory under the setup directory is created so it still
							// exists after the restore.
							foreach (SetupFile file in spec.BackupSetupFiles.Where(f => f.Type == SetupFileType.OTHER_SETUP_ITEM && f.SourceFileNames.First().EndsWith("*") && !f.SubFiles.Any()))
							{
								string newPath = Path.Combine(CommonOperations.GetSetupFileDirectory(), Path.GetDirectoryName(file.SourceFileNames.First()));

								if(!Directory.Exists(newPath))
									Directory.CreateDirectory(newPath);
							}
						}
					}
					else
					{
						// Partial selection: app config and screen setup were handled above and
						// pricing is handled next, so only the remaining setup files are extracted
						// here. Each name is prefixed with CF\ and taken from every parent in
						// order.
						foreach (SetupFile file in RestoreSpecification.BackupSetupFiles.Where(f =>
						{
							if (f.Type == SetupFileType.APP_CONFIG) return false;
							if (f.Type == SetupFileType.FEDERAL_PRICING || f.Type == SetupFileType.STATE_PRICING) return false;
							if (f.Type == SetupFileType.INDIVIDUAL_SCREEN_SETUP) return false;
							return true;
						}))
						{
							foreach (BackupSpecification spec in file.ParentSpecifications)
							{
								foreach (string srcFileName in file.SourceFileNames)
								{
									SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"CF\" + srcFileName, CommonOperations.GetSetupFileDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);
								}
							}
						}

						// Pricing files are stored under PR\ in the archive and go to the pricing
						// data directory, not the setup directory.
						foreach (SetupFile file in RestoreSpecification.BackupSetupFiles.Where(f => f.Type == SetupFileType.FEDERAL_PRICING || f.Type == SetupFileType.STATE_PRICING))
						{
							foreach (BackupSpecification spec in file.ParentSpecifications)
							{
								foreach (string srcFileName in file.SourceFileNames)
								{
									SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"PR\" + srcFileName, CommonOperations.GetPricingDataDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);
								}
							}
						}

						// Wildcard directory items are handled per source. Those with sub files
						// are extracted into the parent of the setup directory. Empty ones are
						// only created as directories.
						foreach (BackupSpecification spec in allSourceSpecifications)
						{
							foreach (SetupFile file in spec.BackupSetupFiles.Where(f => f.Type == SetupFileType.OTHER_SETUP_ITEM && f.SourceFileNames.First().EndsWith("*")))
							{
								if(file.SubFiles.Any())
									SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"CF\" + file.SourceFileNames.First(), Path.GetFullPath(Path.Combine(CommonOperations.GetSetupFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
								else
								{
									string newPath = Path.Combine(CommonOperations.GetSetupFileDirectory(), Path.GetDirectoryName(file.SourceFileNames.First()));

									if(!Directory.Exists(newPath))
										Directory.CreateDirectory(newPath);
								}
							}
						}
					}
				}
				ResumeWatcherPolling();

				if (RestoreSpecification.BackupSystemFiles.Any())
				{
					InvokeReportRestoreProgress("Restoring system files.");
					// Full selection: the scheduler folder and the DBF and acknowledgement/bank
					// folders are extracted whole from each source. The folders all land in the
					// parent of the database directory.
					if (RestoreSpecification.TotalSystemFileCount == RestoreSpecification.BackupSystemFiles.Count)
					{
						foreach (BackupSpecification spec in allSourceSpecifications)
						{
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, "SCHEDULE\\*", CommonOperations.GetSchedulerDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, "DBF\\*", Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), "..\\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"ACK\*", Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"Bank\*", Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"bankack\*", Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"BNK\*", Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, @"STATEACK\*", Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);

							// Empty OTHER_DBF_DIRECTORY entries yield nothing from extraction, so
							// their directory is created under the database directory.
							foreach (SystemFile file in spec.BackupSystemFiles.Where(f => f.Type == SystemFileType.OTHER_DBF_DIRECTORY && !f.SubFiles.Any()))
							{
								string newPath = Path.Combine(CommonOperations.GetDatabaseFileDirectory(), Path.GetDirectoryName(file.SourceFileNames.First()));

								if(!Directory.Exists(newPath))
									Directory.CreateDirectory(newPath);
							}
						}
					}
					else
					{
						// Scheduler entries live under SCHEDULE\ in the archive and are restored
						// to the scheduler directory.
						foreach (SystemFile file in RestoreSpecification.BackupSystemFiles.Where(f => f.Type == SystemFileType.SCHEDULER || f.Type == SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT))
						{
							foreach (BackupSpecification spec in file.ParentSpecifications)
							{
								foreach (string srcFileName in file.SourceFileNames)
								{
									SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, "SCHEDULE\\" + srcFileName, CommonOperations.GetSchedulerDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);
								}
							}
						}

						// All remaining system types except directory entries, which are handled
						// per source below.
						foreach (SystemFile file in RestoreSpecification.BackupSystemFiles.Where(f => f.Type != SystemFileType.SCHEDULER && f.Type != SystemFileType.SCHEDULER_BATCH_UPDATE_REPORT && f.Type != SystemFileType.OTHER_DBF_DIRECTORY))
						{
							foreach (BackupSpecification spec in file.ParentSpecifications)
							{
								foreach (string srcFileName in file.SourceFileNames)
								{
									// A name containing "*" is already a full archive path and is
									// extracted into the parent of the database directory. A plain
									// name such as "X.DBF" becomes "DBF\X.DBF" and goes straight
									// into the database directory.
									if (srcFileName.Contains("*"))
										SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, srcFileName, Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
									else
										SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, "DBF\\" + srcFileName, CommonOperations.GetDatabaseFileDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, false);
								}
							}
						}

						foreach (BackupSpecification spec in allSourceSpecifications)
						{
							foreach (SystemFile file in spec.BackupSystemFiles.Where(f => f.Type == SystemFileType.OTHER_DBF_DIRECTORY))
							{
								if(file.SubFiles.Any())
									SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, "DBF\\" + file.SourceFileNames.First(), Path.GetFullPath(Path.Combine(CommonOperations.GetDatabaseFileDirectory(), @"..\")), SevenZipOperations.OverwriteMode.OVERWRITE, true);
								else
								{
									string newPath = Path.Combine(CommonOperations.GetDatabaseFileDirectory(), Path.GetDirectoryName(file.SourceFileNames.First()));

									if (!Directory.Exists(newPath))
										Directory.CreateDirectory(newPath);
								}
							}
						}
					}
				}
				
				// The TotalReturnCount > 0 guard keeps an empty selection, where 0 == 0, from
				// extracting every return folder. With all returns selected, top-level folders 0
				// through 9 are extracted whole from each source.
				if (RestoreSpecification.TotalReturnCount == RestoreSpecification.BackupReturns.Count && RestoreSpecification.TotalReturnCount > 0)
				{
					InvokeReportRestoreProgress("Restoring Tax returns.");
					foreach (BackupSpecification spec in allSourceSpecifications)
					{
						for (int folder = 0; folder < 10; folder++)
						{
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, string.Format(@"{0}\*", folder), CommonOperations.GetCurrentDataDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, true);
						}
					}
				}
				else if (RestoreSpecification.BackupReturns.Any())
				{
					InvokeReportRestoreProgress("Restoring Tax returns.");
					// Each return is extracted on its own task from its parents in their listed
					// order, into Folder\HashedId under the data directory. The order across
					// returns is not fixed.
					Parallel.ForEach(RestoreSpecification.BackupReturns, (taxReturn) =>
					{
						foreach (BackupSpecification spec in taxReturn.ParentSpecifications)
						{
							SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, string.Format(@"{0}\{1}\*", taxReturn.Folder, taxReturn.HashedId), CommonOperations.GetCurrentDataDirectory(), SevenZipOperations.OverwriteMode.OVERWRITE, true);
						}
					});
				}

				if (RestoreSpecification.IncludeDDM != IncludeDDM.NO_DDM)
				{
					InvokeReportRestoreProgress("Restoring DDM.");
					// The source specifications come oldest first, so the newest is extracted
					// last and its client files win.
					foreach (BackupSpecification spec in RestoreSpecification.SourceSpecifications.Where(spec => spec.IncludeDDM != IncludeDDM.NO_DDM))
					{
						// Only sources that themselves included DDM are extracted, and only their
						// "Clients" entry, into the DDM archive path.
						SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, "Clients", CommonOperations.GetDDMArchivePath(), SevenZipOperations.OverwriteMode.OVERWRITE, true);
					}
				}

				if (RestoreSpecification.BackupCustomFiles.Any())
				{
					InvokeReportRestoreProgress("Restoring custom files.");
					// A custom file is always taken from its first parent specification only.
					foreach (CustomBackupEntry entry in RestoreSpecification.BackupCustomFiles)
					{
						// A renamed entry is stored in the archive under NewName. It is extracted
						// beside the target and then renamed back. With Source "d\a.txt", no
						// RestoreToPath, OriginalName "a.txt" and NewName "n1", the file is
						// extracted to "d\n1" and moved to "d\a.txt".
						if (entry.NewName != null)
						{
							string targetPath = null;
							if (entry.RestoreToPath == null)
								targetPath = Path.Combine(Path.GetDirectoryName(entry.Source), entry.OriginalName);
							else
								targetPath = Path.Combine(entry.RestoreToPath, entry.OriginalName);


							SevenZipOperations.ExtractItems(true, false, entry.ParentSpecifications.First().ZipFilePath, @"CustomFiles\" + entry.NewName, Path.GetDirectoryName(targetPath), SevenZipOperations.OverwriteMode.OVERWRITE, false);

							// File.Move fails when the destination exists, so an existing target
							// is deleted first.
							if (File.Exists(targetPath))
								File.Delete(targetPath);

							File.Move(Path.Combine(Path.GetDirectoryName(targetPath), entry.NewName), targetPath);
						}
						else
						{
							// Without a rename, the file is extracted under its original name into
							// RestoreToPath, or into the source's directory when RestoreToPath is
							// null.
							SevenZipOperations.ExtractItems(true, false, entry.ParentSpecifications.First().ZipFilePath, @"CustomFiles\" + entry.OriginalName, entry.RestoreToPath ?? Path.GetDirectoryName(entry.Source), SevenZipOperations.OverwriteMode.OVERWRITE, false);
						}
					}
				}
				

				if (RestoreSpecification.BackupCustomFolders.Any())
				{
					InvokeReportRestoreProgress("Restoring custom folders.");
					foreach (CustomBackupEntry entry in RestoreSpecification.BackupCustomFolders)
					{
						if (entry.NewName != null)
						{
							string targetPath = null;
							if (entry.RestoreToPath == null)
								targetPath = Path.Combine(Path.GetDirectoryName(entry.Source), entry.OriginalName);
							else
								targetPath = Path.Combine(entry.RestoreToPath, entry.OriginalName);

							// A folder may span several archives. Its parents come oldest first, so
							// the newest parent's contents overwrite the others.
							foreach (BackupSpecification spec in entry.ParentSpecifications)
							{
								SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, entry.NewName, Path.GetDirectoryName(targetPath), SevenZipOperations.OverwriteMode.OVERWRITE, true);

								using (Process process = new Process())
								{
									process.StartInfo.FileName = "xcopy.exe";
									// /e copies subdirectories, including empty ones, and /y
									// overwrites without asking. The trailing backslash marks the
									// destination as a directory so xcopy does not prompt for file
									// or directory.
									process.StartInfo.Arguments = "\"" + Path.Combine(Path.GetDirectoryName(targetPath), entry.NewName) + "\\*.*\" \"" + targetPath + "\\\" /e /y";
									process.StartInfo.UseShellExecute = false;
									process.StartInfo.CreateNoWindow = true;
									// Input is redirected and closed so xcopy cannot wait on a
									// prompt. Output is read to the end before WaitForExit so a
									// full output pipe cannot block the child.
									process.StartInfo.RedirectStandardInput = true;
									process.StartInfo.RedirectStandardOutput = true;
									process.Start();

									process.StandardInput.Close();
									process.StandardOutput.ReadToEnd();
									process.WaitForExit();
								}

							}

							// The NewName staging folder is removed recursively only after every
							// parent has been merged.
							Directory.Delete(Path.Combine(Path.GetDirectoryName(targetPath), entry.NewName), true);

						}
						else
						{
							// Without a rename, each parent is extracted directly into the
							// destination in order, so later parents overwrite earlier ones.
							foreach (BackupSpecification spec in entry.ParentSpecifications)
							{
								SevenZipOperations.ExtractItems(true, false, spec.ZipFilePath, entry.OriginalName, entry.RestoreToPath ?? Path.GetDirectoryName(entry.Source), SevenZipOperations.OverwriteMode.OVERWRITE, true);
							}
						}
					}
				}

				// The working directory is reset and completion is reported only when every step
				// succeeded. A failure skips both and goes to OnRestoreError.
				Directory.SetCurrentDirectory(CommonProperties.InitialWorkingDirectory);
				InvokeReportRestoreFinished();
			}
			catch (Exception e)
			{
				OnRestoreError(e);
			}
		}
	}
}

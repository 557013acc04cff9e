/*
 * Exports one list document item and, depending on settings, its earlier versions. ExportDocument
 * casts the item, asks ShouldExportItem whether to handle it and picks a zip or plain file writer.
 * It then writes each selected earlier version, then the current version, each optionally with
 * metadata from ExportData. Per-item state lives in shared fields of the partial class (result
 * code, status texts, sizes, counters); these are reset before each version and recorded through
 * WriteCompletedItem and AddOrUpdateItem. Item permissions are resolved on a background task,
 * whose result is awaited only when metadata is written.
 */
namespace ListExport
{
	public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
	{
		/// <summary>
		/// Joins the five diagnostic lines from ExportStrings, one per line. A failure while
		/// appending is logged rather than thrown.
		/// </summary>
		private string BuildDiagnosticsText()
		{
			System.Text.StringBuilder builder = null;
			try
			{
				builder = new System.Text.StringBuilder();
				builder.AppendLine(Common.ExportStrings.DiagnosticsLine1());
				builder.AppendLine(Common.ExportStrings.DiagnosticsLine2());
				builder.AppendLine(Common.ExportStrings.DiagnosticsLine3());
				builder.AppendLine(Common.ExportStrings.DiagnosticsLine4());
				builder.AppendLine(Common.ExportStrings.DiagnosticsLine5());
			}
			catch (System.Exception ex)
			{
				Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.ErrorCategory(), Common.ExportStrings.DiagnosticsFailedFormat(), ex.Message);
			}
			return builder.ToString();
		}

		/// <summary>
		/// Tries Uri.UnescapeDataString first. If that throws, the failure is logged with the input
		/// and HttpUtility.UrlDecode is tried. If the fallback also throws, the result is an empty
		/// string, so this method never throws.
		/// </summary>
		private string DecodeUrlSegment(string value)
		{
			string decoded = string.Empty;
			try
			{
				decoded = System.Uri.UnescapeDataString(value);
			}
			catch (System.Exception ex)
			{
				Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.ErrorCategory(), Common.ExportStrings.UrlDecodeFailedFormat(), value, ex.Message);
				try
				{
					decoded = System.Web.HttpUtility.UrlDecode(value);
				}
				catch (System.Exception)
				{
					decoded = string.Empty;
				}
			}
			return decoded;
		}

		/// <summary>
		/// Reads and writes the abortRequested field directly, with no locking or side effects.
		/// </summary>
		public bool IsAborted
		{
			get
			{
				return abortRequested;
			}
			set
			{
				abortRequested = value;
			}
		}

		/// <summary>
		/// Starts a fresh progress run: the item number and byte count go to zero, both timestamps
		/// take the current time, and the current source and target paths are cleared.
		/// </summary>
		private void ResetProgressCounters()
		{
			ItemNumber = 0;
			StartTime = System.DateTime.Now;
			LastActivity = System.DateTime.Now;
			exportedBytes = 0;
			currentSourcePath = string.Empty;
			currentTargetPath = string.Empty;
		}

		/// <summary>
		/// Clears only the two path fields and leaves counters and timestamps untouched, unlike
		/// ResetProgressCounters.
		/// </summary>
		private void ClearPathFields()
		{
			currentSourcePath = string.Empty;
			currentTargetPath = string.Empty;
		}

		/// <summary>
		/// Exports one item and updates the shared per-item fields and run counters as it goes. The
		/// weight is added to CompletedWeight once per call in the outer finally, whatever the
		/// outcome. Failures do not propagate: each catch sets resultCode to -7, stores the message
		/// and the failed status, and logs it. The folderUrl and listGuid are used for folder
		/// export and metadata only.
		/// </summary>
		internal void ExportDocument(string targetFolder, string fileName, string prefix, string suffix, double weight, object itemObject, System.Guid listGuid, string folderUrl)
		{
			// nothingExported stays true unless some branch handles, skips, filters or fails the
			// item. If it is still true at the end and IsBufferingEnabled holds, the item is
			// counted as skipped with the no-version status instead of being audited.
			bool written = false;
			bool nothingExported = true;
			IsExporting = false;
			isTransferring = false;
			System.Threading.Tasks.Task<string> permissionTask = null;
			ExportWriter writer = null;
			FilePrefix = targetFolder;
			// Keeps the caller's folder so folder-name suffixes can be rebuilt from it for each
			// version instead of piling up.
			string baseFolder = targetFolder;
			OutputSeparator = fileName;
			OutputPrefix = prefix;
			OutputSuffix = suffix;
			currentStatusText = string.Empty;
			try
			{
				ListExporter.DisplayNameResolver resolver = new ListExporter.DisplayNameResolver();
				resolver.Owner = this;
				resolver.Item = null;
				System.DateTime createdDate = System.DateTime.Now;
				System.DateTime modifiedDate = System.DateTime.Now;
				string packageFolder = string.Empty;
				versionText = string.Empty;
				ResetProgressCounters();
				// This inner try covers the per-item work, including the cast below. Its finally
				// disposes the item and the writer before the outer finally records statistics.
				try
				{
					// An object that is not an AttachmentItem throws here and is handled by the
					// inner catch. The Item stays null in that case, so the finally has nothing to
					// dispose.
					resolver.Item = (SharePointItems.AttachmentItem)itemObject;
					totalItemCount++;
					processedItemCount++;
					currentOperation = Common.ExportStrings.ExportingOperationText();
					searchStatus = ExportSettings.FileOptions.ExportPhysicalFile ? Common.ExportStrings.ExportingFileStatus() : Common.ExportStrings.ExportingMetadataStatus();
					ListRootUrl = resolver.Item.GetUrl();
					parentFolderUrl = resolver.Item.GetParentFolder().GetUrl();
					targetFilePath = System.IO.Path.Combine(targetFolder, fileName);
					currentItemName = resolver.Item.GetName();
					currentItemId = resolver.Item.GetId().ToString();
					itemStatus = 0;
					resultCode = 0;
					resultMessage = "";
					resultDetails = "";
					resultRemarks = "";
					lastResponse = "";
					sizeText = Common.ExportStrings.DefaultValueText();
					versionText = Common.ExportStrings.DefaultValueText();
					itemStartTime = System.DateTime.Now;
					itemNotes = "";
					currentItemSize = ToRoundedKilobytes(resolver.Item.GetSize());
					Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.ExportingItemFormat(), resolver.Item.GetUrl());
					// The last argument is passed as 1. A false result falls through to the
					// skipped or filtered branch further down.
					if (ShouldExportItem(resolver.Item, targetFolder, fileName, 1))
					{
						if (ExportSettings.FileOptions.ExportPhysicalFile)
						{
							// With either folder-structure option set, folders are exported by
							// ExportItemFolders. Otherwise an optional field value becomes a
							// subfolder. For example, a field value "A" gives targetFolder +
							// separator + "A", and that folder is created if it is missing.
							if (ExportSettings.FolderOptions.ImportTopLevelOnly || ExportSettings.FolderOptions.ImportWithFolderStructure)
							{
								ExportItemFolders(resolver.Item, targetFolder, folderUrl, listGuid);
							}
							else
							{
								if (!string.IsNullOrEmpty(folderNameField.Trim()))
								{
									string folderSuffix = FormatFieldValueForFileName(resolver.Item.GetFieldValues(), folderNameField.Trim());
									targetFolder = targetFolder + Common.ExportStrings.PathSeparatorText() + folderSuffix;
									if (!Common.DirectoryHelper.Exists(targetFolder))
									{
										Common.DirectoryHelper.Create(targetFolder);
									}
								}
							}
							itemStatus = 0;
							currentItemName = resolver.Item.GetName();
							currentItemId = resolver.Item.GetId().ToString();
							// Writer choice: document-set packaging applies only when FolderPath
							// starts with the document-set prefix. File-version packaging zips
							// into fileName plus the package extension, and anything else uses the
							// plain file writer. Both zip paths set packageFolder, which later
							// redirects writes and triggers ZipExportedFiles.
							if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableDocumentSetPackaging && FolderPath.StartsWith(Common.ExportStrings.DocumentSetPrefix(), System.StringComparison.InvariantCultureIgnoreCase))
							{
								writer = new ListExporter.ZipExportWriter(this);
								ParentPath = string.Format(Common.ExportStrings.DocumentSetPackageFormat(), targetFolder, FolderName);
								writer.OpenOrCreate(ParentPath);
								packageFolder = targetFolder + Common.ExportStrings.PackageFolderSuffix();
							}
							else
							{
								if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableFileVersionPackaging)
								{
									writer = new ListExporter.ZipExportWriter(this);
									writer.OpenOrCreate(System.IO.Path.Combine(targetFolder, fileName + Common.ExportStrings.PackageExtension()));
									packageFolder = targetFolder + Common.ExportStrings.PackageFolderSuffix();
								}
								else
								{
									writer = new ListExporter.FileExportWriter(this);
									// When saving as MHT, a web-page name has its last extension
									// swapped for the MHT extension. If the rename throws, it is
									// logged and the original name is kept.
									if (fileName.EndsWith(Common.ExportStrings.WebPageExtension(), System.StringComparison.InvariantCultureIgnoreCase) && ExportSettings.FileOptions.SaveAsMHT)
									{
										try
										{
											fileName = fileName.Substring(0, fileName.LastIndexOf(Common.ExportStrings.DotText())) + Common.ExportStrings.MhtExtension();
										}
										catch (System.Exception ex)
										{
											Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.ErrorCategory(), Common.ExportStrings.MhtRenameFailedFormat(), ex.Message, fileName);
										}
									}
									writer.OpenOrCreate(System.IO.Path.Combine(targetFolder, fileName));
								}
							}
						}
						// Resolves permissions on a thread-pool task so the version exports can
						// run meanwhile. The result is read through permissionTask.Result only
						// before metadata export, which blocks until the task ends.
						if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions && !resolver.Item.GetUrl().EndsWith(Common.ExportStrings.ExcludedUrlSuffix()))
						{
							permissionTask = System.Threading.Tasks.Task<string>.Factory.StartNew(resolver.ResolveDisplayName);
						}
						// Closes any writer left open from a previous item, so per-file metadata
						// for this item does not go into it.
						if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
						{
							metadataWriter.Close();
							metadataWriter = null;
						}
						System.Collections.Generic.Dictionary<string, string> sharingLinks = new System.Collections.Generic.Dictionary<string, string>();
						// Sharing links are requested only when the server reports a major version
						// of 16 or higher. Otherwise an empty dictionary is passed to ExportData.
						if (ExportConfig.GetSession().RequestManager.GetServerInfo().GetMajorVersion() >= 16)
						{
							sharingLinks = GetSharingLinks(ExportConfig, resolver.Item.GetId());
						}
						// Earlier versions are walked only when the version type is not
						// LatestVersion. The current version is handled after this block for every
						// version type.
						if (ExportSettings.FileOptions.VersionType != Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
						{
							if (!string.IsNullOrEmpty(ItemAltFilter))
							{
								// A non-empty ItemAltFilter sets EndTime from ParseSnapshotDate.
								// The outer finally later overwrites EndTime with the current
								// time.
								EndTime = ParseSnapshotDate();
							}
							resolver.Item.SetFieldMappings(System.Linq.Enumerable.ToList<SharePointItems.FieldMapping>(columnSettings.FieldMappings));
							Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.VersionCountFormat(), resolver.Item.GetVersionList().Count, System.DateTime.Now.ToString(Common.ExportStrings.TimestampFormat()));
							using (SharePointItems.FileVersionCollection versions = resolver.Item.LoadVersions())
							{
								foreach (SharePointItems.IFileVersion version in versions)
								{
									try
									{
										// A version whose folder path fails the length check ends
										// the whole method through the return below. Every
										// enclosing finally still runs, covering the version
										// record, the disposal, the weight and the audit, but the
										// permission task cleanup after them is skipped.
										if (ExportContracts.ExportPaths.IsPathLengthValid(BuildVersionFolderPath(resolver.Item, version.GetVersion().ToString())))
										{
											// When IsBufferingEnabled is false, the loop stops
											// before any further versions are written.
											if (!IsBufferingEnabled)
											{
												break;
											}
											createdDate = version.GetItem().GetCreatedDate();
											modifiedDate = version.GetItem().GetModifiedDate();
											// Resets the result fields so each version's record
											// starts clean and no status from the previous version
											// carries over.
											resultCode = 0;
											resultMessage = "";
											resultDetails = "";
											resultRemarks = "";
											lastResponse = "";
											sizeText = Common.ExportStrings.DefaultValueText();
											versionText = Common.ExportStrings.DefaultValueText();
											itemStartTime = System.DateTime.Now;
											isItemFinished = false;
											// The version must match one of the four multi-version
											// types and pass IsVersionIncluded for its number and
											// timestamp. Otherwise isItemFinished stays false and
											// the finally records nothing for it.
											if ((ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.AllVersions || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions) && IsVersionIncluded(-1, version.GetVersion(), version.GetTimestamp()))
											{
												versionText = version.GetVersion().ToString();
												ItemNumber = ToRoundedKilobytes(version.GetSize());
												sizeText = ItemNumber.ToString();
												exportedVersionCount++;
												totalKilobytes += ItemNumber;
												isItemFinished = true;
												nothingExported = false;
												currentItemSize = ItemNumber;
												string targetFile = string.Empty;
												targetFile = System.IO.Path.Combine(targetFolder, fileName);
												if (ExportSettings.FileOptions.ExportPhysicalFile)
												{
													if (!string.IsNullOrEmpty(folderNameField.Trim()))
													{
														string versionFolderSuffix = FormatFieldValueForFileName(version.GetProperties(), folderNameField.Trim());
														// Rebuilds from baseFolder each time. Values "A"
														// then "B" give base + separator + "B" for the
														// second version, not a nested A then B path.
														targetFolder = baseFolder + Common.ExportStrings.PathSeparatorText() + versionFolderSuffix;
														if (!Common.DirectoryHelper.Exists(targetFolder))
														{
															Common.DirectoryHelper.Create(targetFolder);
														}
													}
													targetFile = writer.PrepareExport(targetFolder, resolver.Item, version, ExportSettings.FileOptions.VersionFolderOption, ExportSettings.FileOptions.SaveAsMHT);
													FilePrefix = targetFolder;
													// With no package folder, the stream goes to the
													// prepared target file. Otherwise it goes into the
													// package folder, which is created first if missing.
													// Only a true result from WriteStream adds the
													// version's size to exportedBytes.
													if (string.IsNullOrEmpty(packageFolder))
													{
														written = writer.WriteStream(targetFile, version, out written, createdDate, modifiedDate);
													}
													else
													{
														if (!Common.DirectoryHelper.Exists(packageFolder))
														{
															Common.DirectoryHelper.Create(packageFolder);
														}
														written = writer.WriteStream(packageFolder, version, out written, createdDate, modifiedDate);
													}
													// totalBytesRead grows by the current item's size
													// for each version written, whether or not the write
													// succeeded.
													totalBytesRead += (ulong)resolver.Item.GetSize();
													if (written)
													{
														exportedBytes += version.GetSize();
													}
												}
												if (ExportSettings.Metadata.CreateMetadataFile)
												{
													if (permissionTask != null)
													{
														// Blocks until the permission task finishes. A
														// faulted task throws here and lands in the
														// per-version catch.
														OutputDirectory = permissionTask.Result;
													}
													searchStatus = Common.ExportStrings.VersionStatusPrefix() + version.GetVersion().ToString() + Common.ExportStrings.VersionStatusSuffix();
													ExportToFile();
													exportedBytes += ExportData(version.GetItem().GetConnection(), version.GetItem().GetFieldValues(), version.GetProperties(), resolver.Item.GetUrl(), targetFile, FilePrefix, version.GetItem().GetFileName(), listGuid, false, null, sharingLinks);
												}
											}
										}
										else
										{
											isItemFinished = true;
											resultCode = -7;
											resultMessage = Common.ExportStrings.PathTooLongMessage();
											nothingExported = false;
											lastResponse = Common.ExportStrings.FailedStatus();
											Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.VersionExportFailedFormat(), Common.ExportStrings.PathTooLongMessage());
											// Returning from inside the using block disposes the
											// version collection first.
											return;
										}
									}
									catch (System.Exception ex)
									{
										resultCode = -7;
										resultMessage = ex.Message;
										lastResponse = Common.ExportStrings.FailedStatus();
										Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.VersionExportFailedFormat(), ex.Message);
									}
									finally
									{
										// Each finished version is recorded under the item URL
										// plus the version separator, the version text and the
										// version suffix, so versions do not overwrite the item's
										// own record.
										if (isItemFinished)
										{
											WriteCompletedItem();
											AddOrUpdateItem(resolver.Item.GetUrl() + Common.ExportStrings.VersionSeparator() + versionText + Common.ExportStrings.VersionSuffix(), targetFilePath, 1, 1, 0, 0);
										}
									}
								}
							}
						}
						// From here on, the current version is handled, with its version text and
						// size read from the item's property bag.
						resultCode = 0;
						resultMessage = "";
						resultRemarks = "";
						resultDetails = "";
						lastResponse = "";
						sizeText = Common.ExportStrings.DefaultValueText();
						versionText = Common.ExportStrings.DefaultValueText();
						itemStartTime = System.DateTime.Now;
						isItemFinished = false;
						versionText = (string)resolver.Item.GetProperties()[Common.ExportStrings.VersionFieldName()];
						ItemNumber = ToRoundedKilobytes(System.Convert.ToInt64(resolver.Item.GetProperties()[Common.ExportStrings.FileSizeFieldName()]));
						double versionNumber = 0;
						// versionNumber is 0 when the text, with its prefix removed, does not
						// parse.
						double.TryParse(versionText.Replace(Common.ExportStrings.VersionPrefixText(), ""), out versionNumber);
						sizeText = ItemNumber.ToString();
						if ((ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.AllVersions || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.SpecificDateVersions || ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.MajorVersions) && IsVersionIncluded(-1, resolver.Item.GetVersion(), resolver.Item.GetModifiedDate()))
						{
							try
							{
								if (IsBufferingEnabled)
								{
									totalKilobytes += ItemNumber;
									currentItemSize = ItemNumber;
									isItemFinished = true;
									nothingExported = false;
									createdDate = resolver.Item.GetCreatedDate();
									modifiedDate = resolver.Item.GetModifiedDate();
									string targetFile = string.Empty;
									// A web-page item keeps the caller's file name, which may
									// already have been renamed to MHT above. Other items use
									// their own file name.
									if (resolver.Item.GetFileName().EndsWith(Common.ExportStrings.WebPageExtension(), System.StringComparison.InvariantCultureIgnoreCase))
									{
										targetFile = System.IO.Path.Combine(targetFolder, fileName);
									}
									else
									{
										targetFile = System.IO.Path.Combine(targetFolder, resolver.Item.GetFileName());
									}
									// The latest-version folder is used only when the version-file
									// option is off and the latest-version-folder option is on.
									bool useLatestVersionFolder = (!ExportSettings.FileOptions.VersionFileOption && ExportSettings.FileOptions.CreateLatestVersionFolder);
									if (ExportSettings.FileOptions.ExportPhysicalFile)
									{
										if (!string.IsNullOrEmpty(folderNameField.Trim()))
										{
											string latestFolderSuffix = FormatFieldValueForFileName(resolver.Item.GetFieldValues(), folderNameField.Trim());
											targetFolder = baseFolder + Common.ExportStrings.PathSeparatorText() + latestFolderSuffix;
											if (!Common.DirectoryHelper.Exists(targetFolder))
											{
												Common.DirectoryHelper.Create(targetFolder);
											}
										}
										targetFile = writer.PrepareExport(targetFolder, resolver.Item, null, useLatestVersionFolder, ExportSettings.FileOptions.SaveAsMHT);
										if (string.IsNullOrEmpty(packageFolder))
										{
											written = writer.WriteStream(targetFile, itemObject, out written, createdDate, modifiedDate);
										}
										else
										{
											if (!Common.DirectoryHelper.Exists(packageFolder))
											{
												Common.DirectoryHelper.Create(packageFolder);
											}
											written = writer.WriteStream(packageFolder, itemObject, out written, createdDate, modifiedDate);
										}
										totalBytesRead += (ulong)resolver.Item.GetSize();
										if (written)
										{
											exportedBytes += resolver.Item.GetSize();
										}
									}
									if (ExportSettings.Metadata.CreateMetadataFile)
									{
										if (permissionTask != null)
										{
											OutputDirectory = permissionTask.Result;
										}
										exportedBytes += ExportData(resolver.Item.GetConnection(), resolver.Item.GetFieldValues(), resolver.Item.GetProperties(), resolver.Item.GetUrl(), targetFile, targetFolder, resolver.Item.GetFileName(), listGuid, true, null, sharingLinks);
										// Closes the per-file metadata writer straight after this
										// item's metadata, so the next item starts with no writer
										// open.
										if (ExportSettings.Metadata.CreateMetadataForEachFile && metadataWriter != null)
										{
											metadataWriter.Close();
											metadataWriter = null;
										}
									}
									// A resultCode of 1 after the writes stores a file record with
									// the start time, the current user and the version.
									if (resultCode == 1)
									{
										SetFileRecord(resolver.Item.GetUrl(), itemStartTime, currentUser, resolver.Item.GetVersion().ToString());
									}
									exportedFileCount++;
									exportedDocumentCount++;
								}
							}
							catch (System.Exception ex)
							{
								resultCode = -7;
								resultMessage = ex.Message;
								lastResponse = Common.ExportStrings.FailedStatus();
								Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.LatestVersionExportFailedFormat(), ex.Message);
							}
						}
						else if (string.IsNullOrEmpty(lastResponse) && ItemFilter.Contains(Common.ExportStrings.SkipConditionToken()))
						{
							isItemFinished = true;
							skippedItemCount++;
							nothingExported = false;
							lastResponse = Common.ExportStrings.SkippedStatus();
						}
					}
					else
					{
						isItemFinished = true;
						skippedItemCount++;
						// ShouldExportItem rejected the item. A condition text marks it filtered
						// with code -4; otherwise it is marked skipped unless a status was already
						// set.
						if (!string.IsNullOrEmpty(ConditionText))
						{
							nothingExported = false;
							resultCode = -4;
							lastResponse = Common.ExportStrings.FilteredStatus();
							resultMessage = ConditionText;
						}
						else if (string.IsNullOrEmpty(lastResponse))
						{
							nothingExported = false;
							lastResponse = Common.ExportStrings.SkippedStatus();
						}
					}
					// Zip writers collect files in the package folder and compress them here once
					// all versions are written.
					if (!string.IsNullOrEmpty(packageFolder))
					{
						writer.ZipExportedFiles(packageFolder);
					}
				}
				catch (System.Exception ex)
				{
					written = false;
					resultCode = -7;
					resultMessage = ex.Message;
					lastResponse = Common.ExportStrings.FailedStatus();
					nothingExported = false;
					Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.ItemExportFailedFormat(), ex.Message);
				}
				finally
				{
					// The item is disposed and its references cleared whether the export succeeded
					// or not.
					if (resolver.Item != null)
					{
						resolver.Item.Dispose();
						resolver.Item = null;
						itemObject = null;
					}
					if (writer != null)
					{
						writer.Dispose();
					}
				}
			}
			catch (System.Exception ex)
			{
				written = false;
				resultCode = -7;
				resultMessage = ex.Message;
				lastResponse = Common.ExportStrings.FailedStatus();
				nothingExported = false;
				Logging.ExportLogger.GetLogger().WriteToLog(Common.ExportStrings.InfoCategory(), Common.ExportStrings.ExportFailedFormat(), ex.Message);
			}
			finally
			{
				// Runs after every outcome. It adds the weight, records either a skip or the usage
				// and audit totals, records the item once if it finished, flushes through
				// ExportToFile and stamps EndTime.
				currentStatusText = string.Empty;
				CompletedWeight += weight;
				if (nothingExported && IsBufferingEnabled)
				{
					isItemFinished = true;
					skippedItemCount++;
					lastResponse = Common.ExportStrings.NoVersionExportedStatus();
				}
				else
				{
					// The audit update is bracketed by BeginUpdate and EndUpdate, recording
					// exportedBytes and a count of 1 for this profile.
					Statistics.UsageStatistics.AddExportedBytes(exportedBytes);
					Statistics.ExportAudit.BeginUpdate();
					Statistics.ExportAudit.Record(auditSource, auditTarget, exportedBytes, 1, ExportSettings.GetProfileName());
					Statistics.ExportAudit.EndUpdate();
				}
				if (isItemFinished)
				{
					WriteCompletedItem();
					AddOrUpdateItem(ListRootUrl, targetFilePath, 1, 1, 0, 0);
				}
				ExportToFile();
				EndTime = System.DateTime.Now;
			}
			// The permission task is disposed only once it has run to completion. A task still
			// running or faulted is left as is.
			if (permissionTask != null)
			{
				if (permissionTask.Status == System.Threading.Tasks.TaskStatus.RanToCompletion)
				{
					permissionTask.Dispose();
					permissionTask = null;
				}
			}
		}
	}
}

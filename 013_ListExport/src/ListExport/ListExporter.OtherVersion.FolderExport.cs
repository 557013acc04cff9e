/*
 * Mirrors a list's folder hierarchy into local directories, writes folder metadata and queues
 * remote traversal requests for items, files and subfolders. ExportItemFolders rebuilds any
 * missing parent folders of an attachment, from the shallowest down, handing each to ExportItem
 * and then ExportItemMetadata. EnsureFolder creates one named folder under a path and passes the
 * extended path back through its ref argument. QueueTraversalRequest queues collectors that walk a
 * folder's items, files or subfolders. All of them report progress through shared exporter fields
 * such as CurrentTargetPath, lastResponse and ResultCode, and through the per-folder counters that
 * AddItemCountsForFolder flushes and resets after each folder.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Linq;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Security;
using System.Security.Permissions;
using System.Resources;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Security.Cryptography;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Diagnostics.CodeAnalysis;
using Pelvera.SharePoint;
using Path = System.IO.Path;
using System.ComponentModel.Design;
using System.Linq.Expressions;
using System.Web;
using System.Threading.Tasks;
using System.DirectoryServices.AccountManagement;
using System.Windows.Forms;
using System.Collections.Concurrent;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Web.Services.Protocols;


namespace ListExport
{
	/// <summary>
	/// The export process class of the tool.
	/// </summary>
	public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
	{
		/// <summary>
		/// Only acts when base type is 1 and empty top-level folders are not forced. One branch
		/// runs when the target directory is missing on disk, the other when the directory exists
		/// but its path is not yet in ChangedItems; paths already in ChangedItems are skipped.
		/// </summary>
		private void ExportItemFolders(AttachmentItem attachment, string folderPath, string relativePath, Guid listId)
		{
			StatusCode = 1;
			// When CreateTopLevelFolderForEmptyListItems is on, or the list base type is not 1,
			// the method does nothing beyond setting StatusCode.
			if (!this.ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems && this.ExportConfig.GetBaseType() == 1)
			{
				// parents holds the attachment's ancestor folders, nearest first; foldersToCreate
				// maps each local path that still needs handling to its ancestor folder.
				List<ExportBatch> parents = new List<ExportBatch>();
				Dictionary<string, ExportBatch> foldersToCreate = new Dictionary<string, ExportBatch>();
				string currentPath = string.Empty;
				if (!DirectoryHelper.Exists(folderPath))
				{
					// VersionHistory is replaced, not merged, so only the created and modified
					// dates of this call's chain remain afterwards.
					this.VersionHistory = new Dictionary<string, List<DateTime>>();
					ExportBatch parent = attachment.GetParentFolder();
					ExportBatch current = parent;
					
					// Walks up from the immediate parent and stops at the list's root folder
					// (case-insensitive URL match) or at a null parent, so the root itself is
					// never in parents.
					while (parent != null)
					{
						if (string.Equals(attachment.GetList().GetRootFolderUrl(), parent.GetServerRelativeUrl(), StringComparison.InvariantCultureIgnoreCase))
						{
							break;
						}
						parents.Add(current);
						parent = current.GetParentFolder();
						current = parent;
					}
					
					int index = 0;
					currentPath = folderPath;
					// Strips one trailing segment per pass while the directory is missing, so
					// index 0 pairs the deepest path with the nearest parent folder. For a missing
					// "X\A\B" under an existing "X", this adds "X\A\B" with parents[0] and then
					// "X\A" with parents[1].
					while (!DirectoryHelper.Exists(currentPath))
					{
						foldersToCreate.Add(currentPath, parents[index]);
						currentPath = currentPath.Substring(0, currentPath.LastIndexOf(ExportStrings.PathSeparator()));
						index++;
					}
					
					string historyPath = folderPath;
					index = 0;
					try
					{
						// Records dates for each path prefix that still contains a separator,
						// deepest first, and stops once every parent has been used.
						while (historyPath.Contains(ExportStrings.PathSeparator()))
						{
							List<DateTime> dates = new List<DateTime>();
							if (index >= parents.Count)
							{
								break;
							}
							dates.Add(parents[index].GetCreated());
							dates.Add(parents[index].GetModified());
							this.VersionHistory.Add(historyPath, dates);
							historyPath = historyPath.Substring(0, historyPath.LastIndexOf(ExportStrings.PathSeparator()));
							index++;
						}
					}
					catch (Exception historyError)
					{
						// A failure here is logged and only stops the history recording; folder
						// creation below still runs.
						Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FolderLogSource(), ExportStrings.VersionHistoryError(), historyError.Message);
					}
					
					int remaining = 0;
					int processed = 0;
					
					// Enumerable.Reverse walks the entries opposite to their enumeration order.
					// For this add-only dictionary that is the reverse of insertion, so shallower
					// folders are handled before deeper ones.
					foreach (KeyValuePair<string, ExportBatch> folder in foldersToCreate.Reverse())
					{
						string viewPath = string.Empty;
						// Builds the view path for this folder from the non-empty segments of
						// relativePath. The loop stops once segmentIndex reaches segments.Length -
						// remaining + 1. For "\A\B\C" (4 segments) with 2 folders, the first pass
						// stops at index 3 and gives separator+"A"+separator+"B", and the second
						// pass stops at 4 and gives all three names.
						string[] segments = relativePath.Split('\\');
						remaining = foldersToCreate.Count - processed;
						int segmentIndex = 1;
						
						foreach (string segment in segments)
						{
							if (segmentIndex == segments.Count() - remaining + 1)
							{
								break;
							}
							if (!string.IsNullOrEmpty(segment.Trim()))
							{
								viewPath = string.Concat(viewPath, ExportStrings.PathSeparator(), segment);
								segmentIndex++;
							}
						}
						processed++;
						
						try
						{
							bool folderCreated = false;
							string contentTypeId = string.Empty;
							if (folder.Value.GetContentType() != null)
							{
								contentTypeId = folder.Value.GetContentType().Id;
							}
							// Document-set folders get extra handling. With packaging and
							// document-set packaging enabled, a missing directory is created here
							// and IsPackaged is set, which ExportItem reads as "already created"
							// and then resets.
							if (contentTypeId.StartsWith(ExportStrings.DocumentSetContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase))
							{
								if (this.ExportSettings.CompressionSettings.EnablePackaging && this.ExportSettings.CompressionSettings.EnableDocumentSetPackaging && !DirectoryHelper.Exists(folder.Key))
								{
									DirectoryHelper.Create(folder.Key);
									this.IsPackaged = true;
								}
								if (this.ExportSettings.Metadata.CreateMetadataFile)
								{
									this.WriteMetadataFile(folder.Value, listId, folder.Key);
								}
							}
							// The folder name passed on is the text after the last PathSeparator
							// in the local path.
							this.ExportItem(folder.Value, false, true, folder.Key, folder.Key.Substring(folder.Key.LastIndexOf(ExportStrings.PathSeparator()) + 1), new ExportState(viewPath), ref folderCreated);
							this.ExportItemMetadata(folder.Value, folder.Key, folder.Value.GetUrl(), listId);
							// Adding the path to ChangedItems makes a later call for the same
							// folderPath take neither branch.
							this.ChangedItems.Add(folder.Key);
						}
						catch (Exception folderError)
						{
							// A failing folder is logged and the loop moves on to the next one, so
							// deeper folders can still be attempted.
							Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FolderLogSource(), ExportStrings.ParentFolderExportError(), folderError.Message);
						}
					}
				}
				else if (!this.ChangedItems.Contains(folderPath))
				{
					// Same ancestor walk as the branch above: nearest parent first, stopping at
					// the list root folder.
					ExportBatch nextParent = attachment.GetParentFolder();
					ExportBatch currentParent = nextParent;
					
					while (nextParent != null)
					{
						if (string.Equals(attachment.GetList().GetRootFolderUrl(), nextParent.GetServerRelativeUrl(), StringComparison.InvariantCultureIgnoreCase))
						{
							break;
						}
						parents.Add(currentParent);
						nextParent = currentParent.GetParentFolder();
						currentParent = nextParent;
					}
					
					int depthIndex = 0;
					int parentCount = parents.Count();
					currentPath = folderPath;
					// Unlike the missing-directory branch, this walk stops at the first path
					// already in ChangedItems or when the ancestors run out, so it never indexes
					// past parents.
					while (!this.ChangedItems.Contains(currentPath) && parentCount > depthIndex)
					{
						foldersToCreate.Add(currentPath, parents[depthIndex]);
						currentPath = currentPath.Substring(0, currentPath.LastIndexOf(ExportStrings.PathSeparator()));
						depthIndex++;
					}
					
					int remainingCount = 0;
					int processedCount = 0;
					
					// Reversed order again handles shallower paths first, and the view path is
					// derived exactly as in the branch above.
					foreach (KeyValuePair<string, ExportBatch> pendingFolder in foldersToCreate.Reverse())
					{
						string pendingViewPath = string.Empty;
						string[] pathSegments = relativePath.Split('\\');
						remainingCount = foldersToCreate.Count - processedCount;
						int pathSegmentIndex = 1;
						
						foreach (string pathSegment in pathSegments)
						{
							if (pathSegmentIndex == pathSegments.Count() - remainingCount + 1)
							{
								break;
							}
							if (!string.IsNullOrEmpty(pathSegment.Trim()))
							{
								pendingViewPath = string.Concat(pendingViewPath, ExportStrings.PathSeparator(), pathSegment);
								pathSegmentIndex++;
							}
						}
						processedCount++;
						
						try
						{
							bool pendingCreated = false;
							string pendingContentTypeId = string.Empty;
							if (pendingFolder.Value.GetContentType() != null)
							{
								pendingContentTypeId = pendingFolder.Value.GetContentType().Id;
							}
							pendingFolder.Value.GetTitle();
							// This branch only writes the document-set metadata file; it creates
							// no package directory and so never sets IsPackaged.
							if (pendingContentTypeId.StartsWith(ExportStrings.DocumentSetContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase))
							{
								if (this.ExportSettings.Metadata.CreateMetadataFile)
								{
									this.WriteMetadataFile(pendingFolder.Value, listId, pendingFolder.Key);
								}
							}
							// After ExportItem and ExportItemMetadata succeed, the path joins
							// ChangedItems; a failure is logged and the loop continues.
							this.ExportItem(pendingFolder.Value, false, true, pendingFolder.Key, pendingFolder.Key.Substring(pendingFolder.Key.LastIndexOf(ExportStrings.PathSeparator()) + 1), new ExportState(pendingViewPath), ref pendingCreated);
							this.ExportItemMetadata(pendingFolder.Value, pendingFolder.Key, pendingFolder.Value.GetUrl(), listId);
							this.ChangedItems.Add(pendingFolder.Key);
						}
						catch (Exception pendingError)
						{
							Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FolderLogSource(), ExportStrings.ParentFolderExportError(), pendingError.Message);
						}
					}
				}
			}
		}
		/// <summary>
		/// Creates one local folder for a remote folder, or records that it was skipped, then
		/// flushes the per-folder counters through AddItemCountsForFolder.
		/// </summary>
		private bool ExportItem(ExportBatch folder, bool isAttachmentFolder, bool createFolder, string folderPath, string folderName, ExportState state, ref bool folderCreated)
		{
			bool succeeded = true;
			try
			{
				string errorMessage = string.Empty;
				bool pending = true;
				this.CurrentItemName = folder.GetName();
				this.CurrentItemId = folder.GetId().ToString();
				// The create path runs only when createFolder is set and physical files are
				// exported. Otherwise, if CreateRootFolder is off, the else branch just records a
				// root-skipped status.
				if (createFolder && this.ExportSettings.FileOptions.ExportPhysicalFile)
				{
					this.DetailText = "";
					folderCreated = false;
					errorMessage = string.Empty;
					pending = true;
					// Starts from IsPackaged, so a package directory created by ExportItemFolders
					// counts as a created folder even though this call does not create it.
					folderCreated = this.IsPackaged;

					try
					{
						// The directory is created only when it is missing and UseDefaults holds.
						// An existing directory leaves folderCreated at its IsPackaged value and
						// takes the created-or-skipped status below.
						if (!DirectoryHelper.Exists(folderPath) && this.UseDefaults)
						{
							this.FolderItemCount++;
							this.TotalFolders++;
							this.CreatedFolders++;
							this.FolderFileCount++;
							// The name is sanitised just before creation; folderPath itself is
							// passed to DirectoryHelper.Create unchanged.
							folderName = this.SanitizeFileName2(folderName);
							DirectoryHelper.Create(folderPath, folderName);
							folderCreated = true;
							pending = true;
							this.SetFileRecord(folder.GetUrl(), this.StartedAt, this.RecordNote, ExportStrings.FolderRecordKind());
							succeeded = true;
						}
					}
					catch (Exception createError)
					{
						succeeded = false;
						errorMessage = createError.Message;
						Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FolderLogSource(), ExportStrings.FolderCreateError(), errorMessage);
					}
					finally
					{
						// The status text depends on the outcome: created (attachment, package or
						// plain), the FolderExists text when the directory is absent and top-level
						// folders are not forced, and otherwise skipped (package or plain).
						if (succeeded)
						{
							this.ResultCode = 1;
							succeeded = false;
							if (folderCreated)
							{
								if (isAttachmentFolder)
								{
									this.lastResponse = ExportStrings.StatusAttachmentFolderCreated();
								}
								else if (this.IsPackaged)
								{
									this.lastResponse = ExportStrings.StatusPackageFolderCreated();
								}
								else
								{
									this.lastResponse = ExportStrings.StatusFolderCreated();
								}
								this.DetailText = "";
								this.CurrentTargetPath = folderPath;
							}
							else if (!DirectoryHelper.Exists(folderPath) && !this.ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems)
							{
								this.lastResponse = ExportStrings.StatusFolderExists();
								this.CurrentTargetPath = folderPath;
							}
							else
							{
								if (this.IsPackaged)
								{
									this.lastResponse = ExportStrings.StatusPackageFolderSkipped();
								}
								else
								{
									this.lastResponse = ExportStrings.StatusFolderSkipped();
								}
								this.CurrentTargetPath = folderPath;
							}
							StatusCode = 1;
							// pending is always true at this point, so exactly one of these two
							// branches runs. A created folder always writes a completed row; an
							// uncreated one writes it only if an item row is still active.
							if (pending && folderCreated)
							{
								pending = false;
								this.WriteCompletedItem();
								this.IsActive = false;
								this.ViewName = state.text;
								this.AddItemCountsForFolder(folder.GetUrl(), this.CurrentTargetPath, this.FolderItemCount, this.FolderFileCount, this.FolderSize, this.FolderVersionSize);
								this.FolderItemCount = 0;
								this.FolderFileCount = 0;
								this.FolderSize = 0;
								this.FolderVersionSize = 0;
							}
							else if (pending && !folderCreated)
							{
								// Closes any item row still open from earlier work before the
								// folder's counts are recorded.
								if (this.IsActive)
								{
									this.WriteCompletedItem();
									this.IsActive = false;
								}
								pending = false;
								this.ViewName = state.text;
								this.AddItemCountsForFolder(folder.GetUrl(), this.CurrentTargetPath, this.FolderItemCount, this.FolderFileCount, this.FolderSize, this.FolderVersionSize);
								this.FolderItemCount = 0;
								this.FolderFileCount = 0;
								this.FolderSize = 0;
								this.FolderVersionSize = 0;
							}
						}
						// Runs whether or not creation succeeded, so the package flag applies to
						// one folder only.
						this.IsPackaged = false;
					}
				}
				else if (!this.ExportSettings.FolderOptions.CreateRootFolder)
				{
					// With root-folder creation off, nothing is created, but the accumulated
					// counts are still flushed and reset so they are not carried into the next
					// folder.
					this.ViewName = state.text;
					this.lastResponse = ExportStrings.StatusRootFolderSkipped();
					this.AddItemCountsForFolder(folder.GetUrl(), this.CurrentTargetPath, this.FolderItemCount, this.FolderFileCount, this.FolderSize, this.FolderVersionSize);
					this.FolderItemCount = 0;
					this.FolderFileCount = 0;
					this.FolderSize = 0;
					this.FolderVersionSize = 0;
				}
			}
			catch (Exception exportError)
			{
				Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FolderLogSource(), ExportStrings.ItemFolderError(), exportError.Message);
			}
			return succeeded;
		}
		/// <summary>
		/// Creates the named subfolder under folderPath and returns the combined path through the
		/// ref argument; callers that pass a null folder get the path back unchanged.
		/// </summary>
		private bool EnsureFolder(bool createFolder, FolderEntry folder, ref string folderPath, ExportState state, ref bool folderCreated)
		{
			bool succeeded = false;
			bool pending = false;
			// A null folder maps to Guid.Empty, which fails the guard below; the method then
			// reports success without creating anything.
			Guid folderId = folder != null ? folder.GetId() : Guid.Empty;
			string errorMessage = string.Empty;
			try
			{
				// Creation needs items in the list, or forced top-level folders, plus createFolder
				// and a real folder id. When the guard fails, folderCreated keeps whatever value
				// the caller passed in.
				if ((this.ExportConfig.GetItemCount() > 0 || this.ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems) && createFolder && folderId != Guid.Empty)
				{
					string folderName = this.SanitizeFileName3(folder.GetName());
					// folderPath is extended before any disk work, so the caller sees the new path
					// even if creation then throws.
					folderPath = Path.Combine(folderPath, folderName);
					errorMessage = string.Empty;
					this.CurrentOperation = ExportStrings.FolderOperation();
					this.searchStatus = ExportStrings.FolderSearchStatus();
					this.CurrentSourceUrl = this.ExportConfig.GetUrl();
					this.ListRootUrl = string.Concat(this.ExportConfig.GetUrl(), ExportStrings.UrlSeparator());
					this.CurrentTargetPath = folderPath;
					this.CurrentItemName = folder.GetName();
					StatusCode = 1;
					this.ResultCode = 0;
					this.ErrorText = "";
					this.WarningText = "";
					this.lastResponse = "";
					this.SourceType = ExportStrings.DefaultText();
					this.DetailText = ExportStrings.DefaultText();
					this.StartedAt = DateTime.Now;
					this.ClearPathFields();
					// The status fields are reset and ExportToFile is called before the directory
					// is touched, so the current operation is recorded even when creation fails.
					this.ExportToFile();
					this.TotalFolders++;
					// Without physical-file export, pending stays false, and the finally block
					// sets status text but writes no completed row and flushes no counts.
					if (this.ExportSettings.FileOptions.ExportPhysicalFile)
					{
						pending = true;
						if (!DirectoryHelper.Exists(folderPath))
						{
							DirectoryHelper.Create(folderPath, folderName);
							folderCreated = true;
						}
						else
						{
							folderCreated = false;
						}
					}
				}
				// Also reached when the guard skipped all work, so a skip counts as success.
				succeeded = true;
			}
			catch (Exception createError)
			{
				succeeded = false;
				errorMessage = createError.Message;
				Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.FolderLogSource(), ExportStrings.FolderCreateError(), errorMessage);
			}
			finally
			{
				if (succeeded)
				{
					this.ResultCode = 1;
					if (folderCreated)
					{
						this.lastResponse = ExportStrings.StatusFolderCreated();
						this.DetailText = "";
						this.CurrentTargetPath = folderPath;
					}
					else if (!DirectoryHelper.Exists(folderPath) && !this.ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems)
					{
						this.lastResponse = ExportStrings.StatusFolderExists();
						this.CurrentTargetPath = folderPath;
					}
					else
					{
						this.lastResponse = ExportStrings.StatusFolderSkipped();
						this.CurrentTargetPath = folderPath;
					}
					// Only a created folder bumps FolderItemCount, CreatedFolders and
					// FolderFileCount before the flush. In both branches the four per-folder
					// accumulators are reset to zero afterwards.
					if (pending && folderCreated)
					{
						pending = false;
						this.WriteCompletedItem();
						this.FolderItemCount++;
						this.CreatedFolders++;
						this.FolderFileCount++;
						this.ViewName = state.ToDisplayString();
						this.AddItemCountsForFolder(this.ExportConfig.GetUrl(), this.CurrentTargetPath, this.FolderItemCount, this.FolderFileCount, this.FolderSize, this.FolderVersionSize);
						this.FolderItemCount = 0;
						this.FolderFileCount = 0;
						this.FolderSize = 0;
						this.FolderVersionSize = 0;
					}
					else if (pending && !folderCreated)
					{
						pending = false;
						this.WriteCompletedItem();
						this.ViewName = state.ToDisplayString();
						this.AddItemCountsForFolder(this.ExportConfig.GetUrl(), this.CurrentTargetPath, this.FolderItemCount, this.FolderFileCount, this.FolderSize, this.FolderVersionSize);
						this.FolderItemCount = 0;
						this.FolderFileCount = 0;
						this.FolderSize = 0;
						this.FolderVersionSize = 0;
					}
				}
				else
				{
					// On failure, ResultCode is -1 and the exception message is combined with any
					// earlier ErrorText through AppendPathSegment; empty messages are not added.
					this.ResultCode = -1;
					this.lastResponse = ExportStrings.StatusFolderFailed();
					if (errorMessage != string.Empty)
					{
						this.ErrorText = AppendPathSegment(errorMessage, this.ErrorText);
					}
				}
			}
			
			return succeeded;
		}
		/// <summary>
		/// Writes a folder's metadata, either as a list item (base type 0) or as a folder record
		/// with optional per-file or single metadata output. Errors are logged and the method
		/// always returns true.
		/// </summary>
		private bool ExportItemMetadata(ExportBatch folder, string folderPath, string folderUrl, Guid listId)
		{
			MetadataContext context = new MetadataContext();
			context.Owner = this;
			context.Batch = folder;
			this.HasMetadata = true;
			bool exportAsItem = false;
			Task<string> permissionTask = null;
			this.OutputSeparator = context.Batch.GetTitle();
			this.OutputPrefix = context.Batch.GetId().ToString();
			// FilePrefix is the parent path of folderPath. folderPath must contain PathSeparator,
			// because this line sits outside the try block and would throw otherwise.
			this.FilePrefix = folderPath.Substring(0, folderPath.LastIndexOf(ExportStrings.PathSeparator()));
			if (this.ExportConfig.GetBaseType() == 0)
			{
				this.IsExporting = true;
			}
			else
			{
				this.IsExporting = false;
			}
			
			try
			{
				// With metadata columns hidden, nothing is written at all, not even the file
				// record.
				if (this.ExportSettings.Metadata.ExportMetadataColumns != ExportMetadataColumns.Hide)
				{
					if (this.ExportSettings.PermissionOptions.ExportPermission)
					{
						if (this.ExportSettings.PermissionOptions.ExportItemPermissions)
						{
							if (this.ExportLicense.IsPermissionExportAllowed())
							{
								// Permission resolution starts on a background task only when
								// permission export, item permissions and the license all allow
								// it; its result is read further down.
								permissionTask = Task<string>.Factory.StartNew(context.ResolveResourceString);
							}
						}
					}
					this.CurrentSourceUrl = context.Batch.GetParentFolder().GetUrl();
					MetadataValue contentType = this.ExportConfig.GetContentTypes().FindById(context.Batch.GetContentTypeId());
					// exportAsItem ends true only for base type 0; base type 1, and any other
					// type, follow the folder-record path.
					if (this.ExportConfig.GetBaseType() == 1)
					{
						if (contentType != null && !contentType.Id.Equals(ExportStrings.FolderContentTypeId(), StringComparison.InvariantCultureIgnoreCase) && this.ExportConfig.AllowsContentTypes())
						{
							exportAsItem = false;
						}
					}
					else if (this.ExportConfig.GetBaseType() == 0)
					{
						exportAsItem = true;
					}
					if (this.UseDefaults)
					{
						if (exportAsItem)
						{
							string sourceUrl = this.GetSourceUrl(context.Batch.GetListItem());
							string itemId = context.Batch.GetId().ToString();
							// Item-style export goes through the ExportItem overload that takes
							// FilePrefix, then drops the folder's row via RemoveItemRow and clears
							// the item and file counts.
							this.ExportItem(this.FilePrefix, sourceUrl, null, itemId, 1, context.Batch.GetListItem(), true, listId);
							this.RemoveItemRow(folderUrl);
							this.ListRootUrl = string.Concat(folderUrl, ExportStrings.UrlSeparator());
							StatusCode = 1;
							this.ItemCount = 0;
							this.FileCount = 0;
						}
						else
						{
							// Reading Result blocks until the permission task finishes, and a
							// failure inside the task surfaces here as an exception, which the
							// catch below logs.
							if (permissionTask != null)
							{
								this.OutputDirectory = permissionTask.Result;
							}
							if (this.ExportSettings.Metadata.CreateMetadataForEachFile)
							{
								// Per-file metadata closes and drops any open MetadataWriter
								// before ExportData runs for this folder.
								if (this.MetadataWriter != null)
								{
									this.MetadataWriter.Close();
									this.MetadataWriter = null;
								}
								Dictionary<string, string> sharingLinks = new Dictionary<string, string>();
								// Sharing links are fetched only from servers reporting major
								// version 16 or later; older servers get an empty dictionary.
								if (this.ExportConfig.GetSite().RequestManager.GetServerInfo().GetMajorVersion() >= 16)
								{
									sharingLinks = this.GetSharingLinks(this.ExportConfig, context.Batch.GetId());
								}
								this.ExportData(context.Batch.GetList(), context.Batch.GetProperties(), context.Batch.GetFieldValues(), context.Batch.GetUrl(), folderPath, this.FilePrefix, context.Batch.GetTitle(), listId, true, null, sharingLinks);
							}
							else if (this.ExportSettings.Metadata.CreateMetadataFile)
							{
								Dictionary<string, string> folderSharingLinks = new Dictionary<string, string>();
								if (this.ExportConfig.GetSite().RequestManager.GetServerInfo().GetMajorVersion() >= 16)
								{
									folderSharingLinks = this.GetSharingLinks(this.ExportConfig, context.Batch.GetId());
								}
								this.ExportData(context.Batch.GetList(), context.Batch.GetProperties(), context.Batch.GetFieldValues(), context.Batch.GetUrl(), folderPath, this.FilePrefix, context.Batch.GetTitle(), listId, true, null, folderSharingLinks);
							}
							// The folder record is written whichever metadata option was chosen,
							// as long as metadata columns are shown.
							this.SetFileRecord(context.Batch.GetUrl(), this.StartedAt, this.RecordNote, ExportStrings.FolderRecordKind());
						}
					}
				}
			}
			catch (Exception metadataError)
			{
				Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.MetadataExportError(), new object[] { folderUrl, metadataError.Message});
			}
			finally
			{
				// The task is disposed only if it ran to completion; a task that faulted or is
				// still running is left alone.
				if (permissionTask != null && permissionTask.Status == TaskStatus.RanToCompletion)
				{
					permissionTask.Dispose();
					permissionTask = null;
				}
			}
			
			return true;
		}
		/// <summary>
		/// Queues up to three remote requests for one folder: list items (base type other than 1),
		/// files (base type 1) and subfolders. Returns false when no content is to be exported, or
		/// after the content phases when only the top level is wanted.
		/// </summary>
		private bool QueueTraversalRequest(ExportBatch folder, bool writeCompleted, bool includeSubfolders, bool includeItems, string listRootUrl, string folderPath, string folderUrl, FolderEntry parentFolder, double depth, ExportState state)
		{
			if (this.ExportSettings.FolderOptions.DoNotImportAnyContent)
			{
				return false;
			}
			// The item and file phases need the same settings and differ only in base type, so at
			// most one of them runs per call.
			if (!this.ExportSettings.FolderOptions.ImportFolderStructureOnly && this.IsBufferingEnabled && includeItems && this.ExportConfig.GetBaseType() != 1 && this.UseDefaults)
			{
				ListCollector<ListItemExporter> itemCollector = null;
				this.CurrentOperation = ExportStrings.ItemOperation();
				this.searchStatus = ExportStrings.ItemSearchStatus();
				this.ListRootUrl = listRootUrl;
				this.CurrentTargetPath = folderPath;
				QueryText = string.Empty;
				this.ExportToFile();
				// A single item rule switches ExportIfRuleSatisfied on in the shared settings, and
				// the change stays in place for every later folder.
				if (this.ExportSettings.ItemMetadataRules.Count == 1)
				{
					this.ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
				}
				// ApplyExportRules leaves the query condition in ListUrl. Once started, the
				// condition is cleared, and IsPaused then mirrors whether any condition remains.
				if (this.ExportSettings.ItemRuleSettings.ApplyExportCondition && this.ExportSettings.ItemMetadataRules.Count > 0 && this.ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
				{
					this.ApplyExportRules(this.ExportSettings.ItemMetadataRules, this.ItemFilter, false);
					if (this.IsStarted)
					{
						ListUrl = string.Empty;
						this.IsPaused = false;
					}
					this.IsPaused = !string.IsNullOrEmpty(ListUrl);
				}
				else
				{
					ListUrl = ExportStrings.DefaultItemCondition();
				}
				// For MOSS2003 servers, unless the template type is 101, any condition is dropped
				// and the request runs unfiltered.
				if (this.ExportConfig.GetSite().GetServer().GetVersionFamily() == SPVersionFamily.MOSS2003 && this.ExportConfig.GetTemplateType() != 101)
				{
					ListUrl = string.Empty;
					this.IsPaused = false;
				}
				try
				{
					// The item collector gets an empty view text, while the file and folder
					// collectors get state.ToDisplayString().
					itemCollector = new ListCollector<ListItemExporter>(this, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath, this.ExportConfig.GetId(), parentFolder, depth, string.Empty);
					// UseCacheBasedTraverser picks the cache-based variant of the request type;
					// the request is queued, not run inline.
					RequestType itemRequestType = this.ExportSettings.UseCacheBasedTraverser ? RequestType.GetListItemsWithDocsForExportCacheBasedTraverser : RequestType.GetListItemsWithDocsForExport;
					this.requestManager.QueueRequest(itemRequestType, itemCollector, false, "");
				}
				catch (Exception itemError)
				{
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.ItemQueueError(), itemError.Message);
				}
				finally
				{
					// ListUrl, IsFileExport and IsPaused are cleared even when queueing throws, so
					// the next request does not inherit this folder's condition.
					itemCollector = null;
					ListUrl = string.Empty;
					this.IsFileExport = false;
					this.IsPaused = false;
					// The folder's row is updated with the current counts, and the item and file
					// counts are then reset to zero.
					this.UpdateItemRow(folder.GetUrl(), folderPath, this.ItemCount, this.FileCount, this.FolderSize, this.FolderVersionSize);
					this.ItemCount = 0;
					this.FileCount = 0;
				}
			}
			if (!this.ExportSettings.FolderOptions.ImportFolderStructureOnly && this.IsBufferingEnabled && includeItems && this.ExportConfig.GetBaseType() == 1 && this.UseDefaults)
			{
				ListCollector<FileItemExportHandler> fileCollector = null;
				this.CurrentOperation = ExportStrings.FileOperation();
				this.searchStatus = ExportStrings.FileSearchStatus();
				this.ListRootUrl = listRootUrl;
				this.CurrentTargetPath = folderPath;
				this.ExportToFile();
				if (this.ExportSettings.ItemMetadataRules.Count == 1)
				{
					this.ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied = true;
				}
				if (this.ExportSettings.ItemRuleSettings.ApplyExportCondition && this.ExportSettings.ItemMetadataRules.Count > 0 && this.ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
				{
					this.ApplyExportRules(this.ExportSettings.ItemMetadataRules, this.ItemFilter, false);
					if (this.IsStarted)
					{
						this.IsPaused = false;
						ListUrl = string.Empty;
					}
					this.IsPaused = !string.IsNullOrEmpty(ListUrl);
				}
				else
				{
					ListUrl = ExportStrings.DefaultItemCondition();
				}
				if (this.ExportConfig.GetSite().GetServer().GetVersionFamily() == SPVersionFamily.MOSS2003 && this.ExportConfig.GetTemplateType() != 101)
				{
					ListUrl = string.Empty;
					this.IsPaused = false;
				}
				try
				{
					// The file phase repeats the item phase's rule and condition handling, but
					// uses FileItemExportHandler and logs the queue request with a timestamp.
					fileCollector = new ListCollector<FileItemExportHandler>(this, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath, this.ExportConfig.GetId(), parentFolder, depth, state.ToDisplayString());
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.QueueRequestMessage(), new object[] { this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath, DateTime.Now.ToString(ExportStrings.TimestampFormat())});
					RequestType fileRequestType = this.ExportSettings.UseCacheBasedTraverser ? RequestType.GetListItemsWithDocsForExportCacheBasedTraverser : RequestType.GetListItemsWithDocsForExport;
					this.requestManager.QueueRequest(fileRequestType, fileCollector, false, "");
				}
				catch (SoapException fileSoapError)
				{
					// SOAP faults log their Detail text, other errors their Message, both with the
					// site URL, folder URL and local path.
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.FileQueueError(), new object[] { fileSoapError.Detail.InnerText, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath});
				}
				catch (Exception fileError)
				{
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.FileQueueError(), new object[] { fileError.Message, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath});
				}
				finally
				{
					fileCollector = null;
					ListUrl = string.Empty;
					this.IsFileExport = false;
					this.IsPaused = false;
					this.UpdateItemRow(folder.GetUrl(), folderPath, this.ItemCount, this.FileCount, this.FolderSize, this.FolderVersionSize);
					this.ItemCount = 0;
					this.FileCount = 0;
				}
			}
			// With ImportTopLevelOnly, subfolders are not queued and no completed row is written
			// here.
			if (this.ExportSettings.FolderOptions.ImportTopLevelOnly)
			{
				return false;
			}
			// Subfolders are queued only when includeSubfolders is set; otherwise writeCompleted
			// decides whether the folder's row is closed here.
			if (this.IsBufferingEnabled && this.UseDefaults && includeSubfolders)
			{
				ListCollector<FolderExportHandler> folderCollector = null;
				this.CurrentOperation = ExportStrings.FolderTraversalOperation();
				this.searchStatus = ExportStrings.FolderTraversalStatus();
				this.ListRootUrl = listRootUrl;
				this.CurrentTargetPath = folderPath;
				this.ExportToFile();
				// A single folder rule forces export-if-satisfied, so that rule is applied as a
				// condition.
				if (this.ExportSettings.FolderMetadataRules.Count == 1)
				{
					this.ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
				}
				// Folder rules use their own filter and record the applied condition in
				// IsFolderFilterApplied rather than IsPaused.
				if (this.ExportSettings.FolderRuleSettings.ApplyExportCondition && this.ExportSettings.FolderMetadataRules.Count > 0 && this.ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied)
				{
					this.ApplyExportRules(this.ExportSettings.FolderMetadataRules, this.FolderFilter, true);
					if (this.IsStarted)
					{
						ListUrl = string.Empty;
						this.IsFolderFilterApplied = false;
					}
					this.IsFolderFilterApplied = !string.IsNullOrEmpty(ListUrl);
				}
				else
				{
					ListUrl = ExportStrings.DefaultFolderCondition();
				}
				if (this.ExportConfig.GetSite().GetServer().GetVersionFamily() == SPVersionFamily.MOSS2003 && this.ExportConfig.GetTemplateType() != 101)
				{
					ListUrl = string.Empty;
					this.IsFolderFilterApplied = false;
				}
				try
				{
					folderCollector = new ListCollector<FolderExportHandler>(this, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath, this.ExportConfig.GetId(), parentFolder, depth, state.ToDisplayString());
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.QueueRequestMessage(), new object[] { this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath, DateTime.Now.ToString(ExportStrings.TimestampFormat())});
					// Subfolder traversal uses the document request types, not the list-item ones
					// used for items and files.
					RequestType folderRequestType = this.ExportSettings.UseCacheBasedTraverser ? RequestType.GetDocumentsForExportCacheBasedTraverser : RequestType.GetDocumentsForExport;
					this.requestManager.QueueRequest(folderRequestType, folderCollector, false, "");
				}
				catch (SoapException folderSoapError)
				{
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.FolderQueueError(), new object[] { folderSoapError.Detail.InnerText, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath});
				}
				catch (Exception folderError)
				{
					Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExportLogSource(), ExportStrings.FolderQueueError(), new object[] { folderError.Message, this.ExportConfig.GetSite().GetSiteUrl(), folderUrl, folderPath});
				}
				finally
				{
					folderCollector = null;
					ListUrl = string.Empty;
				}
			}
			else if (writeCompleted)
			{
				// Closes the current row only when no subfolder request was queued.
				this.WriteCompletedItem();
			}
			// Reached whenever DoNotImportAnyContent and ImportTopLevelOnly are both off, whether
			// or not any request was actually queued.
			return true;
		}
	}
}

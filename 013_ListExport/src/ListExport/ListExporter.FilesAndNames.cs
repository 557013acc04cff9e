/*
 * Exports one list item to the local file system and writes log rows for each step.
 * ExportItemToFolder drives the work: it resets a set of per-item instance fields (step, names,
 * result code, location, size and version text) that it shares with ExportAttachments and the
 * log-row helpers, and it may start a background task that reads item permissions. It then writes
 * metadata rows for the selected historical versions and calls ExportAttachments to write
 * attachment files. After that it writes the metadata row for the current version. The remaining
 * methods fill configured name templates by replacing placeholder tokens, and SanitizeFileName
 * turns characters that file names cannot hold into underscores. Each method wraps its body in a
 * try/catch that logs the exception and returns whatever it has built so far.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading.Tasks;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.Model;

using ExportVersionType = Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType;
using MetadataColumns = Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions;

namespace ListExport
{
    /// <summary>
    /// Provides methods for exporting list
    /// </summary>
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        /// <summary>
        /// Performs export of an item together with its versions and attachments
        /// </summary>
        /// <param name="filePath">File Path</param>
        /// <param name="fileName">File Name</param>
        /// <param name="fileSize">File Size</param>
        /// <param name="exportObject">Item</param>
        /// <param name="isAttachment">Boolean flag whether the specified file is an attachment</param>
        /// <param name="contextId">Reference to the guid of the item export context</param>
        private void ExportItemToFolder(string filePath, string fileName, double fileSize, object exportObject, bool isAttachment, Guid contextId)
        {
            // extnofFile stays empty unless the export scope equals one fixed StringTable value,
            // in which case it holds the physical folder name that is added to filePath.
            string extnofFile = string.Empty;
            // writeItemLog starts true so that the finally block writes a summary row for the
            // item. The attachment step, the attachment checks in the finally block and the outer
            // catch block each switch it off or back on.
            this.writeItemLog = true;
            // skipped stays true only if none of three things happens: the version loop selects a
            // version, the current-version branch runs, or ShouldExportFile refuses the item. In
            // that case the finally block writes a skip location and does not update statistics.
            bool skipped = true;
            // The cast sits before the try block, so an exportObject that is not an ExportItem
            // throws here and bypasses both the catch and the finally block.
            ExportItem item = (ExportItem)exportObject;
            // This stays null unless item-permission export is enabled and available. Every reader
            // checks for null before it waits on Result.
            Task<string> itemPermissionsTask = null;
            // ExportAttachments fills this through a ref parameter. It feeds both the count added
            // to the file-location text and the progress tracker.
            int exportedFileCount = 0;
            try
            {
                // Both counters go up on entry, before any check, so items that are refused or
                // fail are still counted as processed and attempted.
                this.processedItemCount++;
                this.attemptedItemCount++;
                if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions && CurrentFieldInfo.IsPermissionExportAvailable())
                {
                    // Permissions are fetched on a thread-pool task so that the remote call
                    // overlaps with the version and attachment work. Its Result is only waited on
                    // right before ExportListItems needs it.
                    itemPermissionsTask = Task<string>.Factory.StartNew(() =>
                        this.ExportListItemPermissions(item));
                }

                // These fields are instance members shared across calls, so each one is reset
                // here. Otherwise values left over from the previous item would go into this
                // item's log rows.
                this.currentStep = StringTable.ReadText324();
                this.itemName = item.GetTitle();
                this.parentName = item.GetParentFolder().GetTitle();
                this.displayText = this.ReadDisplayText(item);
                // itemType is 1 for document libraries and documents and 0 for everything else.
                // ExportAttachments can set it back to 0 for one base template.
                if (item.GetObjectType() == RemoteObjectType.DocumentLibrary || item.GetObjectType() == RemoteObjectType.Document)
                    this.itemType = 1;
                else
                    this.itemType = 0;
                this.resultCode = 0;
                this.errorMessage = "";
                this.itemUrl = "";
                this.fileLocation = "";
                this.processedTime = DateTime.Now;
                this.versionText = this.ReadMetadataValue(item);
                this.sizeText = "";
                this.itemOwner = "";
                this.itemNotes = "";
                this.itemSize = 0;
                // For one export scope, the physical folder name is added to filePath, and
                // folderPath records the combined path plus fileName for the log row. For example,
                // C:\Export with folder Tasks and file Item1 gives C:\Export\Tasks\Item1.
                if (this.exportScope == StringTable.ReadStringAt758Len8())
                {
                    extnofFile = this.GetPhysicalFileFolderName(item, RemoteObjectType.Folder);
                    if (!string.IsNullOrEmpty(extnofFile))
                        filePath = System.IO.Path.Combine(filePath, extnofFile);
                    this.folderPath = System.IO.Path.Combine(filePath, fileName);
                }
                // When ShouldExportFile refuses the item, the else branch below reads skipReason
                // to decide the result code and location.
                if (this.ShouldExportFile(item, filePath, fileName, 1, isAttachment))
                {
                    // Version metadata rows are only considered when a metadata file is requested
                    // and the web's version family, cast to int, is at least 1.
                    if (ExportSettings.Metadata.CreateMetadataFile && (int)item.GetParentList().GetParentWeb().GetVersion().GetFamily() >= 1)
                    {
                        // Version history is walked only when the settings ask for more than the
                        // latest version and the parent list's base template is not 112.
                        if (ExportSettings.FileOptions.VersionType != ExportVersionType.LatestVersion && item.GetParentList().GetBaseTemplate() != 112)
                        {
                            // The using block disposes the version collection even when the loop
                            // breaks early or a version throws.
                            using (ExportVersionCollection versions = item.GetVersions())
                            {
                                foreach (ExportItemVersion version in versions)
                                {
                                    try
                                    {
                                        #region Export version
                                        // CanExport is checked before each version so that a stop
                                        // takes effect between versions. The finally block below
                                        // still runs on break and writes a row with the values the
                                        // fields hold at that moment.
                                        if (!this.CanExport)
                                        {
                                            break;
                                        }

                                        // Per-version fields are reset. displayText is read from
                                        // the outer item, while the names come from the version's
                                        // own item.
                                        this.currentStep = StringTable.ReadText0922();
                                        this.itemName = version.GetItem().GetTitle();
                                        this.parentName = version.GetItem().GetParentFolder().GetTitle();
                                        this.displayText = this.ReadDisplayText(item);
                                        this.itemType = 0;
                                        this.resultCode = 0;
                                        this.errorMessage = "";
                                        this.itemUrl = "";
                                        this.fileLocation = "";
                                        this.sizeText = StringTable.ReadDefaultText();
                                        this.versionText = StringTable.ReadDefaultText();
                                        this.processedTime = DateTime.Now;
                                        // A version is selected when all versions are wanted, or
                                        // when one of the three filtered modes is active and
                                        // IsVersionIncluded accepts the version number and its
                                        // modified date.
                                        if (ExportSettings.FileOptions.VersionType == ExportVersionType.AllVersions
                                            || ((ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificDateVersions || ExportSettings.FileOptions.VersionType == ExportVersionType.MajorVersions)
                                            && this.IsVersionIncluded(-1, version.GetVersionNumber(), version.GetModified())))
                                        {
                                            // Clearing skipped here makes the item count as
                                            // exported in the final statistics, even if the
                                            // current-version branch later selects nothing.
                                            skipped = false;
                                            // The version's log row is labelled with this version
                                            // number instead of the default text.
                                            this.versionText = version.GetVersionNumber().ToString();
                                            this.versionCount++;
                                            if (ExportSettings.Metadata.ExportMetadataColumns != MetadataColumns.DoNotExport)
                                            {
                                                // Reading Result blocks until the permissions task
                                                // ends. If the task faulted, Result throws an
                                                // AggregateException, which the per-version catch
                                                // logs.
                                                if (itemPermissionsTask != null)
                                                    this.itemPermissions = itemPermissionsTask.Result;

                                                // The version's properties are passed both as field
                                                // values and as properties, with an empty file
                                                // directory and false as the last argument, unlike
                                                // the current-version call further down. The
                                                // returned size is added to itemSize.
                                                this.itemSize += this.ExportListItems(version.GetItem().GetParentList(), version.GetProperties(), version.GetProperties(), item.GetTitle(), string.Empty, contextId, false);
                                            }
                                            // folderPath is set to the metadata file's name, or to
                                            // the settings path when no MetadataFileExportPath
                                            // object is set, so the version row shows where its
                                            // metadata went.
                                            if (this.MetadataFileExportPath != null)
                                            {
                                                this.folderPath = this.MetadataFileExportPath.FileName;
                                            }
                                            else
                                            {
                                                this.folderPath = ExportSettings.Metadata.MetadataFileExportPath;
                                            }
                                        }
                                        #endregion
                                    }
                                    catch (Exception ex)
                                    {
                                        #region Catch Block
                                        // A failure in one version is logged and the loop goes on
                                        // to the next version. The item's result code is not
                                        // changed here.
                                        Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0932(), ex.Message);
                                        #endregion
                                    }
                                    finally
                                    {
                                        #region Finally Block
                                        // Each version gets its own row, labelled by joining
                                        // itemName, versionText and two StringTable strings, with
                                        // all four status arguments set to 0.
                                        if (this.writeItemLog)
                                        {
                                            this.BeginLogEntry();
                                            this.AddOrUpdateItemRow(this.itemName + StringTable.ReadStringAt784Len2() + this.versionText + StringTable.ReadText0942(), this.folderPath, 0, 0, 0, 0);
                                        }
                                        #endregion
                                    }
                                }
                            }
                        }
                        else if (item.GetParentList().GetParentWeb().GetVersion().GetFamily() == SPVersionFamily.Unknown)
                        {
                            // This branch is reached when version history is not walked and the
                            // family reports Unknown. It writes one row under the item's name
                            // instead of per-version rows.
                            this.BeginLogEntry();
                            this.AddOrUpdateItemRow(this.itemName, this.folderPath, 1, 1, 0, 0);
                        }
                    }
                    // fileDirectory defaults to the item's folder. When physical export runs, it
                    // is replaced by the list of written attachment paths, and that value is then
                    // passed to the current-version ExportListItems call.
                    string fileDirectory = filePath;

                    // The current version is exported when only the latest is wanted, when all
                    // versions are wanted, or when a filtered mode accepts the item's own version
                    // and modified date. Otherwise only the finally block runs for the rest of the
                    // item.
                    if (ExportSettings.FileOptions.VersionType == ExportVersionType.LatestVersion
                        || ExportSettings.FileOptions.VersionType == ExportVersionType.AllVersions
                        || ((ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificDateVersions || ExportSettings.FileOptions.VersionType == ExportVersionType.MajorVersions)
                        && this.IsVersionIncluded(-1, item.GetVersion(), item.GetModified())))
                    {
                        skipped = false;

                        // Attachment files are written only when physical export is enabled and
                        // the environment's view style is not 1.
                        if (ExportSettings.FileOptions.ExportPhysicalFile && ExportEnvironment.GetViewStyle() != 1)
                        {
                            this.currentStep = StringTable.ReadText0952();
                            // BuildAttachmentFolderName returns an empty string when the item has
                            // no attachments. Path.Combine with an empty second part returns
                            // filePath unchanged.
                            if (ExportSettings.FolderOptions.CreateFolderForAttachments)
                            {
                                string attachmentFolderName = this.BuildAttachmentFolderName(item);
                                filePath = System.IO.Path.Combine(filePath, attachmentFolderName);
                            }
                            // ExportAttachments writes one row per attachment itself, so
                            // writeItemLog is switched off to stop the finally block adding a
                            // duplicate row. The metadata step switches it back on.
                            fileDirectory = this.ExportAttachments(item, filePath, ref exportedFileCount);
                            this.writeItemLog = false;
                        }
                        // These fields are reset because ExportAttachments overwrote itemName,
                        // sizeText and folderPath with the last attachment's values.
                        this.sizeText = "";
                        this.versionText = this.ReadMetadataValue(item);
                        this.itemName = item.GetTitle();
                        this.parentName = item.GetParentFolder().GetTitle();
                        this.processedTime = DateTime.Now;
                        if (ExportSettings.Metadata.CreateMetadataFile)
                        {
                            this.currentStep = StringTable.ReadText0962();
                            if (itemPermissionsTask != null)
                                this.itemPermissions = itemPermissionsTask.Result;
                            // The metadata row for the current version uses the item's field
                            // values and properties, passes fileDirectory (the attachment path
                            // list or the folder) and true as the last argument, and adds the
                            // returned size to itemSize.
                            this.itemSize += this.ExportListItems(item.GetParentList(), item.GetFieldValues(), item.GetProperties(), item.GetTitle(), fileDirectory, contextId, true);
                            if (this.MetadataFileExportPath != null)
                            {
                                this.folderPath = this.MetadataFileExportPath.FileName;
                            }
                            else
                            {
                                this.folderPath = ExportSettings.Metadata.MetadataFileExportPath;
                            }
                            // When fileLocation equals one StringTable value and at least one
                            // attachment was written, the count is added between two more
                            // StringTable strings. For example, 3 attachments put 3 between those
                            // two texts.
                            if (this.fileLocation.Equals(StringTable.ReadStringAt32398Len34(), StringComparison.InvariantCultureIgnoreCase) && exportedFileCount > 0)
                            {
                                this.fileLocation = this.fileLocation + StringTable.ReadText0972() + exportedFileCount + StringTable.ReadText0982();
                            }
                            // This makes the finally block write the item's row after the metadata
                            // step, even though the attachment step switched logging off.
                            this.writeItemLog = true;
                        }

                        // The file row records the title, the processing time, the current user
                        // and the item's own version, not a historical version number.
                        this.UpsertFileRow(item.GetTitle(), this.processedTime, this.currentUser, item.GetVersion().ToString());
                        // These two counters only go up when the current version is selected. Runs
                        // that select only historical versions do not advance them.
                        this.exportedItemCount++;
                        this.writtenItemCount++;
                    }
                }
                else
                {
                    // A refused item clears skipped, so the finally block updates statistics
                    // instead of writing a skip location.
                    skipped = false;
                    this.skippedItemCount++;
                    if (!string.IsNullOrEmpty(this.skipReason))
                    {
                        // A non-empty skipReason gives result code -4, a fixed location text and
                        // the reason as the error message. Otherwise a default location is filled
                        // in only if nothing has set fileLocation yet.
                        this.resultCode = -4;
                        this.fileLocation = StringTable.ReadText0992();
                        this.errorMessage = this.skipReason;
                    }
                    else if (string.IsNullOrEmpty(this.fileLocation))
                    {
                        this.fileLocation = StringTable.ReadText1002();
                    }
                }
            }
            catch (Exception ex)
            {
                #region Catch block
                // Any exception in the item path sets result code -700 and switches the summary
                // row back on, so the failure is logged even after the attachment step had
                // switched logging off.
                this.writeItemLog = true;
                this.resultCode = -700;
                this.errorMessage = ex.Message;
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText1012(), ex.Message);
                #endregion
            }
            finally
            {
                #region Finally Block

                // The caller's fileSize is added to the running total whether the item was
                // exported, refused or failed.
                this.totalSize += fileSize;
                if (ExportSettings.Metadata.CreateMetadataFile && ExportSettings.FileOptions.ExportPhysicalFile && ExportEnvironment.GetViewStyle() != 1)
                {
                    // This applies to physical plus metadata export outside view style 1. A
                    // non-attachment item with no attachment names and result code 1 keeps its
                    // location, with null turned into an empty string. An attachment call
                    // suppresses the item row.
                    if (item.GetAttachments() != null && item.GetAttachments().GetNames().Count == 0 && this.resultCode == 1 && !isAttachment)
                    {
                        this.fileLocation = this.fileLocation ?? string.Empty;
                    }
                    else if (isAttachment)
                    {
                        this.writeItemLog = false;
                    }
                }
                else if (ExportEnvironment.GetViewStyle() != 0)
                {
                    // In any view style other than 0 without the combined export above, only
                    // attachment calls suppress the summary row.
                    if (isAttachment)
                    {
                        this.writeItemLog = false;
                    }
                }
                // A skipped item gets one of two location texts, depending on which kind of export
                // is enabled. In every other case, including a skipped item with neither kind
                // enabled, the license and progress statistics advance using itemSize and
                // exportedFileCount.
                if (skipped && ExportSettings.Metadata.CreateMetadataFile)
                    this.fileLocation = StringTable.ReadText1022();
                else if (skipped && ExportSettings.FileOptions.ExportPhysicalFile)
                    this.fileLocation = StringTable.ReadText1032();
                else
                {
                    ExportSettingsModel.LicenseChecker.UpdateExportStatistics(this.itemSize);
                    ExportSettingsModel.ProgressTracker.IncrementExportStatistics();
                    ExportSettingsModel.ProgressTracker.UpdateObjectProcessed(this.exportMethod, this.exportScope, this.itemSize, exportedFileCount, ExportSettings.GetExportMode());
                    ExportSettingsModel.ProgressTracker.NotifyProgress();
                }
                if (this.writeItemLog)
                {
                    // currentFileSize still holds the last attachment's size from
                    // ExportAttachments. It is cleared before the summary row with status values
                    // 1,1,0,0 is started.
                    this.currentFileSize = 0;
                    this.BeginLogEntry();
                    this.AddOrUpdateItemRow(this.itemName, this.folderPath, 1, 1, 0, 0);
                }

                // Progress is reported for every item that reaches the finally block, after its
                // row is written.
                this.RemoteProgress();

                // The permissions task is disposed only once it has run to completion. A task
                // whose Result was never read may still be running and is left alone.
                if (itemPermissionsTask != null && itemPermissionsTask.Status == TaskStatus.RanToCompletion)
                {
                    itemPermissionsTask.Dispose();
                    itemPermissionsTask = null;
                }

                #endregion
            }

        }

        /// <summary>
        /// Exports the attachments of the item into the specified folder
        /// </summary>
        /// <param name="item">Item</param>
        /// <param name="filePath">Folder path</param>
        /// <param name="exportedCount">Number of exported attachments</param>
        /// <returns>Exported file paths</returns>
        private string ExportAttachments(ExportItem item, string filePath, ref int exportedCount)
        {
            // Each written attachment's path is added here, followed by a StringTable separator,
            // and the string is returned to the caller as fileDirectory. Two files give pathA,
            // separator, pathB, separator.
            string allAttachments = string.Empty;
            // These two flags together choose the row status. A write that was attempted but
            // failed gives 0,0,0,0; every other case, including a skipped or thrown attachment,
            // gives 0,0,1,1.
            bool isExported = false;
            bool exportAttempted = false;
            DocumentRecord attachment = null;
            // Both dates default to now and are replaced by the item's created and modified dates
            // when it has attachments. They are then passed to WriteFile.
            DateTime createdDate = DateTime.Now;
            DateTime modifiedDate = DateTime.Now;
            // itemSize restarts at 0 here, dropping any size the version loop added. The caller
            // adds the metadata size afterwards.
            this.itemSize = 0;
            try
            {
                if (item.GetAttachments() != null && item.GetAttachments().GetNames().Count > 0)
                {
                    createdDate = item.GetCreated();
                    modifiedDate = item.GetModified();
                    // For base template 108, itemType is set to 0 for the attachment rows.
                    if (item.GetParentList().GetBaseTemplate() == 108)
                    {
                        this.itemType = 0;
                    }
                    foreach (string attachmentName in item.GetAttachments().GetNames())
                    {
                        isExported = false;
                        exportAttempted = false;
                        try
                        {
                            // The attachment is looked up by name each time. If this or any later
                            // step throws, the error is logged, and the finally block still writes
                            // a row with whatever itemName and folderPath hold.
                            attachment = item.GetAttachments().GetAttachment(attachmentName);
                            this.itemName = attachment.GetTitle();
                            // The size is read from the attachment's property bag under a
                            // StringTable key, converted to a long and then to kilobytes. A
                            // non-numeric value throws and ends work on this attachment.
                            this.attachmentSize = this.ToKilobyteCount(Convert.ToInt64(attachment.GetProperties()[StringTable.ReadStringAt1942Len24()]));
                            this.sizeText = this.attachmentSize.ToString();
                            this.totalDocumentSize += this.attachmentSize;
                            this.currentFileSize = this.attachmentSize;
                            // The target folder is created on demand, so the first attachment
                            // creates it.
                            if (!FileSystemHelpers.DirectoryHelper.DirectoryExists(filePath))
                                FileSystemHelpers.DirectoryHelper.CreateDirectory(filePath);

                            string attachmentPath = System.IO.Path.Combine(filePath, attachment.GetName());
                            // With masking on and a file already at the target, the name from
                            // BuildAlternateFileName is used. It keeps the part of the attachment
                            // name from the last separator onward as the extension, or no
                            // extension when there is no separator.
                            if (FileSystemHelpers.FileHelper.FileExists(attachmentPath) && ExportSettings.FileOptions.FileMaskingOption)
                            {
                                string alternateName = this.BuildAlternateFileName(item, attachmentPath);
                                int extensionIndex = attachment.GetName().LastIndexOf(StringTable.ReadExtensionSeparator());
                                string extension = extensionIndex >= 0 ? attachment.GetName().Substring(extensionIndex) : string.Empty;
                                attachmentPath = System.IO.Path.Combine(filePath, alternateName + extension);
                            }
                            // folderPath is set before the write so that the row in the finally
                            // block shows the target path even if WriteFile fails.
                            this.folderPath = attachmentPath;
                            // exportedBytes grows by the attachment's reported size before the
                            // write, whether or not the file is then written.
                            this.exportedBytes += (ulong)attachment.GetSize();
                            // The file is written when the target is free or overwriting is
                            // allowed. Otherwise the attachment gets result code 2 and a fixed
                            // location text, and the caller's summary row is switched off.
                            if (!FileSystemHelpers.FileHelper.FileExists(attachmentPath) || ExportSettings.FileOptions.FileOverWriteOption)
                            {
                                isExported = this.WriteFile(attachmentPath, attachment, createdDate, modifiedDate, null);
                                exportAttempted = true;
                                if (isExported)
                                {
                                    // When the current web's version family is above 1, the size
                                    // text and the three size counters are advanced again with the
                                    // kilobyte size after a successful write.
                                    if ((int)ExportEnvironment.GetCurrentWeb().GetVersion().GetFamily() > 1)
                                    {
                                        this.sizeText = this.attachmentSize.ToString();
                                        this.totalDocumentSize += this.attachmentSize;
                                        this.currentFileSize = this.attachmentSize;
                                        this.exportedBytes += (ulong)this.attachmentSize;
                                    }
                                    // itemSize takes the raw size property value, not the kilobyte
                                    // figure held in attachmentSize.
                                    this.itemSize += Convert.ToInt64(attachment.GetProperties()[StringTable.ReadStringAt1942Len24()]);
                                }
                            }
                            else
                            {
                                this.writeItemLog = false;
                                this.resultCode = 2;
                                this.fileLocation = StringTable.ReadText0892();
                            }
                            // Only files that were written join the returned list and the ref
                            // count. For example, three attachments with one left alone because it
                            // already exists give a count of 2.
                            if (isExported)
                            {
                                allAttachments = allAttachments + attachmentPath + StringTable.ReadText172();
                                exportedCount = exportedCount + 1;
                            }
                        }
                        catch (Exception ex)
                        {
                            Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0902(), ex.Message);
                        }
                        finally
                        {
                            // A row is written for every attachment name, including ones that
                            // threw, because this runs in the finally block.
                            this.BeginLogEntry();
                            if (exportAttempted && !isExported)
                            {
                                this.AddOrUpdateItemRow(this.itemName, this.folderPath, 0, 0, 0, 0);
                            }
                            else
                            {
                                this.AddOrUpdateItemRow(this.itemName, this.folderPath, 0, 0, 1, 1);
                            }
                        }
                    }
                }
                else if (!ExportSettings.Metadata.CreateMetadataFile)
                {
                    // With no attachments and no metadata file, the item gets its row here. The
                    // caller has switched writeItemLog off and will not switch it back on without
                    // a metadata file.
                    this.fileLocation = StringTable.ReadText0912();
                    this.BeginLogEntry();
                    this.AddOrUpdateItemRow(this.itemName, this.folderPath, 1, 1, 0, 0);
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0902(), ex.Message);
            }
            // The result is an empty string when no attachment was written or when the outer
            // lookup threw.
            return allAttachments;
        }

        /// <summary>
        /// Retrieves the alternate file name and replaces the name macros with the actual values
        /// </summary>
        /// <param name="item">Item</param>
        /// <param name="filePath">Original file path</param>
        /// <returns>Alternate file name</returns>
        private string BuildAlternateFileName(ExportItem item, string filePath)
        {
            // The result stays empty when no alternate template is set or when a replacement
            // throws. ExportAttachments then joins only the extension to the folder.
            string alternateName = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(ExportSettings.FileOptions.AlternateFileName))
                {
                    // Tokens are replaced one after another with the list name, the web name, the
                    // current time, the site name, the version, the modified and created dates and
                    // the original file name without its extension. Every occurrence of each token
                    // is replaced.
                    alternateName = ExportSettings.FileOptions.AlternateFileName;
                    alternateName = alternateName.Replace(StringTable.ReadText063(), item.GetParentList().GetName());
                    alternateName = alternateName.Replace(StringTable.ReadText252(), item.GetParentWeb().GetName());
                    alternateName = alternateName.Replace(StringTable.ReadStringAt2212Len22(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                    alternateName = alternateName.Replace(StringTable.ReadStringAt1098Len20(), ExportSettings.GetSiteName());
                    alternateName = alternateName.Replace(StringTable.ReadStringAt2238Len30(), item.GetVersion().ToString());
                    alternateName = alternateName.Replace(StringTable.ReadStringAt6Len28(), item.GetModified().ToString(StringTable.ReadText205()));
                    alternateName = alternateName.Replace(StringTable.ReadStringAt11708Len26(), item.GetCreated().ToString(StringTable.ReadText205()));
                    alternateName = alternateName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(filePath));
                    // The numbering token is first swapped for a marker. Numbers from 1 upward are
                    // then tried until the path built from the original folder, the numbered name
                    // and the original extension does not exist. If the names for 1 and 2 exist, 3
                    // is used.
                    if (alternateName.Contains(StringTable.ReadStringAt44562Len14()))
                    {
                        int counter = 1;
                        alternateName = alternateName.Replace(StringTable.ReadStringAt44562Len14(), StringTable.ReadText001());
                        string numberedName = alternateName.Replace(StringTable.ReadText001(), counter.ToString());
                        string numberedPath = string.Format(StringTable.ReadText002(), System.IO.Path.GetDirectoryName(filePath), numberedName, System.IO.Path.GetExtension(filePath));
                        while (FileSystemHelpers.FileHelper.FileExists(numberedPath))
                        {
                            counter++;
                            numberedName = alternateName.Replace(StringTable.ReadText001(), counter.ToString());
                            numberedPath = string.Format(StringTable.ReadText002(), System.IO.Path.GetDirectoryName(filePath), numberedName, System.IO.Path.GetExtension(filePath));
                        }
                        alternateName = numberedName;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText085(), ex.Message);
            }
            return alternateName;
        }

        /// <summary>
        /// Converts an owner account into a name usable in a file name
        /// </summary>
        /// <param name="ownerName">Owner account</param>
        /// <returns>Valid owner name</returns>
        private string FormatOwnerName(string ownerName)
        {
            string result = "";
            try
            {
                if (ownerName.Contains(StringTable.ReadText216()))
                {
                    string[] parts = ownerName.Split(new char[] { '@' });
                    // A second part without '.' makes LastIndexOf return -1, so Substring throws.
                    // The catch logs it and result stays empty. A null ownerName ends the same
                    // way.
                    parts[1] = parts[1].Substring(0, parts[1].LastIndexOf('.'));
                    result = string.Format(StringTable.ReadStringAt8246Len14(), parts[1], parts[0]);
                }
                else
                {
                    result = ownerName;
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0882(), ex.Message);
            }
            // Whatever was built, including an empty string after a failure, passes through
            // SanitizeFileName before it is returned.
            return this.SanitizeFileName(result);
        }

        /// <summary>
        /// Retrieves the version file name and replaces the name macros with the actual values
        /// </summary>
        /// <param name="document">Document</param>
        /// <param name="fileVersion">File version</param>
        /// <returns>Version file name</returns>
        private string BuildVersionFileName(DocumentRecord document, ExportFileVersion fileVersion)
        {
            // The result stays empty when no version-name template is set or a replacement throws.
            string versionName = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(ExportSettings.FileOptions.VersionFileName))
                {
                    versionName = ExportSettings.FileOptions.VersionFileName;
                    versionName = versionName.Replace(StringTable.ReadText063(), document.GetParentList().GetName());
                    versionName = versionName.Replace(StringTable.ReadStringAt2212Len22(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                    // The file-name token comes from the file version's list item when one is
                    // given and it has a value under a StringTable key. That value picks between
                    // another field and the item's file name. Without a file version, the
                    // document's own fields decide in the same way.
                    if (fileVersion != null && fileVersion.GetListItem().GetFieldValues()[StringTable.ReadStringAt5800Len22()] != null)
                    {
                        if (fileVersion.GetListItem().GetFieldValues()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                        {
                            versionName = versionName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(fileVersion.GetListItem().GetFieldValues()[StringTable.ReadText070()].ToString()));
                        }
                        else
                        {
                            versionName = versionName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(fileVersion.GetListItem().GetFileName()));
                        }
                    }
                    else if (document.GetFieldValues()[StringTable.ReadStringAt5800Len22()] != null && document.GetFieldValues()[StringTable.ReadStringAt5800Len22()].ToString().Equals(StringTable.ReadText069()))
                    {
                        versionName = versionName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(document.GetFieldValues()[StringTable.ReadText070()].ToString()));
                    }
                    else
                    {
                        versionName = versionName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(document.GetFileName()));
                    }
                    // The version token takes the document's version when no file version is
                    // given, and the file version's number otherwise.
                    if (fileVersion == null)
                    {
                        versionName = versionName.Replace(StringTable.ReadStringAt2238Len30(), document.GetVersion().ToString());
                    }
                    else
                    {
                        versionName = versionName.Replace(StringTable.ReadStringAt2238Len30(), fileVersion.GetVersionNumber().ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText085(), ex.Message);
            }
            return versionName;
        }

        /// <summary>
        /// Retrieves the alternate file name of a list item and replaces the name macros with the actual values
        /// </summary>
        /// <param name="itemInfo">List item</param>
        /// <param name="filePath">Original file path</param>
        /// <returns>Alternate file name</returns>
        private string BuildAlternateListFileName(RemoteSiteModel.ExportItemInfo itemInfo, string filePath)
        {
            // This mirrors BuildAlternateFileName for list items and adds tokens for a GUID,
            // author, editor, ID, two field values and the folder. Created and modified use the
            // same format string as the current time.
            string alternateName = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(ExportSettings.FileOptions.AlternateFileName))
                {
                    alternateName = ExportSettings.FileOptions.AlternateFileName;
                    alternateName = alternateName.Replace(StringTable.ReadText063(), itemInfo.GetParentList().GetName());
                    alternateName = alternateName.Replace(StringTable.ReadStringAt2212Len22(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                    alternateName = alternateName.Replace(StringTable.ReadStringAt1098Len20(), ExportSettings.GetSiteName());
                    alternateName = alternateName.Replace(StringTable.ReadStringAt11708Len26(), itemInfo.GetCreated().ToString(StringTable.ReadStringAt14974Len30()));
                    alternateName = alternateName.Replace(StringTable.ReadStringAt6Len28(), itemInfo.GetModified().ToString(StringTable.ReadStringAt14974Len30()));
                    // A new GUID is made on every call, so two calls with the same template give
                    // different names.
                    alternateName = alternateName.Replace(StringTable.ReadStringAt6276Len12(), Guid.NewGuid().ToString(StringTable.ReadGuidFormat()));
                    // Author and editor go through FormatOwnerName, which rewrites one account
                    // form and replaces characters that are invalid in file names.
                    alternateName = alternateName.Replace(StringTable.ReadText064(), this.FormatOwnerName(itemInfo.GetAuthor()));
                    alternateName = alternateName.Replace(StringTable.ReadText065(), this.FormatOwnerName(itemInfo.GetEditor()));
                    // Field values are read by StringTable keys and converted with ToString. A
                    // null value throws, and the catch then returns the name as built so far.
                    alternateName = alternateName.Replace(StringTable.ReadText066(), itemInfo.GetFieldValues()[StringTable.ReadStringAt1810Len4()].ToString());
                    alternateName = alternateName.Replace(StringTable.ReadText067(), itemInfo.GetId().ToString());
                    alternateName = alternateName.Replace(StringTable.ReadStringAt10778Len20(), System.IO.Path.GetFileNameWithoutExtension(filePath));
                    alternateName = alternateName.Replace(StringTable.ReadStringAt2238Len30(), itemInfo.GetFieldValues()[StringTable.ReadStringAt23068Len32()].ToString());
                    if (alternateName.Contains(StringTable.ReadText068()))
                    {
                        // The folder token becomes the last segment of the directory part of the
                        // item's Url. If no separator is found, LastIndexOf gives -1 and the whole
                        // directory name is used.
                        string directoryName = System.IO.Path.GetDirectoryName(itemInfo.Url);
                        alternateName = alternateName.Replace(StringTable.ReadText068(), directoryName.Substring(directoryName.LastIndexOf(StringTable.ReadPathSeparator()) + 1));
                    }
                    // Numbering works the same way as in BuildAlternateFileName: the lowest number
                    // from 1 upward whose path does not exist yet.
                    if (alternateName.Contains(StringTable.ReadStringAt44562Len14()))
                    {
                        int counter = 1;
                        alternateName = alternateName.Replace(StringTable.ReadStringAt44562Len14(), StringTable.ReadText001());
                        string numberedName = alternateName.Replace(StringTable.ReadText001(), counter.ToString());
                        string numberedPath = string.Format(StringTable.ReadText002(), System.IO.Path.GetDirectoryName(filePath), numberedName, System.IO.Path.GetExtension(filePath));
                        while (FileSystemHelpers.FileHelper.FileExists(numberedPath))
                        {
                            counter++;
                            numberedName = alternateName.Replace(StringTable.ReadText001(), counter.ToString());
                            numberedPath = string.Format(StringTable.ReadText002(), System.IO.Path.GetDirectoryName(filePath), numberedName, System.IO.Path.GetExtension(filePath));
                        }
                        alternateName = numberedName;
                    }
                }
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0872(), ex.Message);
            }
            return alternateName;
        }

        /// <summary>
        /// Retrieves the attachment folder name and replaces file name and site name with the actual values
        /// </summary>
        /// <param name="nodeName">Item</param>
        /// <returns>Attachment folder name</returns>
        private string BuildAttachmentFolderName(ExportItem nodeName)
        {
            // The result stays empty when no folder template is set or the item has no
            // attachments. The caller's Path.Combine then leaves the path unchanged.
            string attachmentFolderName = string.Empty;
            try
            {
                if (ExportSettings.FileOptions.AttachmentFolderName != null && nodeName.HasAttachments())
                {
                    attachmentFolderName = ExportSettings.FileOptions.AttachmentFolderName;
                    attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadText063(), nodeName.GetParentList().GetName());
                    attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadText252(), nodeName.GetParentList().GetParentWeb().GetName());
                    attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadStringAt1098Len20(), ExportSettings.GetSiteName());
                    attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadStringAt2212Len22(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                    attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadText0842(), nodeName.GetVersionNumber().ToString());
                    // The value under one StringTable key is used when the field values contain
                    // it. Otherwise the value under ReadNameKey fills the same token.
                    if (nodeName.GetFieldValues().Contains(StringTable.ReadText0262()))
                        attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadText0852(), nodeName.GetFieldValues()[StringTable.ReadText0262()].ToString());
                    else
                        attachmentFolderName = attachmentFolderName.Replace(StringTable.ReadText0852(), nodeName.GetFieldValues()[StringTable.ReadNameKey()].ToString());
                    // The finished name is sanitized, so characters such as ':' or '/' in list or
                    // web names become underscores.
                    attachmentFolderName = this.SanitizeFileName(attachmentFolderName);
                }
            }
            catch (Exception ex)
            {
                // A failure leaves -700 and the message in the shared result fields that the
                // caller's later rows use. The caller carries on with an empty folder name.
                this.resultCode = -700;
                this.errorMessage = ex.Message;
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0862(), ex.Message);
            }
            return attachmentFolderName;
        }

        /// <summary> Returns a valid File name</summary>
        private string SanitizeFileName(string str)
        {
            #region Initial declarations

            StringBuilder Path = new StringBuilder(str);
            #endregion
            try
            {
                //Used to replace characters that are not allowed in file names with an underscore

                char[] charList = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' };

                // Each of the nine listed characters is replaced in place. For example, a:b/c
                // becomes a_b_c, and all other characters pass through unchanged.
                foreach (char ch in charList)
                {
                    Path.Replace(ch, '_');
                }

            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0832(), ex.Message);

            }
            return Path.ToString();

        }

        /// <summary>
        /// Retrieves the version folder name and replaces the name macros with the actual values
        /// </summary>
        /// <param name="document">Document</param>
        /// <param name="versionLabel">Version label</param>
        /// <returns>Version folder name</returns>
        private string BuildVersionFolderName(DocumentRecord document, string versionLabel)
        {
            string folderName = string.Empty;
            try
            {
                // The latest-version template is used only in latest-version mode; every other
                // mode uses the general version-folder template.
                if (ExportSettings.FileOptions.VersionType == ExportVersionType.LatestVersion)
                {
                    folderName = ExportSettings.FileOptions.LatestVersionFolderName;
                }
                else
                {
                    folderName = ExportSettings.FileOptions.VersionFolderName;
                }
                // The list name, current time and version label replace their tokens. A null
                // template makes this first Replace throw, and the catch then returns null rather
                // than an empty string.
                folderName = folderName.Replace(StringTable.ReadText063(), document.GetParentList().GetName());
                folderName = folderName.Replace(StringTable.ReadStringAt2212Len22(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));
                folderName = folderName.Replace(StringTable.ReadStringAt2238Len30(), versionLabel);
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0822(), ex.Message);
            }
            return folderName;
        }
    }
}

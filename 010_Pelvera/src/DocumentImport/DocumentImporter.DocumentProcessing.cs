/*
 * Decides for each item whether it should be imported, then uploads it and applies its metadata
 * and permissions. ProcessDocument resets the per-item status fields and gathers metadata. It runs
 * CheckRequiredColumns, the metadata rule, the filter, the pending-action check and the name
 * checks. If any of these excludes the item, it writes the log entry and returns false. ImportFile
 * uploads or moves the content, writes fields, runs metadata and version steps, applies
 * permissions and updates the counters. The methods share instance fields such as currentErrorNo,
 * currentErrorText, currentComments, currentAuthor, fileSize and isMandatoryColumnMissing.
 * CheckRequiredColumns must have run before ImportFile, because ImportFile stops at once when that
 * flag is set.
 */
using System;
using System.IO;
using System.Data;
using System.Net;
using System.Text;
using System.Globalization;
using System.Collections.Generic;

using Pelvera.DocKIT;
using BdcFields;
using Logging;
using Evaluation;
using Resources;
using MetadataParsing;

namespace DocumentImport
{
    /// <summary>
    /// Importing class to perform importing task
    /// </summary>
	public partial class DocumentImporter : ImportBase, IDocumentMapper, IColumnValueSource, IDisposableSource
	{
        #region Private and Internal methods

        /// <summary>
        /// Imports a document into the destination document library.
		/// </summary>
        /// <param name="document">Destination document.</param>
        /// <param name="filePath">Path of the file to import.</param>
        /// <param name="releaseMemory">true to release memory after the document is imported.</param>
        /// <param name="updateCounters">true to update the imported file counters.</param>
		/// <returns></returns>
		private bool ImportFile(RemoteDocument document, string filePath, bool releaseMemory, bool updateCounters)
		{
            // The stream is opened only in the branch that uploads the file from disk; the finally
            // block below closes it only when it was opened.
            FileStream file = null;
            string versionComment = string.Empty;
			
			// Stays false on the early return and whenever an exception is caught, so the caller
			// sees any failure as a false result.
			bool ret = false;

            try
            {
                // The -10 status comes from the earlier required-column check. Nothing has been
                // opened yet, so returning here skips the upload entirely.
                if (isMandatoryColumnMissing)
                {
                    currentErrorNo = -10;
                    currentErrorText = ResourceStrings.MandatoryColumnMissingStatus();
                    return false;
                }

                try
                {
                    try
                    {
                        // folderPrepared records whether TryPrepareFolder succeeded. Later it
                        // decides whether currentAuthor is swapped to originalAuthor around
                        // ImportFileMetadata.
                        bool folderPrepared = false;
                        string originalAuthor = ResourceStrings.DefaultAuthor();

                        // In move mode an existing document is handled by TryUploadItem, which
                        // returns its author and size as text. That text is turned into a long,
                        // scaled by ToKilobytes and written back as text. Non-numeric size text
                        // makes Convert.ToInt64 throw, which the catch below reports with status
                        // -7.
                        if (isMoveEnabled && document.Exists)
                        {
                            ret = TryUploadItem(document, out currentAuthor, out fileSizeText);
                            fileSize = ToKilobytes(Convert.ToInt64(fileSizeText));
                            fileSizeText = fileSize.ToString();
                        }
                        else
                        {
                            // The author is read before ApplyFileUsers runs, so currentAuthor
                            // holds the document's author as it was before the file's users were
                            // applied.
                            currentAuthor = document.Author;
                            ApplyFileUsers(document);

                            if (AppConfig.KeepExistingAuthor)
                            {
                                // ResetStatus runs before the author is read and again after
                                // TryPrepareFolder, so the Author read inside the comparison comes
                                // after the preparation step.
                                document.ResetStatus();
                                if (document.Exists && !document.IsCheckedOut)
                                {
                                    originalAuthor = document.Author;
                                    folderPrepared = TryPrepareFolder(document);
                                    document.ResetStatus();
                                    if (folderPrepared)
                                    {
                                        // Example: currentAuthor "alice" and originalAuthor
                                        // "ALICE" compare equal without case, so the author is
                                        // re-read from the document after preparation. If the two
                                        // names differ, currentAuthor wins.
                                        if (string.Compare(currentAuthor, originalAuthor, true, CultureInfo.InvariantCulture) == 0)
                                        {
                                            originalAuthor = document.Author;
                                        }
                                        else
                                        {
                                            originalAuthor = currentAuthor;
                                        }
                                    }
                                    else
                                    {
                                        // A failed preparation is only logged; the import goes on
                                        // with originalAuthor as read before the attempt and
                                        // folderPrepared false.
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.PrepareFolderId(), ResourceStrings.PrepareFolderFailedLog(), AppConfig.SiteName, currentComments);
                                    }
                                }
                            }

                            // The expanded comment template becomes the check-in comment passed to
                            // every upload call below.
                            versionComment = ExpandPathTemplate(AppConfig2.CheckInSettings.CommentTemplate, false);

                            // Whether the upload leaves the document checked out depends only on
                            // the configured check-in status.
                            bool isCheckOut = AppConfig2.CheckInSettings.DocumentStatus == ImportOptions.DocumentStatusOptions.CheckOut;

                            // Four conditions must all hold: a content type whose id has the
                            // configured prefix, a folder or document set item type, a non-empty
                            // LastResult and a target folder name. Then a small generated text is
                            // uploaded in place of the file at filePath.
                            if (currentContentType != null && currentContentType.Id.StartsWith(ResourceStrings.ContentTypeIdPrefix(), StringComparison.InvariantCultureIgnoreCase)
                                && (itemType == ResourceStrings.FolderItemType() || itemType == ResourceStrings.DocumentSetItemType())
                                && !string.IsNullOrEmpty(document.LastResult) && !string.IsNullOrEmpty(targetFolderName))
                            {
                                StringBuilder builder = new StringBuilder();
                                try
                                {
                                    // The resource template is formatted with LastResult as the
                                    // first argument and the content type's display name as the
                                    // second.
                                    builder.AppendFormat(Pelvera.Dockit.Importing.Properties.Resources.ResourceManager.GetString(ResourceStrings.LinkFileTemplateKey()), document.LastResult, currentContentType.DisplayName);
                                    using (MemoryStream ms = new MemoryStream())
                                    {
                                        using (StreamWriter sw = new StreamWriter(ms))
                                        {
                                            sw.Write(builder.ToString());
                                            // The writer is flushed and the stream rewound to
                                            // position 0 before uploading. Without the rewind the
                                            // upload would start reading at the end of the written
                                            // text.
                                            sw.Flush();
                                            ms.Position = 0;
                                            ret = document.UploadFile(ms, isCheckOut, out currentAuthor, versionComment, true);
                                            // A generated file has no real size, so fileSize is
                                            // fixed at 1 and the size text comes from a resource
                                            // string.
                                            fileSize = 1d;
                                            fileSizeText = ResourceStrings.LinkFileSizeText();
                                        }
                                    }
                                }
                                catch (Exception nEx3)
                                {
                                    // A failure here is noted in currentComments and logged. The
                                    // !ret branch below then still sets the -1 import-failed
                                    // status.
                                    ret = false;
                                    currentComments = ResourceStrings.LinkFileFailedPrefix() + nEx3.Message;
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.PrepareFolderId(), ResourceStrings.LinkFileFailedLog(), nEx3.Message);
                                }
                            }
                            else
                            {
                                // FileShare.Read lets other readers open the file while it is
                                // being uploaded.
                                file = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.Read);

                                // The metadata-updating upload is used when import settings or a
                                // target library exist and metadata updates are not switched off.
                                // Otherwise the plain upload below is used.
                                if ((importSettings != null || targetLibrary != null) && !AppConfig2.DateFormats.SkipMetadataUpdate)
                                {
                                    // Example: fileSize 300, SizeLimit 250 and IgnoreSizeLimit
                                    // false make sizeLimitExceeded true. The case is logged, and
                                    // false is passed as the upload's last argument.
                                    bool sizeLimitExceeded = fileSize > AppConfig2.CheckInSettings.SizeLimit && !AppConfig2.CheckInSettings.IgnoreSizeLimit;
                                    if (sizeLimitExceeded)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.ImportFileId(), ResourceStrings.MetadataSizeLimitLogStart(), filePath, ResourceStrings.MetadataSizeLimitLogEnd(), sizeLimitExceeded);
                                    }

                                    ret = document.UploadFileUpdatingMetadata(file, isCheckOut, out currentAuthor, versionComment, !sizeLimitExceeded);

                                    // The content type name and id are written after the upload.
                                    // The error text from each ApplyFieldValue call is not read,
                                    // so a field that fails to set does not change ret.
                                    if (currentContentType != null)
                                    {
                                        string errorText = string.Empty;
                                        document.ApplyFieldValue(ColumnRegistry.ContentTypeField, currentContentType.DisplayName, out errorText);
                                        document.ApplyFieldValue(ColumnRegistry.ContentTypeIdField, currentContentType.Id, out errorText);
                                    }

                                    // The source path value is written only when its field exists
                                    // and is among the list's fields.
                                    if (ColumnRegistry.SourcePathField != null && ColumnRegistry.ListFields.Contains(ColumnRegistry.SourcePathField))
                                    {
                                        string errorText = string.Empty;
                                        document.ApplyFieldValue(ColumnRegistry.SourcePathField, sourcePathValue, out errorText);
                                    }

                                    if (ColumnRegistry.FixedFieldValues != null && ColumnRegistry.FixedFieldValues.Count > 0)
                                    {
                                        // Only fixed values whose field is among the list fields
                                        // are applied; the other entries are passed over without
                                        // notice.
                                        foreach (KeyValuePair<BdcField, string> entry in ColumnRegistry.FixedFieldValues)
                                        {
                                            if (ColumnRegistry.ListFields.Contains(entry.Key))
                                            {
                                                string errorText = string.Empty;
                                                document.ApplyFieldValue(entry.Key, entry.Value, out errorText);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // Same size-limit test as above, for an upload that sends the
                                    // content without updating metadata.
                                    bool sizeLimitExceeded = fileSize > AppConfig2.CheckInSettings.SizeLimit && !AppConfig2.CheckInSettings.IgnoreSizeLimit;
                                    if (sizeLimitExceeded)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.ImportFileId(), ResourceStrings.SizeLimitLogStart(), filePath, ResourceStrings.SizeLimitLogEnd(), sizeLimitExceeded);
                                    }

                                    ret = document.UploadFile(file, isCheckOut, out currentAuthor, versionComment, !sizeLimitExceeded);
                                }
                            }
                        }

                        document.ResetStatus();

                        // Every failed upload gets status -1. In move mode the text says the move
                        // failed, and the folder is rolled back only when rollbackOnFailure is
                        // set.
                        if (!ret)
                        {
                            currentErrorNo = -1;
                            currentErrorText = ResourceStrings.ImportFailedStatus();
                            if (isMoveEnabled)
                            {
                                currentErrorText = ResourceStrings.MoveFailedStatus();
                                if (rollbackOnFailure)
                                {
                                    TryRollbackFolder(document);
                                }
                            }
                        }
                        else
                        {
                            // Counters change only when currentErrorNo is 1 (a new file, counted
                            // as checked out or not by isCheckOutRequired) or 3 (an overwrite).
                            // Any other value leaves every counter as it was.
                            if (updateCounters)
                            {
                                if (currentErrorNo == 1)
                                {
                                    importedFileSize += fileSize;
                                    if (isCheckOutRequired)
                                    {
                                        WrittenFilesWithCheckedOut++;
                                    }
                                    else
                                    {
                                        WrittenFilesWithoutCheckedOut++;
                                    }
                                }
                                else if (currentErrorNo == 3)
                                {
                                    importedFileSize += fileSize;
                                    WrittenFilesOverwrittenFiles++;
                                }
                            }

                            // While ImportFileMetadata runs, currentAuthor holds the author chosen
                            // during folder preparation. Afterwards it goes back to the document's
                            // current author.
                            if (folderPrepared)
                            {
                                currentAuthor = originalAuthor;
                            }

                            if (ret)
                            {
                                // ImportFileMetadata and then ReconcileVersion each run only when
                                // every step before them succeeded. The first false result stops
                                // the chain.
                                ret = ImportFileMetadata(document);
                            }

                            if (folderPrepared)
                            {
                                currentAuthor = document.Author;
                            }

                            if (ret)
                            {
                                ret = ReconcileVersion(document);
                            }

                            try
                            {
                                // Permissions are set only while the document is checked out.
                                // currentComments is saved and restored around the call, so any
                                // text TrySetFolderPermissions writes there is dropped and only
                                // the not-set note is added.
                                if (document.IsCheckedOut)
                                {
                                    string comments = currentComments;
                                    bool permissionsFailed = !TrySetFolderPermissions(document);
                                    currentComments = comments;
                                    document.ResetStatus();
                                    if (permissionsFailed)
                                    {
                                        currentComments = CombinePath(currentComments, ResourceStrings.PermissionsNotSetComment());
                                    }
                                }
                            }
                            catch (Exception nEx)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.SetPermissionsId(), nEx.Message);
                            }

                            #region Apply NTFS permissions

                            // The credentials must be a NetworkCredential; any other type makes
                            // the cast throw, and the catch below reports that as an import
                            // failure.
                            NetworkCredential nc = (NetworkCredential)credentials;
                            // The mapping is applied only for AssignFromMapping and only when the
                            // user is in a site group or mapped for this document.
                            // ifSetNTFSPermission is cleared first. An unmapped user gets a
                            // comment instead.
                            if (AppConfig2.NtfsOptions.MappingOption == NTFSMappingOptions.AssignFromMapping)
                            {
                                if (IsUserInSiteGroup(nc.UserName) || IsUserMapped(document, null, nc.UserName, false))
                                {
                                    ifSetNTFSPermission = false;
                                    ApplyPermissionsMapping(document, null, filePath, false);
                                }
                                else
                                {
                                    currentComments = CombinePath(currentComments, ResourceStrings.UserNotMappedPrefix() + nc.UserName + ResourceStrings.UserNotMappedSuffix());
                                }
                            }

                            #endregion

                            // After the metadata is applied the status is reset, and currentAuthor
                            // takes the document's author as its final value for this item.
                            ApplyFileMetadata(document);
                            document.ResetStatus();
                            currentAuthor = document.Author;

                            if (releaseMemory)
                            {
                                // The forced collection runs only when the caller asks for it.
                                EvaluationLimits.GarbageCollect();
                            }
                        }
                    }
                    catch (Exception sxa)
                    {
                        ret = false;
                        // A message starting with the metadata-missing prefix gets the positive
                        // status 7. Any other exception gets -7. The message is kept as the
                        // comment in both cases.
                        if (sxa.Message.StartsWith(ResourceStrings.MetadataMissingErrorPrefix()))
                        {
                            currentErrorNo = 7;
                            currentComments = sxa.Message;
                            currentErrorText = ResourceStrings.MetadataMissingStatus();
                        }
                        else
                        {
                            currentErrorNo = -7;
                            currentComments = sxa.Message;
                            currentErrorText = ResourceStrings.ImportFailedStatus();
                        }

                        string retryLocationUrl = string.Empty;
                        // Only an exact match with the access-denied message adds the library
                        // location URL to the comment after a separator.
                        if (sxa.Message.Equals(ResourceStrings.AccessDeniedMessage()))
                        {
                            retryLocationUrl = AppConfig.LibraryLocationUrl;
                            currentComments = sxa.Message + ResourceStrings.RetryLocationSeparator() + retryLocationUrl;
                        }
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.ImportFileContentId(), sxa.Message);
                    }
                }
                finally
                {
                    // Runs on success, failure and exception alike, so the source file is never
                    // left open after this method.
                    if (file != null)
                    {
                        file.Close();
                        file.Dispose();
                        file = null;
                    }
                }
            }
            catch (Exception ex)
            {
                ret = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.ImportFileId(), ex.Message);
            }

            return ret;
        }

        /// <summary>
		/// Loads the metadata of the specified item.
		/// </summary>
		/// <param name="value">Item whose metadata is loaded.</param>
		/// <returns></returns>
		private MetadataCollection LoadMetadata(SharePointItem value)
		{
			// Returns null when there is no locator, no item, or the lookup throws. The caller
			// receives the collection and must dispose it, as CheckRequiredColumns does.
			MetadataCollection xl = null;

			try
			{
				if (itemLocator != null && value != null)
				{
					xl = itemLocator.FindMetadata(value.DisplayUrl);
				}
			}
			catch (Exception nEx)
			{
				LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportingModule(), ResourceStrings.LoadMetadataId(), nEx.Message);
			}

			return xl;
		}

        /// <summary>
        /// Checks whether the value of a column is missing.
        /// </summary>
        /// <param name="mc">Metadata collection.</param>
        /// <param name="f">The column name to check.</param> 
        /// <returns></returns>
        private bool IsMetadataValueMissing(MetadataCollection mc, string f)
        {
            // Starts as true, so a failed lookup counts as a missing value.
            bool ifMissing = true;

            try
            {
                // The value counts as missing when the collection is null, the entry is null, or
                // its text is empty. Example: "" is missing, while "0" is present.
                ifMissing = mc == null || mc.GetValues()[f] == null || string.IsNullOrEmpty(mc.GetValues()[f].ToString());
            }
            catch (Exception nEx)
            {
                // Any exception from the lookup, for example a key the collection cannot resolve,
                // also counts as missing.
                ifMissing = true;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportingModule(), ResourceStrings.IsMetadataValueMissingId(), nEx.Message);
            }

            return ifMissing;
        }

        /// <summary>
        /// Check if any mandatory column missing.
        /// </summary>
        /// <param name="value">Item to check.</param>
        private void CheckRequiredColumns(SharePointItem value)
        {
            MetadataCollection validCollection = null;

            try
            {
                try
                {
                    // The collection loaded here is the item's source metadata, used to judge
                    // whether each unmapped required column has a value. The finally below
                    // disposes it.
                    validCollection = LoadMetadata(value);

                    // If the list already holds text not ending in the separator, a separator with
                    // a space is added before new names are appended.
                    if (skippedSPColumnNames != string.Empty && !skippedSPColumnNames.EndsWith(ResourceStrings.ListSeparator()))
                    {
                        skippedSPColumnNames += ResourceStrings.ListSeparatorWithSpace();
                    }

                    try
                    {
                        // Only visible fields with no parent that belong to the current content
                        // type are checked, and only when mandatory-column validation is on.
                        if (validateMandatoryColumns && currentContentType != null)
                        {
                            foreach (BdcField field in AppConfig.SiteFields)
                            {
                                if (field != null && field.IsVisible && currentContentType.FieldNames.Contains(field.Name) && field.ParentName == string.Empty)
                                {
                                    bool isMapped = false;

                                    // A field counts as mapped when any mapped column resolves to
                                    // that field in ColumnFields. A lookup that throws is logged
                                    // and treated as no match.
                                    foreach (DataColumn column in mappedColumns)
                                    {
                                        BdcField listField = null;
                                        try
                                        {
                                            listField = ColumnRegistry.ColumnFields[column];
                                            if (listField == field)
                                            {
                                                isMapped = true;
                                                break;
                                            }
                                        }
                                        catch (Exception nEx)
                                        {
                                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.CheckColumnMappingId(), ResourceStrings.CheckColumnMappingFailedLog(), nEx.Message);
                                        }
                                    }

                                    // A required field is flagged only when no column maps to it
                                    // and the source metadata lacks its value. This method only
                                    // ever sets isMandatoryColumnMissing to true, never back to
                                    // false.
                                    if (!isMapped && IsMetadataValueMissing(validCollection, field.Name))
                                    {
                                        isMandatoryColumnMissing = true;
                                        if (skippedSPColumnNames != string.Empty && !skippedSPColumnNames.EndsWith(ResourceStrings.ListSeparator()))
                                        {
                                            // Example: with the list empty, the first missing
                                            // field adds just the prefix, title and suffix. Each
                                            // later one is preceded by a separator.
                                            skippedSPColumnNames += ResourceStrings.ListSeparator();
                                        }
                                        skippedSPColumnNames += ResourceStrings.MissingColumnPrefix() + field.Title + ResourceStrings.MissingColumnSuffix();
                                        skippedColumnNamesValid = skippedSPColumnNames != string.Empty;
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception nEx)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.CheckRequiredColumnsId(), ResourceStrings.CheckRequiredColumnsFailedLog(), nEx.Message);
                    }
                }
                catch (Exception nEx)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.DocumentImportingModule(), ResourceStrings.CheckRequiredColumnsId(), nEx.Message);
                }
            }
            finally
            {
                // The finally block disposes the collection even when one of the nested handlers
                // has logged an exception.
                if (validCollection != null)
                {
                    validCollection.Dispose();
                    validCollection = null;
                }
            }
        }

        /// <summary>
        /// Prepares the specified item for import and records why it is skipped.
        /// </summary>
        /// <param name="item">Item to process.</param>
        /// <param name="itemPath">Source path of the item.</param>
        /// <param name="destinationPath">Destination path of the item.</param>
        /// <param name="itemSize">Size of the item.</param>
        /// <returns>true if the item is to be imported; Otherwise, false.</returns>
        private bool ProcessDocument(SharePointItem item, string itemPath, string destinationPath, double itemSize)
        {
            // The per-item fields are reset and filled first, so the summary log and any skip
            // entry written below describe this item.
            ResetState2();
            statusText = ResourceStrings.ProcessingStatus();
            // Any item type other than the file type is shown as a folder.
            itemTypeText = itemType != ResourceStrings.FileItemType() ? ResourceStrings.FolderTypeText() : ResourceStrings.FileTypeText();
            sourcePath = itemPath;
            currentPath = item.DisplayUrl;
            currentErrorNo = 0;
            currentComments = "";
            currentErrorText = "";
            startTime = DateTime.Now;
            RecordElapsedTime();

            // Directory metadata is read only for non-file items, before the summary log is
            // written.
            if (itemType != ResourceStrings.FileItemType())
            {
                ReadDirectoryMetadata(itemPath);
            }

            WriteSummaryLog();

            if (isMoveEnabled)
            {
                // When the item is not to be moved, files and links end here with false and no
                // main log entry. Folders continue so their metadata and checks still run.
                if (ShouldMoveItem(item, itemPath, destinationPath))
                {
                    isNewItem = !item.Exists;
                }
                else
                {
                    isNewItem = false;
                    if (itemType == ResourceStrings.FileItemType() || itemType == ResourceStrings.LinkItemType())
                    {
                        return false;
                    }
                }
            }

            // Dates are replaced and folder metadata applied before CheckRequiredColumns, so the
            // required-column check sees the finished values.
            ReplaceDateTokens(item, itemPath);
            ApplyFolderMetadata(item, itemPath);
            CheckRequiredColumns(item);

            // ErrorOccurred is only a default. It matters only when rule filtering is on and the
            // item then ends up unmatched.
            MetadataRuleValidationResult ruleResult = MetadataRuleValidationResult.ErrorOccurred;
            string ruleError = "";

            if (metadataFilterEnabled && hasMetadataRules)
            {
                // Satisfied with IncludeMatching, or NotSatisfied without it, marks the item as
                // matched. The two other combinations leave isRuleMatched at the value it had on
                // entry, and ErrorOccurred sets it to false.
                ruleResult = ValidateMetadataRule(out ruleError);
                if (ruleResult == MetadataRuleValidationResult.Satisfied)
                {
                    if (AppConfig2.RuleSettings.IncludeMatching)
                    {
                        isRuleMatched = true;
                    }
                }
                else if (ruleResult == MetadataRuleValidationResult.NotSatisfied)
                {
                    if (!AppConfig2.RuleSettings.IncludeMatching)
                    {
                        isRuleMatched = true;
                    }
                }
                else if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                {
                    isRuleMatched = false;
                }
            }
            else
            {
                isRuleMatched = true;
            }

            if (!isRuleMatched)
            {
                // A rule evaluation error gets -704 with the rule's error text as comment. A plain
                // rule mismatch gets -20.
                if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                {
                    currentErrorNo = -704;
                    currentErrorText = ResourceStrings.MetadataRuleErrorStatus();
                    currentComments = ruleError;
                }
                else
                {
                    currentErrorNo = -20;
                    currentErrorText = ResourceStrings.MetadataRuleSkippedStatus();
                }
            }

            // A failed filter gets -705 and replaces both the status and the comments set above,
            // so it wins over the rule statuses.
            if (!isFilterPassed)
            {
                currentErrorNo = -705;
                currentErrorText = ResourceStrings.FilterFailedStatus();
                currentComments = filterErrorText;
            }

            // When validation is off and a target library exists, the missing-column list gets a
            // prefix. The prefix shows whether the item is skipped because of a rule mismatch or a
            // missing column.
            if (skippedColumnNamesValid && !validateMandatoryColumns && targetLibrary != null)
            {
                if (!isRuleMatched || isMandatoryColumnMissing)
                {
                    skippedSPColumnNames = CombinePath(ResourceStrings.RequiredColumnsSkippedPrefix(), skippedSPColumnNames);
                }
                else
                {
                    skippedSPColumnNames = CombinePath(ResourceStrings.RequiredColumnsPrefix(), skippedSPColumnNames);
                }
            }

            if (isMandatoryColumnMissing)
            {
                // -10 is set only when no status was set before. Otherwise the earlier code, such
                // as -20, is kept, and a separator and the suffix are added to its text.
                if (currentErrorText == "")
                {
                    currentErrorNo = -10;
                    currentErrorText = ResourceStrings.RequiredValuesMissingStatus();
                }
                else
                {
                    currentErrorText += ResourceStrings.ListSeparatorWithSpace();
                }
                currentErrorText += ResourceStrings.RequiredValuesMissingSuffix();
            }

            if (isExcluded || AppConfig2.CheckInSettings.ValidateNames)
            {
                // An invalid display name gets -7. A rename is checked only when the name is
                // valid, a renamed name exists and the item is a file.
                if (!IsValidFileName(item.DisplayUrl))
                {
                    currentErrorNo = -7;
                    currentComments = ResourceStrings.InvalidNameComment();
                    currentErrorText = ResourceStrings.InvalidNameStatus();
                }
                else if (!string.IsNullOrEmpty(renamedFileName) && itemType == ResourceStrings.FileItemType())
                {
                    // A rename containing the reserved token, a valid rename whose name already
                    // exists, and an invalid rename only add a comment. Only a valid, free name
                    // sets the Renamed status. None of these change currentErrorNo.
                    if (renamedFileName.Contains(ResourceStrings.ReservedNameToken()))
                    {
                        currentComments = CombinePath(ResourceStrings.InvalidRenamePrefix() + ListValueSplitter.CsvFormatter.Quote(renamedFileName) + ResourceStrings.InvalidRenameSuffix(), currentComments);
                    }
                    else if (IsValidFileName(renamedFileName))
                    {
                        if (FileExistsAtPath(item.ServerUrl, renamedFileName))
                        {
                            currentComments = CombinePath(ResourceStrings.RenameExistsPrefix() + ListValueSplitter.CsvFormatter.Quote(renamedFileName) + ResourceStrings.RenameExistsSuffix(), currentComments);
                        }
                        else
                        {
                            currentErrorText = ResourceStrings.RenamedStatus();
                        }
                    }
                    else
                    {
                        currentComments = CombinePath(ResourceStrings.InvalidRenamePrefix() + ListValueSplitter.CsvFormatter.Quote(renamedFileName) + ResourceStrings.InvalidRenameSuffix(), currentComments);
                    }
                }
            }

            // Pending actions give -10 only when no earlier check set a status.
            if (!HasNoPendingActions && currentErrorText == "")
            {
                currentErrorNo = -10;
                currentErrorText = ResourceStrings.NoPendingActionStatus();
            }

            // Any rule mismatch, failed filter, exclusion or pending action ends the item here.
            // Its notes are gathered into currentComments, one main log entry is written, and
            // false is returned.
            if (!isRuleMatched || !isFilterPassed || isExcluded || !HasNoPendingActions)
            {
                if (skippedColumnNamesValid)
                {
                    // The summary row is inserted at most once, and only when validation is on.
                    // The missing-column list is then written to the CSV row for each skipped
                    // item.
                    if (!summaryRowAdded && validateMandatoryColumns)
                    {
                        summaryRowAdded = true;
                        UpsertSummaryRow();
                    }
                    WriteRowToCsv(summaryRow, skippedSPColumnNames);
                    currentComments = CombinePath(currentComments, ResourceStrings.SkippedColumnsPrefix() + skippedSPColumnNames);
                }

                if (hasDuplicateWarning)
                {
                    // Duplicate warnings add their own separator rather than using CombinePath,
                    // and only when the comment does not already end in one.
                    if (currentComments != string.Empty && !currentComments.EndsWith(ResourceStrings.ListSeparator()))
                    {
                        currentComments += ResourceStrings.ListSeparatorWithSpace();
                    }
                    currentComments = currentComments + ResourceStrings.DuplicateWarningPrefix() + duplicateWarningText;
                }

                if (versionNotes != "")
                {
                    currentComments = CombinePath(currentComments, ResourceStrings.VersionNotesPrefix() + versionNotes);
                }

                if (transformationNotes != "")
                {
                    currentComments = CombinePath(currentComments, transformationNotes);
                }

                if (permissionNotes != "")
                {
                    currentComments = CombinePath(currentComments, permissionNotes);
                }

                // Excluded items that no earlier check marked with an error get a status that
                // explains why they are not imported.
                if (currentErrorNo == 0 && isExcluded)
                {
                    if (!item.Exists)
                    {
                        string rootPath = AppConfig.UserResolver.RootPath;
                        string itemUrl = item.DisplayUrl;
                        int length = rootPath.Length;
                        // The relative path is the display URL after the root path plus one
                        // separator character. Example: a root of 20 characters gives
                        // Substring(21). A display URL no longer than the root makes Substring
                        // throw, and nothing in this method catches that.
                        string relativePath = itemUrl.Substring(length + 1);

                        if (IsFileNameWithinLimits(relativePath))
                        {
                            currentErrorText = CombinePath(ResourceStrings.WithinLimitsStatus(), currentErrorText);
                        }
                        else
                        {
                            currentErrorText = CombinePath(ResourceStrings.PathTooLongStatus(), currentErrorText);
                            currentComments = CombinePath(currentComments, ResourceStrings.PathTooLongComment());
                        }
                    }
                    else
                    {
                        // An existing item gets the content-type-only status in two cases: a
                        // folder content type option is set, or the item is a file or link. In
                        // both cases it must also have no duplicate warning and no missing
                        // mandatory column. A file reaches the file-exists branch only when one of
                        // those two issues is present.
                        if ((importSettings != null && importSettings.MetadataSettings.FolderContentTypeOption != default(Pelvera.DocKIT.Controls.ContentTypeOptions)
                             || (itemType == ResourceStrings.FileItemType() || itemType == ResourceStrings.LinkItemType()))
                            && !hasDuplicateWarning && !isMandatoryColumnMissing)
                        {
                            currentErrorText = CombinePath(ResourceStrings.ContentTypeOnlyStatus(), currentErrorText);
                        }
                        else if (itemType != ResourceStrings.FileItemType())
                        {
                            currentErrorText = CombinePath(ResourceStrings.FolderExistsStatus(), currentErrorText);
                        }
                        else
                        {
                            currentErrorText = CombinePath(ResourceStrings.FileExistsStatus(), currentErrorText);
                        }
                    }
                }

                // Excluded items still get the NTFS mapping from the item and its source path,
                // with the same user and group test as in ImportFile.
                if (isExcluded)
                {
                    NetworkCredential nc = (NetworkCredential)credentials;
                    if (AppConfig2.NtfsOptions.MappingOption == NTFSMappingOptions.AssignFromMapping)
                    {
                        if (IsUserInSiteGroup(nc.UserName) || IsUserMapped(null, item, nc.UserName, true))
                        {
                            ifSetNTFSPermission = false;
                            ApplyPermissionsMapping(null, item, itemPath, true);
                        }
                        else
                        {
                            currentComments = CombinePath(currentComments, ResourceStrings.UserNotMappedPrefix() + nc.UserName + ResourceStrings.UserNotMappedSuffix());
                        }
                    }
                }

                WriteMainLogEntry();
                return false;
            }

            // True tells the caller that every check passed and the item can be imported.
            return true;
        }

        #endregion
	}
}

/*
 * Decides, for each file, list item or folder being migrated, whether an existing target should be
 * written over, versioned, skipped or failed. It also resets per-object state and copies dates,
 * author, editor and approval values onto target items. The methods share instance fields rather
 * than passing values: status code, message and names, skip and failure counters, approval
 * defaults, reference-column results and existingItem. WriteStatus, UpdateFailedCount,
 * UpdateProgress and UpdateSkippedProgress report the outcome from those fields. The boolean
 * results mean "go on and write the target" when true and "stop for this object" when false.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Web;
using Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;

#pragma warning disable 0219
#pragma warning disable 0168
namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHandler
    {
        /// <summary>
        /// Writes captured metadata into the target item's field values. Each group is gated by its
        /// own MetadataSettings flag, and files and folders use separate captured fields and flags.
        /// For every date a captured UTC value wins over a local one, and DateTime.MinValue means
        /// the value was not captured. Exceptions are logged and swallowed, so the caller is never
        /// told of a failure, and fields set before the failure stay set.
        /// </summary>
        private void ApplyMetadata(FileItem item, bool isFolder)
        {
            try
            {
                // Only the last-updated column is tested for null further down. A null created or
                // modified column whose flag is on makes the dereference throw, and the catch
                // below logs it.
                ColumnDefinition createdField = item.GetList().GetFields().GetField(Strings.CreatedFieldName());
                ColumnDefinition modifiedField = item.GetList().GetFields().GetField(Strings.ModifiedFieldName());
                ColumnDefinition lastUpdatedField = item.GetList().GetFields().GetField(Strings.LastUpdatedFieldName());

                // The list-level kind is set to UTC first. Each date written below then sets its
                // own field's kind to match where its value came from.
                item.GetList().SetDateTimeKind(DateTimeKind.Utc);
                // An unknown culture name makes this constructor throw CultureNotFoundException.
                // The method then ends in the catch before any item field has been written.
                CultureInfo culture = new CultureInfo(item.GetList().GetCultureName());

                // File items take their values from the item* fields and
                // defaultWebTitle/defaultListTitle. Folders take them from the folder* fields and
                // are the only path that also writes the discussion-board last-updated date.
                if (isFolder == false)
                {
                    if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate == true)
                    {
                        // Example: if itemCreatedUtc is MinValue but itemCreated holds a local
                        // time, the created field is marked Unspecified and gets the local time.
                        // If both are MinValue, the created field is left unchanged.
                        if (itemCreatedUtc != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(createdField.GetInternalName(), DateTimeKind.Utc);
                            // DateTime.ToString() with no arguments formats with the current
                            // thread culture, so the text handed to SetFieldValue depends on that
                            // culture.
                            item.SetFieldValue(createdField, itemCreatedUtc.ToString());
                        }
                        else if (itemCreated != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(createdField.GetInternalName(), DateTimeKind.Unspecified);
                            item.SetFieldValue(createdField, itemCreated.ToString());
                        }
                    }

                    if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate == true)
                    {
                        if (itemModifiedUtc != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(modifiedField.GetInternalName(), DateTimeKind.Utc);
                            item.SetFieldValue(modifiedField, itemModifiedUtc.ToString());
                        }
                        else if (itemModified != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(modifiedField.GetInternalName(), DateTimeKind.Unspecified);
                            item.SetFieldValue(modifiedField, itemModified.ToString());
                        }
                    }

                    if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy == true)
                    {
                        // Author is written only when the name is neither of the two placeholder
                        // users. ResetFileState sets defaultWebTitle to the default-user
                        // placeholder, so nothing is written unless it is assigned in between.
                        if ((defaultWebTitle != Strings.DefaultUser()) && (defaultWebTitle != Strings.SystemUser()))
                        {
                            item.SetFieldValue(Strings.AuthorFieldName(), defaultWebTitle);
                        }
                    }

                    if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy == true)
                    {
                        // Editor follows the same placeholder rule, using defaultListTitle, which
                        // the reset methods also set to the default-user placeholder.
                        if ((defaultListTitle != Strings.DefaultUser()) && (defaultListTitle != Strings.SystemUser()))
                        {
                            item.SetFieldValue(Strings.EditorFieldName(), defaultListTitle);
                        }
                    }

                    // Only the DoNotChangeExistingValue option is tested here. Any other option
                    // writes approvalStatus, which the reset methods set to Pending or Draft, and
                    // it does so only on lists with content approval enabled. approvalAuthor goes
                    // into the moderation comments field.
                    if ((ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotChangeExistingValue) && (item.GetList().IsContentApprovalEnabled()))
                    {
                        item.SetFieldValue(Strings.ModerationStatusFieldName(), approvalStatus.ToString());
                        item.SetFieldValue(Strings.ModerationCommentsFieldName(), approvalAuthor);
                    }

                }
                else
                {
                    if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate == true)
                    {
                        if (folderCreatedUtc != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(createdField.GetInternalName(), DateTimeKind.Utc);
                            item.SetFieldValue(createdField, folderCreatedUtc.ToString());
                        }
                        else if (folderCreated != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(createdField.GetInternalName(), DateTimeKind.Unspecified);
                            item.SetFieldValue(createdField, folderCreated.ToString());
                        }
                    }

                    if (ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate == true)
                    {
                        if (folderModifiedUtc != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(modifiedField.GetInternalName(), DateTimeKind.Utc);
                            item.SetFieldValue(modifiedField, folderModifiedUtc.ToString());
                        }
                        else if (folderModified != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(modifiedField.GetInternalName(), DateTimeKind.Unspecified);
                            item.SetFieldValue(modifiedField, folderModified.ToString());
                        }
                    }

                    // The last-updated column exists only on some lists. The null check makes the
                    // flag harmless where the column is missing.
                    if (ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate == true && lastUpdatedField != null)
                    {
                        if (lastUpdatedUtc != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(lastUpdatedField.GetInternalName(), DateTimeKind.Utc);
                            item.SetFieldValue(lastUpdatedField, lastUpdatedUtc.ToString());
                        }
                        else if (lastUpdated != DateTime.MinValue)
                        {
                            item.SetFieldDateTimeKind(lastUpdatedField.GetInternalName(), DateTimeKind.Unspecified);
                            item.SetFieldValue(lastUpdatedField, lastUpdated.ToString());
                        }
                    }

                    if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy == true)
                    {
                        // Folder author and editor use the same placeholder filter as files, but
                        // read folderCreatedBy and folderModifiedBy.
                        if ((folderCreatedBy != Strings.DefaultUser()) && (folderCreatedBy != Strings.SystemUser()))
                        {
                            item.SetFieldValue(Strings.AuthorFieldName(), folderCreatedBy);
                        }
                    }

                    if (ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy == true)
                    {
                        if ((folderModifiedBy != Strings.DefaultUser()) && (folderModifiedBy != Strings.SystemUser()))
                        {
                            item.SetFieldValue(Strings.EditorFieldName(), folderModifiedBy);
                        }
                    }

                    if ((ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.DoNotChangeExistingValue) && (item.GetList().IsContentApprovalEnabled()))
                    {
                        item.SetFieldValue(Strings.ModerationStatusFieldName(), approvalStatus.ToString());
                        item.SetFieldValue(Strings.ModerationCommentsFieldName(), approvalAuthor);
                    }

                }
            }
            catch (Exception ex)
            {
                // Logs the method name and the exception message only. Nothing is rethrown.
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogCategory(), Strings.MetadataErrorFormat(), new object[] { Strings.ApplyMetadataMethodName(), ex.Message });
            }
        }

        /// <summary>
        /// Returns Ok whatever task, name or type it is given.
        /// </summary>
        public Pelvera.XPlica.RunTaskResult ValidateTask(TaskBase taskBase, string taskName, string taskType)
        {
            RunTaskResult _taskResult = RunTaskResult.Ok;

            return _taskResult;
        }

        /// <summary>
        /// Clears all per-object state before a file is processed, then captures the source file's
        /// URL, name, parent URL, modified time, version count and version. approvalStatus starts
        /// as Pending, or as Draft when the site's draft default is on.
        /// </summary>
        private void ResetFileState(DocumentFile file)
        {
            try
            {
                isListRuleActive = false;
                isWebRuleActive = false;
                isFolderRuleActive = false;
                isItemRuleActive = false;
                isListItemActive = false;
                isVersionRuleActive = false;
                isExtraRuleActive = false;
                isDateRuleActive = false;
                defaultWebTitle = Strings.DefaultUser();
                defaultListTitle = Strings.DefaultUser();
                currentListTitle = string.Empty;
                currentWebUrl = string.Empty;
                matchedRow = null;
                approvalStatus = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Pending;

                if (SiteSettings.IsDraftDefault() == true)
                {
                    approvalStatus = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Draft;
                }
                approvalAuthor = string.Empty;
                approvalDetail = string.Empty;
                statusCode = 0;
                statusDetail = string.Empty;
                lastError = string.Empty;
                statusTitle = string.Empty;
                statusMessage = string.Empty;
                // These ZeroText placeholders remain when file is null or when a lookup below
                // throws before they are replaced.
                sourceModifiedText = Strings.ZeroText();
                sourceVersion = Strings.ZeroText();
                defaultApprovalState = Strings.ZeroText();
                // Local wall-clock time, not UTC.
                processStartTime = DateTime.Now;
                lastComment = string.Empty;

                // sourceUrl, sourceName, sourceParentUrl and versionCount are not cleared above.
                // With a null file they keep the values from the previous object.
                if (file != null)
                {
                    sourceUrl = file.GetUrl();
                    sourceName = file.GetName();
                    sourceParentUrl = file.GetParent().GetUrl();

                    // The modified time is converted by ToServerLocalTime and then turned into
                    // text with the current culture's default format.
                    sourceModifiedText = ToServerLocalTime(file.GetTimeLastModified()).ToString();

                    // The site's major version chooses how versions are counted. Example: major 2
                    // or higher asks the file for its count directly, while major 1 counts the
                    // entries of GetVersions().
                    if ((int)FieldMappingSource.GetSite().GetVersion().GetMajor() >= 2)
                    {
                        versionCount = file.GetVersionCount();
                    }
                    else
                    {
                        versionCount = file.GetVersions().Count;
                    }

                    sourceVersion = file.GetVersion().ToString();
                }
            }
            catch (Exception _ee)
            {
                // A failure part-way leaves the fields assigned so far at their new values and the
                // rest at their old ones. Only the message is logged.
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ResetStateErrorFormat(), _ee.Message);
            }
        }

        /// <summary>
        /// Same reset as ResetFileState, for a folder's list item. No modified time or version
        /// count is captured, so sourceModifiedText stays at its placeholder and versionCount keeps
        /// its earlier value.
        /// </summary>
        private void ResetFolderState(FileItem item)
        {
            try
            {
                isListRuleActive = false;
                isWebRuleActive = false;
                isFolderRuleActive = false;
                isItemRuleActive = false;
                isListItemActive = false;
                isVersionRuleActive = false;
                isExtraRuleActive = false;
                isDateRuleActive = false;
                defaultWebTitle = Strings.DefaultUser();
                defaultListTitle = Strings.DefaultUser();
                currentListTitle = string.Empty;
                currentWebUrl = string.Empty;
                matchedRow = null;
                approvalStatus = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Pending;

                if (SiteSettings.IsDraftDefault() == true)
                {
                    approvalStatus = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Draft;
                }
                approvalAuthor = string.Empty;
                approvalDetail = string.Empty;
                statusCode = 0;
                statusDetail = string.Empty;
                lastError = string.Empty;
                statusTitle = string.Empty;
                statusMessage = string.Empty;
                sourceModifiedText = Strings.ZeroText();
                sourceVersion = Strings.ZeroText();
                defaultApprovalState = Strings.ZeroText();
                processStartTime = DateTime.Now;
                lastComment = string.Empty;

                if (item != null)
                {
                    sourceUrl = item.GetUrl();
                    sourceName = item.GetName();
                    sourceParentUrl = item.GetParent().GetUrl();

                    sourceVersion = item.GetVersion().ToString();
                }
            }
            catch (Exception _ee)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ResetStateErrorFormat(), _ee.Message);
            }
        }

        /// <summary>
        /// Checks whether the source file already exists in the target folder and applies the
        /// configured existing-file option. Returns true when the upload should go on, and false
        /// when the file is skipped, versioning blocks it, or an exception occurs. Skips write
        /// status 2, bump skippedCount and add _ticks to skippedTicks; blocked versioning writes
        /// status -10 and counts a failure.
        /// </summary>
        private Boolean ProcessExistingFile(DocumentFile sourceFile, ExportItem targetFolder, Double _ticks)
        {
            DocumentFile _existingFile = null;
            Boolean _status = true;
            try
            {
                targetExists = false;
                LoadFileContext(sourceFile.GetUrl());

                string _templatePath = GetTargetFileUrl(sourceFile.GetName());
                // The target path is the target folder's server-relative URL, the URL separator,
                // and the mapped target file name from GetTargetFileUrl.
                _existingFile = SiteSettings.GetFile(_templatePath, string.Concat(targetFolder.GetServerRelativeUrl(), Strings.UrlSeparator(), _templatePath));

                // When no file exists at the target, _status stays true and the upload proceeds
                // with no option checks.
                if (_existingFile.Exists())
                {
                    // For server version 117 with workflows set to Replace, the upload proceeds at
                    // once, before any existing-file option is looked at.
                    if (SiteSettings.GetServerVersion() == 117 && ExportConfig.SharePointContentOptions.ExistingWorkflows == SPContentOptions.WorkflowsConflict.Replace)
                    {
                        return true;
                    }

                    switch (ExportConfig.FileOptions.Option)
                    {
                        // PrependOrAppend performs no check here, so the method returns true.
                        case FileOptions.ExistingFileSettingsOptions.PrependOrAppend:
                            break;
                        // DontOverwrite always skips. targetParentUrl receives the existing file's
                        // own URL, not its folder's. The finally block still disposes the file
                        // after this return.
                        case FileOptions.ExistingFileSettingsOptions.DontOverwrite:
                            statusCode = 2;
                            statusMessage = Strings.FileSkippedMessage();

                            targetParentUrl = _existingFile.GetUrl();
                            targetName = _existingFile.GetName();

                            skippedCount++;
                            WriteStatus();

                            skippedTicks += _ticks;

                            UpdateSkippedProgress();

                            return false;
                        case FileOptions.ExistingFileSettingsOptions.CreateNewVersion:
                            // Fails with -10 when the source keeps versions but the target does
                            // not. Unlike the skip cases it does not return here; it breaks and
                            // reaches the final return with false.
                            if (FieldMappingSource.IsVersioningEnabled() && !SiteSettings.IsVersioningEnabled())
                            {
                                _status = false;
                                statusCode = -10;
                                statusMessage = Strings.CheckInRequiredMessage();
                                WriteStatus();
                                UpdateFailedCount();
                                UpdateProgress();
                            }
                            else
                            {
                                _status = true;
                            }

                            break;
                        // NewVersions has the same versioning failure. On a versioned target, a
                        // checked-out file is skipped only when the checked-out action is
                        // LeaveAsIs. Every other combination returns true.
                        case FileOptions.ExistingFileSettingsOptions.NewVersions:
                            if (FieldMappingSource.IsVersioningEnabled() && !SiteSettings.IsVersioningEnabled())
                            {
                                _status = false;
                                statusCode = -10;
                                statusMessage = Strings.CheckInRequiredMessage();
                                WriteStatus();
                                UpdateFailedCount();
                                UpdateProgress();
                            }
                            else if (SiteSettings.IsVersioningEnabled())
                            {
                                if (_existingFile.IsCheckedOut())
                                {
                                    if (ExportConfig.FileOptions.UserCheckedOutAction == FileOptions.CheckedOutUserOptions.LeaveAsIs)
                                    {
                                        statusCode = 2;
                                        statusMessage = Strings.FileSkippedMessage();

                                        targetParentUrl = _existingFile.GetUrl();
                                        targetName = _existingFile.GetName();

                                        skippedCount++;
                                        WriteStatus();

                                        skippedTicks += _ticks;

                                        UpdateSkippedProgress();
                                        _status = false;
                                    }
                                    else
                                    {
                                        _status = true;
                                    }
                                }
                                else
                                {
                                    _status = true;
                                }
                            }
                            else
                            {
                                _status = true;
                            }
                            break;
                        case FileOptions.ExistingFileSettingsOptions.Overwrite:

                            // Overwrite compares dates only when migrateOnFallback is set;
                            // otherwise it always proceeds. Example: source 10:00 and target 10:00
                            // gives Compare 0, so the file is skipped. Target 09:59 gives -1, so
                            // it is overwritten.
                            if (migrateOnFallback)
                            {
                                DateTime _srcTmp = sourceFile.GetModifiedDate();
                                DateTime _destTmp = _existingFile.GetModifiedDate();

                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.OverwriteDateCompareFormat(), new object[] { _srcTmp, _destTmp });
                                int _result = DateTime.Compare(_destTmp, _srcTmp);

                                if (_result >= 0)
                                {
                                    statusCode = 2;
                                    statusMessage = Strings.TargetNewerMessage();

                                    targetParentUrl = _existingFile.GetUrl();
                                    targetName = _existingFile.GetName();

                                    skippedCount++;
                                    WriteStatus();

                                    skippedTicks += _ticks;

                                    UpdateSkippedProgress();

                                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.TargetNewerSkipFormat(), new object[] { _srcTmp, _destTmp });

                                    return false;
                                }

                            }
                            break;
                    }
                }
            }
            catch (Exception _ee)
            {
                // Any exception, including a failed lookup, turns into false with a logged message
                // and no status record.
                _status = false;
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ExistingFileErrorFormat(), _ee.Message);
            }
            finally
            {
                // Runs on every path, including the early returns, so the file object fetched for
                // the check is always disposed.
                if (_existingFile != null)
                {
                    _existingFile.Dispose();
                    _existingFile = null;
                }
            }
            return _status;
        }

        /// <summary>
        /// Decides whether a list item should be written, using the configured reference columns to
        /// find a matching target item. Returns true to go on, and false when the item is skipped,
        /// a reference column is missing, versioning blocks it, the target is newer or an exception
        /// occurs. A match leaves the target item in existingItem.
        /// </summary>
        private Boolean ProcessItemUpdate(FileItem sourceItem, ExportItem targetFolder, Double _ticks)
        {
            RemoteObjectType _remoteObjectType;
            object _foundObject;
            Boolean _attachmentStatus;
            Dictionary<ColumnDefinition, string> _referenceFilter;
            // Built once and reused. It reads the field currentReferenceColumn each time it runs
            // rather than capturing s, so it matches whatever that field holds when the query is
            // enumerated.
            Func<MappingColumns, bool> matchByDestination = null;

            referenceMatched = false;
            _remoteObjectType = RemoteObjectType.None;
            _foundObject = null;
            _attachmentStatus = true;
            _referenceFilter = new Dictionary<ColumnDefinition, string>();

            try
            {
                // Export mode 1 bypasses every check and returns true.
                if (SiteSettings.GetExportMode() != 1)
                {
                    targetExists = false;
                    GetTargetFileUrl(sourceItem.GetName());

                    // DoNotProcess returns true without searching, so the item is written as a new
                    // one.
                    if (ExportConfig.ItemOptions.ItemAction == ItemActionOptions.DoNotProcess)
                    {
                        return true;
                    }

                    if (ExportConfig.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        // With no reference columns and no reference template, nothing is searched
                        // and true is returned. With a template configured, this case fails with
                        // -700 further down.
                        if (!String.IsNullOrEmpty(referenceColumns))
                        {
                            referenceValues = new NameValueCollection();

                            // Entries are split on commas and trimmed. Example: " Title, ID "
                            // gives "Title" and "ID". A trailing comma yields an empty entry,
                            // which is processed like any other.
                            string[] _splitRCommaSeparatedValue = referenceColumns.Split(new char[] { ',' });

                            foreach (string s in _splitRCommaSeparatedValue)
                            {
                                String _mappedDestinationColumn = string.Empty;
                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.ReferenceColumnLabel(), s });
                                AddReferenceColumn(s.Trim(), s.Trim());

                                List<MappingColumns> columns = ColumnMappingTemplate.ColumnMapping.columns;
                                if (matchByDestination == null)
                                {
                                    matchByDestination = targetColumns => string.Equals(currentReferenceColumn, targetColumns.Destination, StringComparison.InvariantCultureIgnoreCase);
                                }

                                // Where is lazy, so Any and First each run the predicate. Example:
                                // a mapping with Source "DocId" and Destination "ID" turns
                                // reference column "ID" into source column "DocId". Without a
                                // mapping, the same name is used on both sides.
                                IEnumerable<MappingColumns> mapkeys = columns.Where(matchByDestination);

                                if (mapkeys.Any())
                                {
                                    MappingColumns mp = mapkeys.First();
                                    _mappedDestinationColumn = mp.Source;
                                    SetReferenceColumn(_mappedDestinationColumn);
                                }
                                else
                                {
                                    SetReferenceColumn(s.Trim());
                                    _mappedDestinationColumn = s.Trim();
                                }

                                // The checks after this call read referenceSourceField,
                                // referenceTargetField and referenceValue.
                                ResolveReferenceFields(sourceItem, _mappedDestinationColumn);

                                // The first missing source field stops the loop with -700 and a
                                // counted failure. The remaining columns are not examined, and the
                                // false status keeps the query from running.
                                if (referenceSourceField == null)
                                {
                                    statusCode = -700;
                                    statusDetail = string.Empty;
                                    statusMessage = string.Concat(Strings.ReferenceColumnPrefix(), s.Trim(), Strings.SourceFieldMissingSuffix());
                                    WriteStatus();
                                    UpdateFailedCount();
                                    UpdateProgress();

                                    _attachmentStatus = false;
                                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.SourceFieldMissingLabel(), Strings.StatusLabel(), _attachmentStatus });
                                    break;
                                }

                                if (referenceTargetField == null)
                                {
                                    statusCode = -700;
                                    statusDetail = string.Empty;
                                    statusMessage = string.Concat(Strings.ReferenceColumnPrefix(), s.Trim(), Strings.TargetFieldMissingSuffix());
                                    WriteStatus();
                                    UpdateFailedCount();
                                    UpdateProgress();

                                    _attachmentStatus = false;
                                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.TargetFieldMissingLabel(), Strings.StatusLabel(), _attachmentStatus });
                                    break;
                                }

                                // Empty or null values add no filter entry, so the filter can have
                                // fewer entries than there are reference columns. Adding the same
                                // field object twice makes Dictionary.Add throw, and the outer
                                // catch returns false.
                                if (referenceValue != string.Empty && referenceValue != null)
                                {
                                    _referenceFilter.Add(referenceTargetField, HttpUtility.HtmlEncode(referenceValue));
                                }
                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.ReferenceValueLabel(), referenceTargetField.GetDisplayName(), referenceValue });

                                // If the next ResolveReferenceFields call does not assign these,
                                // the null checks report that column as missing instead of reusing
                                // this one.
                                referenceSourceField = null;
                                referenceTargetField = null;
                            }

                            // The query is built even after a failed column, but it is only used
                            // when _attachmentStatus is still true.
                            BuildReferenceQuery(_referenceFilter);

                            if (_attachmentStatus)
                            {
                                // FindItem reports the kind of result through _remoteObjectType. A
                                // list item is used directly. On server version 108 a folder
                                // result contributes its list item. existingItem is not cleared in
                                // this method, so other result kinds leave whatever it already
                                // held.
                                _foundObject = targetFolder.FindItem(referenceQuery, ref _remoteObjectType, SPViewScope.Default);

                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.ReferenceQueryLabel(), referenceQuery });

                                if (_remoteObjectType == RemoteObjectType.SPListItem)
                                {
                                    existingItem = _foundObject as FileItem;
                                }
                                else if (targetFolder.GetList().GetServerVersion() == 108 && _remoteObjectType == RemoteObjectType.SPFolder)
                                {
                                    existingItem = (_foundObject as ExportItem).GetListItem();
                                }

                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.ItemFoundLabel(), existingItem != null });
                                if (existingItem != null && existingItem.Exists())
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.ItemExistsLabel(), existingItem.Exists() });
                                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), new object[] { Strings.ItemCheckedOutLabel(), existingItem.GetCheckedOutBy() });

                                    // With fallback migration, a target that is the same age or
                                    // newer returns false without writing a status. A newer source
                                    // returns true unless the option is Skip, which falls through
                                    // to the skip branch below.
                                    if (migrateOnFallback)
                                    {
                                        DateTime _src = sourceItem.GetModifiedDate();
                                        DateTime _dst = existingItem.GetModifiedDate();
                                        ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemDateCompareFormat(), new object[] { _src, _dst });
                                        int _res = DateTime.Compare(_dst, _src);
                                        if (_res >= 0)
                                        {
                                            ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemTargetNewerFormat(), new object[] { _src, _dst });
                                            return false;
                                        }

                                        ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemSourceNewerFormat(), new object[] { _src, _dst });
                                        if (ExportConfig.ItemOptions.Option != ItemOptions.ExistingItemSettingsOptions.Skip)
                                        {
                                            return true;
                                        }
                                    }

                                    if (ExportConfig.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.Overwrite)
                                    {
                                        return true;
                                    }

                                    // CreateNewVersion proceeds when the target versions, or when
                                    // neither side versions. It fails with -10 only when the
                                    // source keeps versions and the target does not.
                                    if (ExportConfig.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.CreateNewVersion)
                                    {
                                        if (SiteSettings.IsVersioningEnabled() == true)
                                        {
                                            return true;
                                        }

                                        if (FieldMappingSource.IsVersioningEnabled() == false && SiteSettings.IsVersioningEnabled() == false)
                                        {
                                            return true;
                                        }

                                        _attachmentStatus = false;
                                        statusCode = -10;
                                        sourceName = sourceItem.GetTitle();
                                        statusMessage = Strings.CheckInRequiredMessage();
                                        WriteStatus();
                                        UpdateFailedCount();
                                        UpdateProgress();
                                    }
                                    else if (ExportConfig.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.Skip)
                                    {
                                        // Skip writes status 2 and stores the existing item's
                                        // version in defaultApprovalState. It does not touch
                                        // skippedCount or the failure count.
                                        _attachmentStatus = false;
                                        statusCode = 2;
                                        sourceName = sourceItem.GetTitle();
                                        targetName = existingItem.GetTitle();
                                        defaultApprovalState = existingItem.GetVersion().ToString();
                                        statusMessage = Strings.ItemSkippedMessage();
                                        statusDetail = string.Empty;
                                        WriteStatus();
                                    }
                                }
                            }
                        }
                        else if (useReferenceTemplate)
                        {
                            // Reference template configured but no reference columns resolved from
                            // it: fails with -700, the template name and referenceTemplateDetail.
                            _attachmentStatus = false;
                            statusCode = -700;
                            statusMessage = string.Concat(Strings.TemplatePrefix(), ExportConfig.ItemOptions.ReferenceTemplateName, Strings.TemplateNotFoundSuffix());
                            statusDetail = referenceTemplateDetail;
                            WriteStatus();
                            UpdateFailedCount();
                            UpdateProgress();
                        }
                    }
                }
            }
            catch (Exception _ee)
            {
                // Exceptions from lookups, Dictionary.Add or the query give false and are only
                // logged.
                _attachmentStatus = false;
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ItemUpdateLogFormat(), _ee.Message);
            }

            return _attachmentStatus;
        }

        /// <summary>
        /// Looks up the target folder matching the source folder and applies the item options to
        /// it. The folder found is handed back through _existingFolder. Returns true to go on, and
        /// false on a Skip or on an exception.
        /// </summary>
        private Boolean ResolveExistingItem(ExportItem sourceFolder, ExportItem targetFolder, Double _ticks, ref ExportItem _existingFolder)
        {
            Boolean _status = true;
            // Assigned before the try, so if the lookup throws the caller gets the parent target
            // folder back.
            _existingFolder = targetFolder;
            try
            {
                LoadFolderContext(sourceFolder.GetUrl());
                targetExists = false;

                String _targetFolderPath = GetTargetFolderUrl(sourceFolder.GetName());
                String _targetPath = string.Concat(targetFolder.GetServerRelativeUrl(), Strings.UrlSeparator(), _targetFolderPath);

                _existingFolder = SiteSettings.GetFolder(_targetFolderPath, _targetPath);
                // Item state is reset before InitializeItem. When InitializeItem returns false,
                // nothing more is checked and true is returned.
                ResetItemState();

                if (InitializeItem(_existingFolder, sourceFolder))
                {
                    // DoNotProcess still records an existing list item in existingItem before
                    // returning true.
                    if (ExportConfig.ItemOptions.ItemAction == ItemActionOptions.DoNotProcess)
                    {
                        if (_existingFolder.GetListItem() != null && _existingFolder.GetListItem().Exists())
                        {
                            existingItem = _existingFolder.GetListItem();
                        }
                        return true;
                    }

                    if (ExportConfig.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        // && binds tighter than ||: the folder counts as existing when it has an
                        // existing list item, or when the folder itself exists.
                        if (_existingFolder.GetListItem() != null && _existingFolder.GetListItem().Exists() || _existingFolder.Exists())
                        {
                            switch (ExportConfig.ItemOptions.Option)
                            {
                                case ItemOptions.ExistingItemSettingsOptions.Skip:
                                    if (_existingFolder != null)
                                    {
                                        existingItem = _existingFolder.GetListItem();
                                    }
                                    // Skip writes status 2 with the folder URL and the item's
                                    // title. It returns false without updating any counter.
                                    statusCode = 2;
                                    targetUrl = _existingFolder.GetUrl();
                                    targetName = existingItem.GetTitle();
                                    statusMessage = Strings.FolderSkippedMessage();
                                    statusDetail = string.Empty;
                                    WriteStatus();
                                    return false;
                                case ItemOptions.ExistingItemSettingsOptions.Overwrite:
                                    return true;
                                // CreateNewVersion keeps an existing list item in existingItem and
                                // proceeds. Options not listed fall through to return true.
                                case ItemOptions.ExistingItemSettingsOptions.CreateNewVersion:
                                    if (_existingFolder.GetListItem() != null && _existingFolder.GetListItem().Exists())
                                    {
                                        existingItem = _existingFolder.GetListItem();
                                    }
                                    return true;
                            }
                        }
                    }
                }
            }
            catch (Exception _ee)
            {
                _status = false;
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ExistingFolderErrorFormat(), _ee.Message);
            }
            return _status;
        }

        /// <summary>
        /// Records the first column registered for a document set. Later registrations for the same
        /// set are ignored, and a null dictionary makes this a no-op.
        /// </summary>
        public void RegisterMapping(DocumentSetRef documentSet, ColumnDefinition column)
        {
            ColumnDefinition existingColumn = null;
            try
            {
                if (documentSetMappings != null)
                {
                    // TryGetValue with a null key throws ArgumentNullException, which the catch
                    // logs.
                    if (!documentSetMappings.TryGetValue(documentSet, out existingColumn))
                    {
                        documentSetMappings.Add(documentSet, column);
                    }
                }
            }
            catch (Exception _ee)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MappingLogCategory(), Strings.RegisterMappingErrorFormat(), _ee.Message);
            }
        }

        /// <summary>
        /// Handles a sub-site request, but only when includeSubSites is on. An excluded web is
        /// reported with status 2. Otherwise the matching target site is ensured with siteTemplate
        /// and its content processed through ProcessSites. A null result from EnsureSiteExists is
        /// reported as status -800.
        /// </summary>
        private void ProcessFolder(ExportRequest sourceRequest, ExportRequest parentRequest, ExportRequest targetRequest)
        {
            if (includeSubSites == true)
            {
                try
                {
                    if (this.ShouldMigrateWebItem(sourceRequest) == false)
                    {
                        statusCode = 2;
                        sourceUrl = sourceRequest.GetWebUrl();
                        targetUrl = string.Empty;
                        // For an excluded web, the parent URL comes from parentRequest.
                        sourceParentUrl = parentRequest.GetWebUrl();
                        targetParentUrl = string.Empty;
                        sourceName = sourceRequest.GetTitle();
                        targetName = string.Empty;
                        statusMessage = Strings.SiteExcludedMessage();
                        WriteStatus();
                        return;
                    }

                    // A non-null result is the target-side request that ProcessSites then fills.
                    // Null is treated as a failure to create the site.
                    ExportRequest _updatedParentPath = EnsureSiteExists(sourceRequest, targetRequest, siteTemplate);

                    if (_updatedParentPath != null)
                    {
                        this.ProcessSites(sourceRequest, _updatedParentPath);
                    }
                    else
                    {
                        sourceUrl = sourceRequest.GetWebUrl();
                        targetUrl = string.Empty;
                        // On failure, the source parent URL is set to the source web's own URL,
                        // not to parentRequest's.
                        sourceParentUrl = sourceRequest.GetWebUrl();
                        targetParentUrl = string.Empty;
                        statusCode = -800;
                        sourceName = sourceRequest.GetTitle();
                        targetName = string.Empty;
                        statusMessage = Strings.SiteCreateFailedMessage();
                        WriteStatus();
                    }
                }
                catch (Exception _ee)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ProcessFolderErrorFormat(), _ee.Message);
                }
            }
        }

        /// <summary>
        /// Acts only when the renamed item has a target request on a different web, compared
        /// case-insensitively. The exclusion test uses sourceRequest and runs before the
        /// includeSubSites test, so an excluded web is reported even with sub-sites off. Otherwise
        /// the moved web is ensured under targetRequest and processed.
        /// </summary>
        private void ProcessMovedFolder(RemoteRenamedItem renamedItem, ExportRequest sourceRequest, ExportRequest targetRequest)
        {
            ExportRequest _remoteDest = renamedItem.GetTargetRequest();

            if (_remoteDest != null && !String.Equals(_remoteDest.GetWebUrl(), sourceRequest.GetWebUrl(), StringComparison.InvariantCultureIgnoreCase))
            {
                if (this.ShouldMigrateWebItem(sourceRequest) == false)
                {
                    statusCode = 2;
                    sourceUrl = sourceRequest.GetWebUrl();
                    // The old URL of the renamed item becomes the reported source parent URL.
                    sourceParentUrl = renamedItem.GetOldUrl();
                    targetParentUrl = targetRequest.GetWebUrl();
                    targetUrl = string.Empty;
                    sourceName = sourceRequest.GetTitle();
                    targetName = string.Empty;
                    statusMessage = Strings.SiteExcludedMessage();
                    WriteStatus();
                    return;
                }

                if (includeSubSites == true)
                {
                    try
                    {
                        // The site is ensured for the moved destination request, not for
                        // sourceRequest. Failure reports that request's URL and title with status
                        // -800.
                        ExportRequest _remoteSource = EnsureSiteExists(_remoteDest, targetRequest, siteTemplate);

                        if (_remoteSource != null)
                        {
                            this.ProcessSites(_remoteDest, _remoteSource);
                        }
                        else
                        {
                            sourceUrl = _remoteDest.GetWebUrl();
                            targetUrl = string.Empty;
                            sourceParentUrl = _remoteDest.GetWebUrl();
                            targetParentUrl = string.Empty;
                            statusCode = -800;
                            sourceName = _remoteDest.GetTitle();
                            targetName = string.Empty;
                            statusMessage = Strings.SiteCreateFailedMessage();
                            WriteStatus();
                        }
                    }
                    catch (Exception _ee)
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogCategory(), Strings.ProcessMovedFolderErrorFormat(), _ee.Message);
                    }
                }
            }
        }
    }
}
#pragma warning restore 0219
#pragma warning restore 0168

/*
 * Builds per-file and per-folder metadata during export by matching items against a loaded
 * metadata table and turning column, version and approval checks into status text.
 * LoadItemProperties and ExportFileItem fill shared instance fields such as matchedRow,
 * currentListTitle and the rule flags. FindMatchingRows chooses rows by path, using a strategy
 * picked from the ExportConfig lookup settings. FinishItemExport resets that state and calls
 * ExportFileItem. It then uses the resulting flags to compose webFileContent and webTableContent
 * and, when ShouldAbortOnWarnings is set, writes the item row.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using MigrationItems;
using Logging;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Resets the folder fields, then fills them from the item's file when useFileItem is true,
        /// or from the export item itself otherwise. If the chosen source does not exist, the
        /// defaults stay. itemEditor, versionLabel, matchedRow and the URL fields are not reset
        /// here, so they keep earlier values when a source is missing. Any exception is logged and
        /// swallowed, leaving whatever fields were assigned before the failure.
        /// </summary>
        private void LoadItemProperties(ExportItem item, bool useFileItem)
        {
            // With these defaults, a missing item reports the current time as modified but
            // DateTime.MinValue as created.
            itemName = string.Empty;
            folderModified = DateTime.Now;
            folderCreated = DateTime.MinValue;
            folderDescription = string.Empty;
            folderContentType = string.Empty;
            folderSize = string.Empty;
            folderOwner = string.Empty;
            folderParentPath = string.Empty;
            FileItem fileItem = null;
            DataRow[] rows = null;
            try
            {
                if (useFileItem)
                {
                    fileItem = item.GetFileItem();
                    if (fileItem.Exists())
                    {
                        folderModified = fileItem.GetModified();
                        folderCreated = fileItem.GetCreated();
                        folderDescription = fileItem.GetDescription();
                        folderContentType = fileItem.GetContentTypeName();
                        folderSize = fileItem.GetSize();
                        folderOwner = fileItem.GetOwner();
                        folderParentPath = fileItem.GetParentPath();
                        itemEditor = fileItem.GetEditor();
                        // When the separator is present, Substring starts one character past where
                        // its first occurrence begins, so the prefix before it is dropped. Values
                        // without the separator are used whole.
                        if (fileItem.GetDescription().Contains(Strings.FolderSeparator()))
                        {
                            folderDescription = fileItem.GetDescription().Substring(fileItem.GetDescription().IndexOf(Strings.FolderSeparator()) + 1);
                        }
                        else
                        {
                            folderDescription = fileItem.GetDescription();
                        }
                        if (fileItem.GetContentTypeName().Contains(Strings.FolderSeparator()))
                        {
                            folderContentType = fileItem.GetContentTypeName().Substring(fileItem.GetContentTypeName().IndexOf(Strings.FolderSeparator()) + 1);
                        }
                        else
                        {
                            folderContentType = fileItem.GetContentTypeName();
                        }
                        // versionLabel must be set before the lookup on the next line, because the
                        // part-level branch of FindMatchingRows filters on it.
                        versionLabel = fileItem.GetVersion().ToString();
                        // Only the first matching row is kept. When nothing matches, matchedRow
                        // keeps the value it had before this call.
                        rows = FindMatchingRows(fileItem.GetRelativeUrl());
                        if (rows != null && rows.Length != 0)
                        {
                            matchedRow = rows[0];
                        }
                    }
                }
                else if (item.Exists())
                {
                    folderModified = item.GetModified();
                    folderCreated = item.GetCreated();
                    folderSize = item.GetFolderSize();
                    folderOwner = item.GetOwner();
                    folderParentPath = item.GetParentPath();
                    folderAttributes = item.GetAttributes();
                    itemEditor = item.GetEditor();
                    // Strips the list's URL from the front by length alone. For example, item
                    // "/s/Docs/F1/F2" in list "/s/Docs" gives "/F1/F2". If the list URL is longer
                    // than the item URL, Remove throws and the catch below logs it.
                    relativeUrl = item.GetRelativeUrl().Remove(0, item.GetList().GetRelativeUrl().Length);
                    relativeSuffix = item.RelativeUrl;
                    relativePath = item.GetParent().RelativeUrl;
                    contextUrl = item.GetList().GetUrl();
                    contextId = item.GetList().GetId();
                    contentTypeId = item.GetList().GetContentTypeId().ToString();
                    contentTypeName = item.GetList().GetDefaultContentType().ToString();
                    // For "/F1/F2", the split yields three parts, so the depth is 2.
                    folderDepth = CountPathSegments(relativeUrl);
                    itemUniqueId = item.GetUniqueId();
                    folderItemCount = item.GetItemCount();
                    if (item.GetDescription().Contains(Strings.FolderSeparator()))
                    {
                        folderDescription = item.GetDescription().Substring(item.GetDescription().IndexOf(Strings.FolderSeparator()) + 1);
                    }
                    else
                    {
                        folderDescription = item.GetDescription();
                    }
                    if (item.GetContentTypeName().Contains(Strings.FolderSeparator()))
                    {
                        folderContentType = item.GetContentTypeName().Substring(item.GetContentTypeName().IndexOf(Strings.FolderSeparator()) + 1);
                    }
                    else
                    {
                        folderContentType = item.GetContentTypeName();
                    }
                    // Folders without a file leave versionLabel unchanged, so a part-level lookup
                    // below may use a label from an earlier item.
                    if (item.GetFileItem() != null)
                    {
                        versionLabel = item.GetFileItem().GetVersion().ToString();
                    }
                    // Unlike relativeUrl above, the lookup uses the item's full relative URL, not
                    // the list-relative one.
                    rows = FindMatchingRows(item.GetRelativeUrl());
                    if (rows != null && rows.Length != 0)
                    {
                        matchedRow = rows[0];
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.Current().WriteToLog(Strings.LoadPropertiesCategory(), Strings.LoadPropertiesFailed(), ex.Message);
            }
        }
        /// <summary>
        /// Returns one less than the number of parts after splitting on '/', which equals the
        /// number of slashes. For example, "/a/b" gives 2, "a" gives 0, "/a/" gives 2, and null
        /// gives 1.
        /// </summary>
        private int CountPathSegments(string path)
        {
            int count = 1;
            if (path != null)
            {
                string[] segments = path.Split(new char[] { '/' });
                count = segments.Length - 1;
            }
            return count;
        }
        /// <summary>
        /// Returns null when no table is loaded or when no branch applies. The checks run in this
        /// order: batch file as lookup, whole-file metadata lookup, part-level lookup, then
        /// relational metadata. On an exception the path is logged and whatever listItemRow held at
        /// that point is returned.
        /// </summary>
        DataRow[] FindMatchingRows(string path)
        {
            DataRow[] listItemRow = null;
            try
            {
                if (metadataTable != null)
                {
                    // In batch-file mode the path is ignored and the first table row is always
                    // returned. An empty table makes Rows[0] throw, which the catch turns into a
                    // logged failure and a null result.
                    if (ExportConfig.IsBatchFileUsedAsLookupFile)
                        listItemRow = new DataRow[] {
                            metadataTable.Rows[0]};
                    else if (ExportConfig.Lookup.MetadataFile != string.Empty && !ExportConfig.Lookup.IsPartLevel)
                    {
                        listItemRow = metadataTable.Select(String.Format(Strings.FileRefFilter(), TokenEncoder.FormatHelper.ToSql(path)));

                    }
                    else if (ExportConfig.Lookup.IsPartLevel)
                    {
                        // For exports other than the latest version, rows are filtered by path and
                        // version label. If none match and the label's Minor part is 0, the filter
                        // is retried with Major alone. For example, Major 3 and Minor 0 retries
                        // with 3.
                        if (ExportConfig.FileOptions.VersionType != FileOptions.ExportVersionType.LatestVersion)
                        {
                            listItemRow = metadataTable.Select(String.Format(Strings.FileRefVersionFilter(), TokenEncoder.FormatHelper.ToSql(path), TokenEncoder.FormatHelper.ToSql(versionLabel)));
                            if (listItemRow != null && listItemRow.Length == 0)
                            {
                                if (VersionNumbers.Parse(versionLabel).Minor == 0)
                                {
                                    listItemRow = metadataTable.Select(String.Format(Strings.FileRefVersionFilter(), TokenEncoder.FormatHelper.ToSql(path), TokenEncoder.FormatHelper.ToSql(VersionNumbers.Parse(versionLabel).Major)));
                                }
                            }

                        }
                        else
                        {
                            // For latest-version exports, all rows for the path are taken. When
                            // there are several, the array is reversed so the row Select returned
                            // last becomes element 0, which callers use.
                            listItemRow = metadataTable.Select(String.Format(Strings.FileRefFilter(), TokenEncoder.FormatHelper.ToSql(path)));
                            if (listItemRow != null && listItemRow.Length > 1)
                            {
                                Array.Reverse(listItemRow);
                            }
                        }

                    }
                    else if (isRelationalMetadata)
                    {
                        // If the item's path finds nothing, the filter is retried with sourcePath,
                        // then with the FieldMappingSource relative URL. Each retry runs only when
                        // the previous one returned no rows.
                        listItemRow = metadataTable.Select(String.Format(Strings.FileRefFilter(), TokenEncoder.FormatHelper.ToSql(path)));
                        if (listItemRow.Length == 0)
                        {
                            listItemRow = metadataTable.Select(String.Format(Strings.FileRefFilter(), TokenEncoder.FormatHelper.ToSql(sourcePath)));
                            if (listItemRow.Length == 0)
                            {
                                listItemRow = metadataTable.Select(String.Format(Strings.FileRefFilter(), TokenEncoder.FormatHelper.ToSql(FieldMappingSource.GetRelativeUrl())));
                            }
                        }
                    }

                }
                return listItemRow;
            }
            catch (Exception ex)
            {
                ExportLogger.Current().WriteToLog(Strings.LookupCategory(), Strings.LookupFailed(), ex.Message, path);
            }
            return listItemRow;
        }
        /// <summary>
        /// Runs the metadata pipeline for one file. It matches a row, loads properties, and
        /// accumulates text in currentListTitle through BuildMetadataText, ExportColumns and
        /// BuildVersionMetadata. It then applies dates, users, approval, content type, check-in
        /// settings and expiration. hasMetadataChanges is only ever OR-ed here, so once set to true
        /// it stays true.
        /// </summary>
        void ExportFileItem(DocumentFile file, string path)
        {
            DataRow[] dtRow = null;
            // The lookup runs before any deletion, so the matched row depends on the path alone.
            dtRow = FindMatchingRows(path);
            // When the file exists and isInRecycleBin is false, either overwrite option deletes
            // the existing copy before metadata is applied.
            if (file.Exists() && !isInRecycleBin)
            {
                if (ExportConfig.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.Overwrite || ExportConfig.FileOptions.UserCheckedOutAction == FileOptions.CheckedOutUserOptions.Overwrite)
                {
                    file.DeleteExisting();
                }
            }
            // A match sets isListItemActive and matchedRow. No match with a table loaded clears
            // the flag. When no table is loaded, the flag keeps its earlier value.
            if (dtRow != null && dtRow.Length != 0)
            {
                isListItemActive = true;
                matchedRow = dtRow[0];
            }
            else if (metadataTable != null)
            {
                isListItemActive = false;
            }
            LoadFileProperties(file);
            // Metadata text is built only when a row matched. BuildMetadataText also sets
            // isFolderRuleActive through its out parameter.
            if (isListItemActive && matchedRow != null)
            {
                currentListTitle = BuildMetadataText(file, matchedRow, out isFolderRuleActive);
                hasMetadataChanges = hasMetadataChanges || currentListTitle != string.Empty;
            }
            // ExportColumns and BuildVersionMetadata receive isFolderRuleActive by reference, so
            // either one can raise it. Their text is appended with CombineText after any row text.
            string columnContent = ExportColumns(file, ref isFolderRuleActive);
            currentListTitle = CombineText(currentListTitle, columnContent);
            hasMetadataChanges = hasMetadataChanges || currentListTitle != string.Empty;
            currentListTitle = CombineText(currentListTitle, BuildVersionMetadata(file, ref isFolderRuleActive));
            hasMetadataChanges = hasMetadataChanges || currentListTitle != string.Empty;
            ApplyFileDates(file);
            ExportLogger.Current().WriteToLog(Strings.MetadataCategory(), Strings.TraceFormat(), Strings.DatesApplied());
            ImportFileUsers();
            ExportLogger.Current().WriteToLog(Strings.MetadataCategory(), Strings.TraceFormat(), Strings.UsersImported());
            // The template's approval option below is consulted only when
            // BuildApprovalStatusSuffix returns an empty string.
            approvalDetail = String.Empty;
            approvalDetail = BuildApprovalStatusSuffix(true);
            if (ColumnMappingTemplate != null)
            {
                ApplyContentType();
            }
            if (approvalDetail == string.Empty && ColumnMappingTemplate != null)
            {
                string approvalKey = string.Empty;
                // Pending forces a pending status with no author. SameAsSource rebuilds the detail
                // from itemDescription and the list's approval details, then resolves and stores
                // the matching key. Any other option leaves the approval fields unchanged.
                switch (ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus)
                {
                    case ContentApprovalStatusOptions.Pending:
                        {
                            approvalDetail = string.Empty;
                            approvalStatus = SPContentApprovalStatusType.Pending;
                            approvalAuthor = string.Empty;
                            break;
                        }
                    case ContentApprovalStatusOptions.SameAsSource:
                        {
                            approvalDetail = BuildApprovalText(itemDescription, false, file.GetList().GetApprovalDetails());
                            approvalAuthor = approvalNote;
                            approvalKey = GetApprovalStatusKey(approvalStatus, file.GetList().GetApprovalDetails());
                            SetApprovalKey(approvalKey);
                            break;
                        }
                }
            }
            if (ColumnMappingTemplate != null)
            {
                // These template values overwrite the shared ExportConfig.FileOptions settings, so
                // they remain in place after this file is done.
                ExportConfig.FileOptions.CheckInCommentOption = ColumnMappingTemplate.MetadataSettings.CheckInCommentOption;
                ExportConfig.FileOptions.CheckInComments = ColumnMappingTemplate.MetadataSettings.CheckInComments;
            }
            ApplyExpiration();
            // Any active mode flag also counts as a metadata change. FinishItemExport uses
            // hasMetadataChanges to decide on missing-metadata text and metadata rows.
            hasMetadataChanges = hasMetadataChanges || isCacheLoaded || isDraftMode || isLegacyMode || isPublishMode || isExtraRuleActive;

            dtRow = null;
        }
        /// <summary>
        /// With an approval-details dictionary, returns the key of the first entry holding the code
        /// checked for the status. Approved checks 0, Denied 1, Draft 3, Pending 2 and Scheduled 4.
        /// Otherwise it falls back to the first entry holding 2, and then to an empty string. For
        /// example, Denied with {"A":2,"B":1} gives "B", and with {"A":2} gives "A". Without a
        /// dictionary, a fixed label per status is returned. Statuses not listed give an empty
        /// string.
        /// </summary>
        string GetApprovalStatusKey(SPContentApprovalStatusType approvalStatus, Dictionary<string, int> approvalDetails)
        {

            if (approvalDetails != null)
            {
                switch (approvalStatus)
                {
                    case SPContentApprovalStatusType.Approved:
                        {
                            if (!approvalDetails.ContainsValue(0))
                            {
                                if (approvalDetails.ContainsValue(2))
                                {
                                    KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 2);
                                    return pair.Key;
                                }
                                else
                                {
                                    return string.Empty;
                                }
                            }
                            else
                            {
                                KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 0);
                                return pair.Key;
                            }
                        }
                    case SPContentApprovalStatusType.Denied:
                        {
                            if (!approvalDetails.ContainsValue(1))
                            {
                                if (approvalDetails.ContainsValue(2))
                                {
                                    KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 2);
                                    return pair.Key;
                                }
                                else
                                {
                                    return string.Empty;
                                }
                            }
                            else
                            {
                                KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 1);
                                return pair.Key;
                            }
                        }
                    case SPContentApprovalStatusType.Draft:
                        {
                            if (!approvalDetails.ContainsValue(3))
                            {
                                if (approvalDetails.ContainsValue(2))
                                {
                                    KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 2);
                                    return pair.Key;
                                }
                                else
                                {
                                    return string.Empty;
                                }

                            }
                            else
                            {
                                KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 3);
                                return pair.Key;
                            }
                        }
                    case SPContentApprovalStatusType.Pending:
                        {
                            if (!approvalDetails.ContainsValue(2))
                            {
                                return string.Empty;
                            }
                            else
                            {
                                KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 2);
                                return pair.Key;
                            }
                        }
                    case SPContentApprovalStatusType.Scheduled:
                        {
                            if (!approvalDetails.ContainsValue(4))
                            {
                                if (approvalDetails.ContainsValue(2))
                                {
                                    KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 2);
                                    return pair.Key;
                                }
                                else
                                {
                                    return string.Empty;
                                }
                            }
                            else
                            {
                                KeyValuePair<String, int> pair = approvalDetails.FirstOrDefault(x => x.Value == 4);
                                return pair.Key;
                            }
                        }
                }
            }
            else
            {
                switch (approvalStatus)
                {
                    case SPContentApprovalStatusType.Approved:
                        return Strings.ApprovedLabel();
                    case SPContentApprovalStatusType.Denied:
                        return Strings.DeniedLabel();
                    case SPContentApprovalStatusType.Draft:
                        return Strings.DraftLabel();
                    case SPContentApprovalStatusType.Pending:
                        return Strings.PendingLabel();
                    case SPContentApprovalStatusType.Scheduled:
                        return Strings.ScheduledLabel();

                }
            }
            return string.Empty;
        }
        void AppendUnlistedEntries()
        {
            // A non-empty title that does not already end in ';' gets a semicolon and space before
            // any missing-column entries are added.
            if (currentListTitle != string.Empty && !currentListTitle.EndsWith(Strings.Semicolon()))
            {
                currentListTitle += Strings.SemicolonWithSpace();
            }
            if (lookupSource != null)
            {
                try
                {
                    foreach (ColumnDefinition column in SiteSettings.GetColumns())
                    {
                        // Targets writable columns that lookupSource names but that have an empty
                        // static name and are not already among the view's fields. Each such
                        // column raises isFolderRuleActive and is appended to currentListTitle as
                        // a missing-value entry.
                        if (column != null && column.HasWriteAccess() && lookupSource.ColumnNames.Contains(column.GetInternalName()) && column.GetStaticName() == string.Empty && !ViewCollection.Fields.ContainsValue(column))
                        {
                            isFolderRuleActive = true;
                            // Entries after the first are joined with a bare semicolon, unlike the
                            // semicolon and space added before the loop.
                            if (currentListTitle != string.Empty && !currentListTitle.EndsWith(Strings.Semicolon()))
                            {
                                currentListTitle += Strings.Semicolon();
                            }
                            currentListTitle = currentListTitle + Strings.ColumnPrefix() + column.GetDisplayName() + Strings.ColumnMissingValue();
                            hasMetadataChanges = hasMetadataChanges || currentListTitle != string.Empty;
                        }
                    }

                }
                catch (Exception ex)
                {
                    // A failure stops the loop, but entries already appended stay in
                    // currentListTitle.
                    ExportLogger.Current().WriteToLog(Strings.MetadataCategory(), Strings.MissingColumnsFailed(), new object[] { Strings.MissingColumnsContext(), ex.Message });
                }
            }
        }
        /// <summary>
        /// Adds site columns to the file as lookup columns, unless every user-defined column is
        /// already being exported. Columns that are not writable, already in the view's fields, or
        /// already the mapped target of a view field are skipped. Existing files get new lookup
        /// columns, and files that do not exist get additional ones. Columns added before an
        /// exception stay added, and the failure is logged with the file URL.
        /// </summary>
        void AddCustomColumns(DocumentFile file)
        {
            if (ExportConfig.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportAllUserDefined)
            {
                bool happenNew = true;
                try
                {
                    // happenNew starts as true but is replaced by file.Exists() before the loop.
                    // If Exists throws, the catch logs the failure and no columns are added.
                    happenNew = file.Exists();
                    string internalName, newInternalName;
                    bool flag;
                    foreach (ColumnDefinition column in SiteSettings.GetColumns())
                    {
                        if (column != null && column.HasWriteAccess() && !ViewCollection.Fields.ContainsValue(column))
                        {
                            internalName = string.Empty;
                            newInternalName = string.Empty;
                            flag = false;
                            // A column counts as already mapped when some view field's
                            // GetMappedName equals its internal name.
                            foreach (ColumnDefinition mappedColumn in ViewCollection.Fields.Values)
                            {
                                if (column.GetInternalName() == mappedColumn.GetMappedName())
                                {
                                    flag = true;
                                    break;
                                }
                            }
                            if (!flag)
                            {
                                // GetDisplayNameAndStaticValue fills internalName and
                                // newInternalName through ref. This overload passes
                                // newInternalName on to the file.
                                column.GetDisplayNameAndStaticValue(string.Empty, ref internalName, ref newInternalName, false);
                                if (happenNew)
                                {
                                    file.AddNewLookupColumn(column.GetInternalName(), newInternalName);
                                }
                                else
                                {
                                    file.AddAdditionalLookupColumn(column.GetInternalName(), newInternalName);

                                }
                            }

                        }
                    }


                }
                catch (Exception ex)
                {
                    ExportLogger.Current().WriteToLog(Strings.MetadataCategory(), Strings.CustomColumnsFailed(), new object[] { Strings.CustomColumnsContext(), file.GetRelativeUrl(), ex.Message });
                }
            }
        }
        /// <summary>
        /// For FileItem, columns are skipped both for all-user-defined and for selected-column
        /// exports. Whether or not the file exists, each unmapped writable column goes through
        /// AddAdditionalLookupColumn with the internalName filled by GetDisplayNameAndStaticValue.
        /// </summary>
        void AddCustomColumns(FileItem file)
        {
            if (ExportConfig.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportAllUserDefined && ExportConfig.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportSelected)
            {
                bool happenNew = true;
                try
                {
                    happenNew = file.Exists();
                    string internalName, newInternalName;
                    bool flag;
                    foreach (ColumnDefinition column in SiteSettings.GetColumns())
                    {
                        if (column != null && column.HasWriteAccess() && !ViewCollection.Fields.ContainsValue(column))
                        {
                            internalName = string.Empty;
                            newInternalName = string.Empty;
                            flag = false;
                            foreach (ColumnDefinition mappedColumn in ViewCollection.Fields.Values)
                            {
                                if (column.GetInternalName() == mappedColumn.GetMappedName())
                                {
                                    flag = true;
                                    break;
                                }
                            }
                            if (!flag)
                            {
                                column.GetDisplayNameAndStaticValue(string.Empty, ref internalName, ref newInternalName, false);
                                if (happenNew)
                                {
                                    file.AddAdditionalLookupColumn(column.GetInternalName(), internalName);

                                }
                                else
                                {
                                    file.AddAdditionalLookupColumn(column.GetInternalName(), internalName);

                                }
                            }

                        }
                    }


                }
                catch (Exception ex)
                {
                    ExportLogger.Current().WriteToLog(Strings.MetadataCategory(), Strings.CustomColumnsFailed(), new object[] { Strings.CustomColumnsContext(), file.GetRelativeUrl(), ex.Message });
                }
            }
        }
        /// <summary>
        /// Resets the migration state, exports the file's metadata, then turns the resulting flags
        /// into status text. When ShouldAbortOnWarnings is set, it writes the item row, flushes
        /// pending items and returns false. Otherwise it returns true without writing a row.
        /// </summary>
        bool FinishItemExport(DocumentFile file, string path, double publishingProgress)
        {
            ResetMigrationState();
            currentItemPath = file.GetRelativeUrl();
            // Whether the file exists and its version are captured before ExportFileItem, which
            // may delete an existing file under the overwrite options.
            isDateRuleActive = file.Exists();
            if (isDateRuleActive)
            {
                defaultApprovalState = file.GetVersion().ToString();
            }
            ExportFileItem(file, path);
            isWebRuleActive = true;
            // bottomProgress is set to -10 alongside the status messages whenever webFileContent
            // is empty and a message is about to be written.
            if (ShouldAbortOnWarnings && webFileContent == "")
            {
                bottomProgress = -10;
                webFileContent = Strings.MetadataError();
            }
            // Rows that were expected but not found get a missing-metadata message placed before
            // the collected text. The lookup variant is used when a folder or item rule is active.
            if (hasMetadataChanges && !isListItemActive && metadataTable != null)
            {
                if (isFolderRuleActive || isItemRuleActive)
                {
                    currentListTitle = CombineText(Strings.MissingMetadataWithLookup(), currentListTitle);
                }
                else
                {
                    currentListTitle = CombineText(Strings.MissingMetadata(), currentListTitle);
                }
            }
            // The item rule and then the folder rule each append their own message. A semicolon
            // and space are added first when webFileContent already has text. Whether ListName
            // equals the major-version string selects the major or minor wording.
            if (isItemRuleActive)
            {
                if (webFileContent == "")
                {
                    bottomProgress = -10;
                    webFileContent = string.Empty;
                }
                else
                {
                    webFileContent += Strings.SemicolonWithSpace();
                }
                if (ListName == Strings.MajorVersion())
                {
                    webFileContent += Strings.MissingLookupValueMajor();
                }
                else
                {
                    webFileContent += Strings.MissingLookupValueMinor();
                }
            }
            if (isFolderRuleActive)
            {
                if (webFileContent == "")
                {
                    bottomProgress = -10;
                    webFileContent = string.Empty;
                }
                else
                {
                    webFileContent += Strings.SemicolonWithSpace();
                }
                if (ListName == Strings.MajorVersion())
                {
                    webFileContent += Strings.MissingColumnsMajor();
                }
                else
                    webFileContent += Strings.MissingColumnsMinor();
            }
            // Each active note is appended to webTableContent, with a ';' added first when the
            // text is non-empty and does not already end in one. Approval and metadata parts are
            // added through CombineText with their prefixes.
            if (ShouldAbortOnWarnings)
            {
                if (!string.IsNullOrEmpty(rawRuleText) && isCacheLoaded)
                {
                    if (webTableContent != string.Empty && !webTableContent.EndsWith(Strings.Semicolon()))
                    {
                        webTableContent += Strings.Semicolon();
                    }
                    webTableContent += rawRuleText;
                }
                if (!string.IsNullOrEmpty(sourceLabel) && isLegacyMode)
                {
                    if (webTableContent != string.Empty && !webTableContent.EndsWith(Strings.Semicolon()))
                    {
                        webTableContent += Strings.Semicolon();
                    }
                    webTableContent += sourceLabel;
                }
                if (!string.IsNullOrEmpty(draftNote) && isDraftMode)
                {
                    if (webTableContent != string.Empty && !webTableContent.EndsWith(Strings.Semicolon()))
                    {
                        webTableContent += Strings.Semicolon();
                    }
                    webTableContent += draftNote;
                }
                if (!string.IsNullOrEmpty(approvalComment) && isPublishMode)
                {
                    if (webTableContent != string.Empty && !webTableContent.EndsWith(Strings.Semicolon()))
                    {
                        webTableContent += Strings.Semicolon();
                    }
                    webTableContent += approvalComment;
                }
                if (isExtraRuleActive)
                {
                    if (webTableContent != string.Empty && !webTableContent.EndsWith(Strings.Semicolon()))
                    {
                        webTableContent += Strings.Semicolon();
                    }
                    webTableContent += currentWebUrl;
                }
                if (approvalDetail != "")
                {
                    webTableContent = CombineText(webTableContent, Strings.ApprovalPrefix() + approvalDetail);
                }
                if (hasMetadataChanges)
                {
                    // isMetadataRowAdded ensures AddMetadataRow runs only while the flag is unset,
                    // and only when a table row matched.
                    if (!isMetadataRowAdded && isListItemActive)
                    {
                        isMetadataRowAdded = true;
                        AddMetadataRow();
                    }
                    if (currentListTitle != string.Empty)
                    {
                        UpdateMetadataRow(matchedRow, currentListTitle);
                        webTableContent = CombineText(webTableContent, Strings.MetadataPrefix() + currentListTitle);
                    }
                }
                // The parent's URL replaces the file path before the row is written, and this
                // item's publishing progress is added to the running total.
                currentItemPath = file.GetParent().GetRelativeUrl();
                versionProgress = versionProgress + publishingProgress;
                WriteItemRow();
                FlushPendingItems();
                return false;
            }
            return true;
        }
    }
}

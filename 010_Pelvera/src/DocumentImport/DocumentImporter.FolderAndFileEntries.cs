/*
 * Builds field values for a remote document from a local file's dates, document properties and
 * custom properties, and processes folder and file entries during an import job. BuildColumnValues
 * and BuildMappedFieldValues walk the registered columns, find the matching column mapping, apply
 * the value with ApplyFieldValue, try fallbacks, and return the collected error and required-field
 * messages. ResolveContentType picks metadata rows and a folder content type, and sets the shared
 * selectedContentType, contentTypeError, contentTypeFailed and metadataFound fields that the other
 * methods read. ProcessFolder and ProcessFileEntry reset the per-entry status fields, call
 * ProcessDocument, load properties, build the remarks text, write the log entries and add to the
 * completed progress.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Text;
using Pelvera.DocKIT.Controls;
using BdcFields;
using ResourceStrings = Resources.ResourceStrings;
using LogManager = Logging.LogManager;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Returns true when kind equals one of the ten listed resource strings; the array is
        /// rebuilt on every call and the comparison is an exact, case-sensitive string match, so a
        /// kind that differs only in case counts as unknown.
        /// </summary>
        private static bool IsKnownFieldKind(string kind)
        {
            string[] knownKinds = new string[]
            {
                ResourceStrings.asn(),
                ResourceStrings.aso(),
                ResourceStrings.asp(),
                ResourceStrings.ass(),
                ResourceStrings.ast(),
                ResourceStrings.asu(),
                ResourceStrings.asv(),
                ResourceStrings.asw(),
                ResourceStrings.asx(),
                ResourceStrings.ara()
            };
            return Array.IndexOf(knownKinds, kind) >= 0;
        }

        /// <summary>
        /// Reads each document-property column's source value from the file at filePath and applies
        /// it to document. A value that fails, or is empty, then goes through the configured
        /// default, a user mapping and, for two field kinds, a domain mapping. Returns the
        /// concatenated error and missing-field messages, or an empty string; requiredFieldMissing
        /// is true when any included required top-level field ends up with no applied value.
        /// </summary>
        private string BuildColumnValues(RemoteDocument document, string filePath, out bool requiredFieldMissing)
        {
            StringBuilder result = new StringBuilder();
            requiredFieldMissing = false;
            // propertyError is overwritten by every column that reads a date or document property,
            // so only the last read's error text is appended after the loop.
            string propertyError = string.Empty;
            string sourceName = string.Empty;
            // mapping is declared outside the column loop and is reset for each column, so a
            // column with no matching mapping has no default.
            MappingColumns mapping = null;
            try
            {
                BdcField field = null;
                // Each column runs in its own try block, so an exception on one column is logged
                // and the loop moves on to the next column.
                foreach (DataColumn column in ColumnRegistry.dbv.Keys)
                {
                    try
                    {
                        field = null;
                        field = ColumnRegistry.dbv[column];
                        mapping = null;
                        // Only columns with a registered field that is also in dbq and that belong
                        // to documentPropertyColumns are handled here; the custom-property columns
                        // go to BuildMappedFieldValues instead.
                        if (field == null || !ColumnRegistry.dbq.Contains(field) || !documentPropertyColumns.Contains(column))
                        {
                            continue;
                        }
                        bool valueRead = false;
                        string value = String.Empty;
                        try
                        {
                            // The first mapping of the cmk type whose Destination equals the
                            // column name, ignoring case, is used and the loop stops there; when
                            // none matches, value stays empty and mapping stays null, but the
                            // empty value is still applied below.
                            foreach (MappingColumns columnMapping in importSettings.ColumnMapping.Columns)
                            {
                                if (string.Equals(columnMapping.type, ResourceStrings.cmk(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(columnMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mapping = columnMapping;
                                    // The cml marker is removed from the source name; the trimmed
                                    // result picks the reader: the bun and buo names read a file
                                    // date, and the bea and cle names read a document property.
                                    sourceName = columnMapping.Source.Replace(ResourceStrings.cml(), "");
                                    string propertyName = sourceName.Trim();
                                    if (propertyName == ResourceStrings.bun() || propertyName == ResourceStrings.buo())
                                    {
                                        // fileDate starts at the current time and is passed by
                                        // reference for GetFileDate to fill in; the result is
                                        // turned into text with the current culture's default
                                        // DateTime format.
                                        DateTime fileDate = DateTime.Now;
                                        propertyError = GetFileDate(filePath, sourceName.Trim(), ref fileDate);
                                        value = fileDate.ToString();
                                    }
                                    else if (propertyName == ResourceStrings.bea() || propertyName == ResourceStrings.cle())
                                    {
                                        string propertyValue = string.Empty;
                                        propertyError = ReadOfficeDocumentProperty(filePath, sourceName.Trim(), ref propertyValue);
                                        value = propertyValue.ToString();
                                    }
                                    // The break happens even when the source name matches neither
                                    // reader, in which case the column is applied with an empty
                                    // value.
                                    break;
                                }
                            }
                            // valueRead is true whenever no exception was thrown, including when
                            // no mapping matched.
                            valueRead = true;
                        }
                        catch (Exception ex)
                        {
                            valueRead = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.atp(), ex.Message, column.ColumnName);
                        }
                        // A column whose value read threw is skipped entirely: nothing is applied
                        // and no required-field check is made for it.
                        if (!valueRead) continue;
                        string appliedValue = string.Empty;
                        string fieldError = document.ApplyFieldValue(field, value, out appliedValue);
                        // The default value is tried only when the first apply returned an error
                        // or the value is empty, a mapping was found, DefaultType is
                        // OverWriteValue or OverWriteBlankValue, and DefaultValue is not the dgj
                        // value (compared ignoring case).
                        if (!string.IsNullOrEmpty(fieldError) || string.IsNullOrEmpty(value))
                        {
                            if (mapping != null)
                            {
                                if (importSettings.MappingColumns.DefaultType == AlternatevlaueType.OverWriteValue || importSettings.MappingColumns.DefaultType == AlternatevlaueType.OverWriteBlankValue)
                                {
                                    if (!string.Equals(mapping.DefaultValue, ResourceStrings.dgj(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        value = mapping.DefaultValue;
                                        fieldError = document.ApplyFieldValue(field, value, out appliedValue);
                                    }
                                }
                            }
                        }
                        // When the value still fails or is empty, the user mapping settings are
                        // loaded again into the shared permissionSettings field; they are used
                        // only for a non-empty value, so in practice this runs when applying a
                        // non-empty value returned an error.
                        if (!string.IsNullOrEmpty(fieldError) || string.IsNullOrEmpty(value))
                        {
                            permissionSettings = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(AppConfig2.NtfsOptions.dam, true, false);
                            if (permissionSettings != null && !string.IsNullOrEmpty(value))
                            {
                                // The first user mapping whose Source equals the value, ignoring
                                // case, supplies the account to apply instead; e.g. a value that
                                // fails to apply and matches a Source of the same text in another
                                // case is replaced by that mapping's Destination.
                                List<MappingUsers> users = permissionSettings.PermissionsMapping.UsersList;
                                string mappedAccount = string.Empty;
                                using (IEnumerator<MappingUsers> enumerator = users.GetEnumerator())
                                    while (enumerator.MoveNext())
                                    {
                                        MappingUsers userMapping = enumerator.Current;
                                        if (!string.Equals(userMapping.Source, value, StringComparison.InvariantCultureIgnoreCase))
                                            continue;
                                        mappedAccount = userMapping.Destination;
                                        fieldError = document.ApplyFieldValue(field, mappedAccount, out appliedValue);
                                        break;
                                    }
                            }
                        }
                        // For the asx and asw field kinds, a value that still fails, or is empty,
                        // is checked against the domain mappings. The value used here is the
                        // original or default value, not an account from the user mapping. It is
                        // skipped when the user mapping already cleared fieldError.
                        if (field.Kind == ResourceStrings.asx() || field.Kind == ResourceStrings.asw())
                        {
                            if (!string.IsNullOrEmpty(fieldError) || string.IsNullOrEmpty(value))
                            {
                                permissionSettings = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(AppConfig2.NtfsOptions.dak, false, true);
                                if (permissionSettings != null && !string.IsNullOrEmpty(value))
                                {
                                    List<MappingDomains> domains = permissionSettings.PermissionsMapping.DomainsList;
                                    string mappedAccount = string.Empty;
                                    new global::Evaluation.DomainContext();
                                    // DomainHelper splits the value into a domain name and an
                                    // account name; only the domain name is compared with the
                                    // mapping sources.
                                    string domainName = DomainHelper.GetDomainName(value);
                                    string accountName = DomainHelper.umsqI(value);
                                    using (IEnumerator<MappingDomains> enumerator = domains.GetEnumerator())
                                        while (enumerator.MoveNext())
                                        {
                                            MappingDomains domainMapping = enumerator.Current;
                                            // A mapping's Source may list several domains
                                            // separated by commas; each entry is trimmed and
                                            // compared with the trimmed domain name ignoring case,
                                            // so a Source of "A, B" matches the domain "b".
                                            string[] sourceDomains = domainMapping.Source.Split(',');
                                            foreach (string sourceDomain in sourceDomains)
                                            {
                                                if (!string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                    continue;
                                                // A Destination that contains a dot puts the account
                                                // first, joined by the cju separator; otherwise the
                                                // Destination comes first, joined by the ο
                                                // separator.
                                                if (domainMapping.Destination.Contains("."))
                                                {
                                                    mappedAccount = accountName + ResourceStrings.cju() + domainMapping.Destination;
                                                }
                                                else
                                                {
                                                    mappedAccount = domainMapping.Destination + ResourceStrings.ο() + accountName;
                                                }
                                                fieldError = document.ApplyFieldValue(field, mappedAccount, out appliedValue);
                                                // The break leaves only the inner loop over source
                                                // domains, so later domain mappings are still
                                                // checked, and a later match is applied after an
                                                // earlier one.
                                                break;
                                            }
                                        }
                                }
                            }
                        }
                        // With no selected content type every field is included; otherwise only
                        // fields whose Name is in the content type's ro collection take part in
                        // the required checks.
                        bool includeField = false;
                        if (selectedContentType == null)
                            includeField = true;
                        else
                            includeField = selectedContentType.ro.Contains(field.Name);
                        string fieldKind = field.Kind;
                        // For the ass and ast kinds that have a choice list in dbw, the value is
                        // split into entries. A value wrapped in arw markers is decoded by disuv;
                        // any other value is split on ';', so "a;b" gives "a" and "b".
                        if ((fieldKind == ResourceStrings.ass() || fieldKind == ResourceStrings.ast()) && ColumnRegistry.dbw.ContainsKey(field))
                        {
                            StringCollection choices = ColumnRegistry.dbw[field];
                            string[] values = null;
                            if (value.StartsWith(ResourceStrings.arw()) && value.EndsWith(ResourceStrings.arw()))
                            {
                                values = ListValueSplitter.FieldNameEncoder.disuv(value);
                            }
                            else
                            {
                                values = value.Split(';');
                            }
                            foreach (string entry in values)
                            {
                                string matchedValue = string.Empty;
                                // Each entry that TryMatchValue does not find adds its trimmed
                                // matchedValue to the shared choice collection, so the list grows
                                // during the import.
                                if (!BdcField.TryMatchValue(choices, entry, out matchedValue))
                                {
                                    choices.Add(matchedValue.Trim());
                                }
                            }
                            values = null;
                            if (includeField)
                            {
                                // With no content type, a field counts as required only if
                                // IsEnabled; with a content type every included field does. Only
                                // top-level fields (empty ParentName) are checked, and the arw
                                // markers are stripped before testing the applied value for
                                // emptiness.
                                bool isRequired = selectedContentType == null ? field.IsEnabled : true;
                                if (isRequired && field.ParentName == string.Empty && appliedValue.Replace(ResourceStrings.arw(), "").Trim() == string.Empty)
                                {
                                    requiredFieldMissing = true;
                                    result.Append(ResourceStrings.θ() + field.Title + ResourceStrings.cmb());
                                }
                            }
                        }
                        else if (!IsKnownFieldKind(fieldKind))
                        {
                            if (includeField)
                            {
                                bool isRequired = selectedContentType == null ? field.IsEnabled : true;
                                if (isRequired && field.ParentName == string.Empty && appliedValue == string.Empty)
                                {
                                    requiredFieldMissing = true;
                                    result.Append(ResourceStrings.θ() + field.Title + ResourceStrings.cmb());
                                }
                            }
                        }
                        // Any apply error is appended with the ϋ separator and can also set
                        // requiredFieldMissing; in this branch the field's title is not added to
                        // the message.
                        if (fieldError != string.Empty)
                        {
                            result.Append(fieldError + ResourceStrings.ϋ());
                            if (includeField)
                            {
                                bool isRequired = selectedContentType == null ? field.IsEnabled : true;
                                if (isRequired && field.ParentName == string.Empty && appliedValue == string.Empty)
                                {
                                    requiredFieldMissing = true;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cmr(), ex.Message);
                    }
                }
                // The last read error is appended once, after all per-field messages.
                if (!string.IsNullOrEmpty(propertyError))
                {
                    result.Append(propertyError);
                }
                if (result.Length == 0)
                    return string.Empty;
                return result.ToString();
            }
            catch (Exception ex)
            {
                // An exception outside the per-column blocks is logged and an empty string is
                // returned, while requiredFieldMissing keeps any true value already set.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cms(), ex.Message);
            }
            return string.Empty;
        }
        /// <summary>
        /// Works like BuildColumnValues for the customPropertyColumns, using mappings of the byo
        /// type read through ReadCustomProperty. The default value is tried only when the apply
        /// returns an error, not for an empty value, and whatever the DefaultType. No user or
        /// domain mapping is tried.
        /// </summary>
        private string BuildMappedFieldValues(RemoteDocument document, string filePath, out bool requiredFieldMissing)
        {
            StringBuilder result = new StringBuilder();
            requiredFieldMissing = false;
            string propertyError = string.Empty;
            string sourceName = string.Empty;
            MappingColumns mapping = null;
            try
            {
                BdcField field = null;
                foreach (DataColumn column in ColumnRegistry.dbv.Keys)
                {
                    try
                    {
                        field = null;
                        field = ColumnRegistry.dbv[column];
                        mapping = null;
                        if (field == null || !ColumnRegistry.dbq.Contains(field) || !customPropertyColumns.Contains(column))
                        {
                            continue;
                        }
                        bool valueRead = false;
                        string value = String.Empty;
                        try
                        {
                            foreach (MappingColumns columnMapping in importSettings.ColumnMapping.Columns)
                            {
                                if (string.Equals(columnMapping.type, ResourceStrings.byo(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(columnMapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mapping = columnMapping;
                                    string propertyValue = string.Empty;
                                    // Unlike the document-property path, the Source is passed to
                                    // ReadCustomProperty as it is, with no marker removal and no
                                    // trimming.
                                    sourceName = columnMapping.Source;
                                    propertyError = ReadCustomProperty(filePath, sourceName, ref propertyValue);
                                    value = propertyValue;
                                    break;
                                }
                            }
                            valueRead = true;
                        }
                        catch (Exception ex)
                        {
                            valueRead = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.atp(), ex.Message, column.ColumnName);
                        }
                        if (!valueRead) continue;
                        string appliedValue = string.Empty;
                        string fieldError = document.ApplyFieldValue(field, value, out appliedValue);
                        // An empty value with no apply error keeps its empty result here, so it
                        // reaches the required-field checks below unchanged.
                        if (!string.IsNullOrEmpty(fieldError) && mapping != null)
                        {
                            if (!string.Equals(mapping.DefaultValue, ResourceStrings.dgj(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                value = mapping.DefaultValue;
                                fieldError = document.ApplyFieldValue(field, value, out appliedValue);
                            }
                        }
                        bool includeField = false;
                        if (selectedContentType == null)
                            includeField = true;
                        else
                            includeField = selectedContentType.ro.Contains(field.Name);
                        string fieldKind = field.Kind;
                        // Same choice-list handling as in BuildColumnValues: unmatched entries are
                        // added to the shared dbw collection for the field.
                        if ((fieldKind == ResourceStrings.ass() || fieldKind == ResourceStrings.ast()) && ColumnRegistry.dbw.ContainsKey(field))
                        {
                            StringCollection choices = ColumnRegistry.dbw[field];
                            string[] values = null;
                            if (value.StartsWith(ResourceStrings.arw()) && value.EndsWith(ResourceStrings.arw()))
                            {
                                values = ListValueSplitter.FieldNameEncoder.disuv(value);
                            }
                            else
                            {
                                values = value.Split(';');
                            }
                            foreach (string entry in values)
                            {
                                String matchedValue = String.Empty;
                                if (!BdcField.TryMatchValue(choices, entry, out matchedValue))
                                {
                                    choices.Add(matchedValue.Trim());
                                }
                            }
                            values = null;
                            if (includeField)
                            {
                                bool isRequired = selectedContentType == null ? field.IsEnabled : true;
                                if (isRequired && field.ParentName == string.Empty && appliedValue.Replace(ResourceStrings.arw(), "").Trim() == string.Empty)
                                {
                                    requiredFieldMissing = true;
                                    result.Append(ResourceStrings.θ() + field.Title + ResourceStrings.cmb());
                                }
                            }
                        }
                        else if (!IsKnownFieldKind(fieldKind))
                        {
                            if (includeField)
                            {
                                bool isRequired = selectedContentType == null ? field.IsEnabled : true;
                                if (isRequired && field.ParentName == string.Empty && appliedValue == string.Empty)
                                {
                                    requiredFieldMissing = true;
                                    result.Append(ResourceStrings.θ() + field.Title + ResourceStrings.cmb());
                                }
                            }
                        }
                        // Apply errors are appended with the ϋ separator, and an empty applied
                        // value on an included required top-level field sets requiredFieldMissing.
                        if (fieldError != string.Empty)
                        {
                            result.Append(fieldError + ResourceStrings.ϋ());
                            if (includeField)
                            {
                                bool isRequired = selectedContentType == null ? field.IsEnabled : true;
                                if (isRequired && field.ParentName == string.Empty && appliedValue == string.Empty)
                                {
                                    requiredFieldMissing = true;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cmr(), ex.Message);
                    }
                }
                if (!string.IsNullOrEmpty(propertyError))
                {
                    result.Append(propertyError);
                }
                if (result.Length == 0)
                    return string.Empty;
                return result.ToString();
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cms(), ex.Message);
            }
            return string.Empty;
        }
        /// <summary>
        /// Processes a folder item with an empty parent path, then queues its children according to
        /// folderOption, disposes the item and adds progressUnits to the completed total. Returns
        /// false only when loading the item's properties fails; it stays true when ProcessDocument
        /// returns false.
        /// </summary>
        private bool ProcessFolder(SharePointItem item, double progressUnits)
        {
            bool succeeded = true;
            string errorMessage;
            string parentPath = "";
            string itemUrl = item.DisplayUrl;
            // The shared per-entry status fields are reset before processing this item, including
            // extraInfo and lastError, which ProcessFileEntry does not reset.
            statusText = ResourceStrings.cmw();
            actionText = ResourceStrings.cmx();
            detailText = "";
            currentPath = item.DisplayUrl;
            statusCode = 0;
            extraInfo = string.Empty;
            lastError = string.Empty;
            remarks = "";
            resultText = "";
            startTime = System.DateTime.Now;
            // RecordElapsedTime is called once after the start time is set and again after the
            // progress update at the end.
            RecordElapsedTime();
            if (ProcessDocument(item, parentPath, itemUrl, progressUnits))
            {
                statusCode = 1;
                errorMessage = string.Empty;
                // isSkipped and contentTypeFailed are shared fields read here; only an entry that
                // is neither skipped nor failed on content type has its properties loaded.
                if (!isSkipped && !contentTypeFailed)
                {
                    try
                    {
                        // A false result from LoadProperties and a thrown exception both lead to
                        // the -800 status in the finally block; only the exception adds its
                        // message to the front of the remarks.
                        succeeded = item.LoadProperties();
                    }
                    catch (Exception ex)
                    {
                        succeeded = false;
                        errorMessage = ex.Message;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cmy(), itemUrl, errorMessage);
                    }
                    finally
                    {
                        if (succeeded)
                        {
                            resultText = ResourceStrings.cnh();
                        }
                        else
                        {
                            statusCode = -800;
                            resultText = ResourceStrings.cni();
                            if (errorMessage != string.Empty)
                            {
                                remarks = CombinePath(errorMessage, remarks);
                            }
                        }
                    }
                    if (succeeded)
                    {
                        // EnsureFileExists runs only after a successful load, while
                        // ApplyFolderMetadata runs either way.
                        EnsureFileExists(item, checkInComment);
                    }
                    ApplyFolderMetadata(item);
                }
                else if (!isSkipped)
                {
                    statusCode = -800;
                    resultText = ResourceStrings.cni();
                }
                if (writeMetadataLog)
                {
                    // The summary row is upserted at most once per job because summaryWritten
                    // stays true afterwards, and only after some metadata row was found; the CSV
                    // row is written for every processed entry.
                    if (!summaryWritten && metadataFound)
                    {
                        summaryWritten = true;
                        UpsertSummaryRow();
                    }
                    WriteRowToCsv(metadataRow, metadataLogPath);
                    remarks = CombinePath(remarks, ResourceStrings.cnd() + metadataLogPath);
                }
                if (contentTypeFailed)
                {
                    // The bxn separator is added before the content-type error only when the
                    // remarks are non-empty and don't already end with ϋ.
                    if (remarks != string.Empty && !remarks.EndsWith(ResourceStrings.ϋ()))
                    {
                        remarks += ResourceStrings.bxn();
                    }
                    remarks = remarks + ResourceStrings.cne() + contentTypeError;
                }
                if (fieldWarning != "")
                {
                    remarks = CombinePath(remarks, ResourceStrings.cnf() + fieldWarning);
                }
                if (permissionWarning != "")
                {
                    remarks = CombinePath(remarks, ResourceStrings.cng() + permissionWarning);
                }
                WriteMainLogEntry();
            }
            // UpdateTopFolderOnly queues nothing, UpdateAllFilesAndFolders queues subfolders and
            // then files, and any other option queues files only. This runs even when
            // ProcessDocument returned false.
            if (folderOption != FolderOption.UpdateTopFolderOnly)
            {
                if (folderOption == FolderOption.UpdateAllFilesAndFolders)
                {
                    QueueFolderCollection(item, progressUnits);
                    QueueFileCollection(item, progressUnits);
                }
                else
                {
                    QueueFileCollection(item, progressUnits);
                }
            }
            // The item is disposed only after its children are queued, because the queue calls
            // still use it; setting the parameter to null affects only this method.
            if (item != null)
            {
                item.Dispose();
                item = null;
            }
            CompletedProgressUnits += progressUnits;
            RecordElapsedTime();
            return succeeded;
        }
        /// <summary>
        /// Looks up the metadata rows for filePath, falling back to basePath, according to
        /// metadataScope, sets metadataFound when any row exists, then resolves the folder content
        /// type from FolderContentTypeOption. Returns true when content type resolution reported an
        /// error or an exception was thrown.
        /// </summary>
        private bool ResolveContentType(SharePointItem item, string filePath)
        {
            System.Data.DataRow[] metadataRows = null;
            bool failed = false;
            try
            {
                // In the ayu scope, the rows for the file are used first, and the rows for
                // basePath only when the file has none; no lookup is made when metadataTable is
                // null.
                if (metadataScope == ResourceStrings.ayu())
                {
                    if (metadataTable != null)
                    {
                        metadataRows = FindMetadataRows(filePath);
                        if (metadataRows.Length == 0)
                        {
                            metadataRows = FindMetadataRows(basePath);
                        }
                    }
                }
                else if (metadataScope == ResourceStrings.azn())
                {
                    if (metadataTable != null)
                    {
                        // In the azn scope, a current batch file always uses the table's first
                        // row, and any other file uses the same file-then-basePath lookup as the
                        // ayu scope.
                        if (IsBatchFileCurrent)
                        {
                            System.Data.DataRow[] firstRow = new System.Data.DataRow[1];
                            firstRow[0] = metadataTable.Rows[0];
                            metadataRows = firstRow;
                        }
                        else
                        {
                            metadataRows = FindMetadataRows(filePath);
                            if (metadataRows.Length == 0)
                                metadataRows = FindMetadataRows(basePath);
                        }
                    }
                }
                else if (metadataScope == ResourceStrings.ª())
                {
                    // In the ª scope, the first row of metadataTable is used for every item,
                    // without a null or row-count check.
                    System.Data.DataRow[] firstRow = new System.Data.DataRow[1];
                    firstRow[0] = metadataTable.Rows[0];
                    metadataRows = firstRow;
                }
                if (metadataRows != null && metadataRows.Length != 0)
                {
                    // metadataFound is only ever set to true here, never cleared, so once a row is
                    // found it stays true for later items.
                    metadataFound = true;
                }
                if (importSettings != null && importSettings.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DoNotChange)
                {
                    string contentTypeName = "";
                    string propertyValue = "";
                    contentTypeName = importSettings.MetadataSettings.FolderContentType;
                    switch (importSettings.MetadataSettings.FolderContentTypeOption)
                    {
                        case ContentTypeOptions.DoNotChange:
                            selectedContentType = null;
                            break;
                        case ContentTypeOptions.HardValue:
                            contentTypeError = ResolveFolderItem(item, contentTypeName);
                            break;
                        // With ReadfromFilepath, FolderContentType is used as a column name, and
                        // the content type name is read from that column of the first metadata
                        // row.
                        case ContentTypeOptions.ReadfromFilepath:
                            if (metadataRows != null && metadataRows.Length != 0)
                            {
                                contentTypeError = ResolveFolderItem(item, metadataRows[0][contentTypeName].ToString());
                            }
                            else
                            {
                                selectedContentType = null;
                            }
                            break;
                        case ContentTypeOptions.ReadmetadatafromSharePoint:
                            // With ReadmetadatafromSharePoint, FolderContentType names a custom
                            // property of the file whose value is resolved as the content type; a
                            // read error leaves selectedContentType cleared.
                            contentTypeError = ReadCustomProperty(filePath, contentTypeName, ref propertyValue);
                            if (contentTypeError == string.Empty)
                            {
                                contentTypeError = ResolveFolderItem(item, propertyValue);
                            }
                            else
                            {
                                selectedContentType = null;
                            }
                            break;
                    }
                    // contentTypeFailed follows the shared contentTypeError field, which the entry
                    // processors later add to the remarks.
                    contentTypeFailed = contentTypeError != string.Empty;
                    failed = contentTypeFailed;
                }
            }
            catch (Exception ex)
            {
                // An exception makes this method return true but leaves contentTypeFailed as it
                // was.
                failed = true;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ckx(), ResourceStrings.bqk(), ex.Message);
            }
            return failed;
        }
        /// <summary>
        /// Processes a file or folder entry under basePath; isFileEntry chooses the result texts
        /// and whether folder mapping is applied. Unlike ProcessFolder, it doesn't reset extraInfo
        /// or lastError, queue children, dispose the item, or call EnsureFileExists.
        /// </summary>
        private bool ProcessFileEntry(SharePointItem item, bool isFileEntry, double progressUnits)
        {
            bool succeeded = true;
            string errorMessage;
            string parentPath = basePath;
            string itemUrl = item.DisplayUrl;
            statusText = ResourceStrings.cmw();
            actionText = ResourceStrings.cmx();
            detailText = "";
            currentPath = item.DisplayUrl;
            statusCode = 0;
            remarks = "";
            resultText = "";
            startTime = System.DateTime.Now;
            RecordElapsedTime();
            if (ProcessDocument(item, parentPath, itemUrl, progressUnits))
            {
                statusCode = 1;
                errorMessage = string.Empty;
                if (!isSkipped && !contentTypeFailed)
                {
                    try
                    {
                        // Setting metadata for Folders
                        if (!isFileEntry && selectedContentType != null)
                        {
                            if (selectedContentType.Id.StartsWith(ResourceStrings.bxf(), StringComparison.InvariantCultureIgnoreCase))
                                ApplyFolderMapping(item);
                        }

                        // Properties are loaded only when a folder content type option is set;
                        // otherwise succeeded stays true and the entry counts as successful.
                        if (importSettings != null && importSettings.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DoNotChange)
                            succeeded = item.LoadProperties();
                    }
                    catch (Exception ex)
                    {
                        succeeded = false;
                        errorMessage = ex.Message;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.cmy(), itemUrl, errorMessage);
                    }
                    finally
                    {
                        // File and folder entries use separate success and failure texts, with the
                        // same -800 status on failure.
                        if (isFileEntry == true)
                        {
                            if (succeeded)
                            {
                                resultText = ResourceStrings.cmz();
                            }
                            else
                            {
                                statusCode = -800;
                                resultText = ResourceStrings.cna();
                                if (errorMessage != string.Empty)
                                {
                                    remarks = CombinePath(errorMessage, remarks);
                                }
                            }
                        }
                        else
                        {
                            if (succeeded)
                            {
                                resultText = ResourceStrings.cnb();
                            }
                            else
                            {
                                statusCode = -800;
                                resultText = ResourceStrings.cnc();
                                if (errorMessage != string.Empty)
                                {
                                    remarks = CombinePath(errorMessage, remarks);
                                }
                            }
                        }
                    }
                    ApplyFolderMetadata(item);
                }
                else
                {
                    // An entry that is not skipped but failed on content type gets -800 and the
                    // failure text for its kind; skipped entries keep status 1.
                    if (!isSkipped && isFileEntry == false)
                    {
                        statusCode = -800;
                        resultText = ResourceStrings.cnc();
                    }
                    else if (!isSkipped && isFileEntry == true)
                    {
                        statusCode = -800;
                        resultText = ResourceStrings.cna();
                    }
                }
                if (writeMetadataLog)
                {
                    // Same once-per-job summary row and per-entry CSV row as in ProcessFolder.
                    if (!summaryWritten && metadataFound)
                    {
                        summaryWritten = true;
                        UpsertSummaryRow();
                    }
                    WriteRowToCsv(metadataRow, metadataLogPath);
                    remarks = CombinePath(remarks, ResourceStrings.cnd() + metadataLogPath);
                }
                if (contentTypeFailed)
                {
                    if (remarks != string.Empty && !remarks.EndsWith(ResourceStrings.ϋ()))
                    {
                        remarks += ResourceStrings.bxn();
                    }
                    remarks = remarks + ResourceStrings.cne() + contentTypeError;
                }
                if (fieldWarning != "")
                {
                    remarks = CombinePath(remarks, ResourceStrings.cnf() + fieldWarning);
                }
                if (permissionWarning != "")
                {
                    remarks = CombinePath(remarks, ResourceStrings.cng() + permissionWarning);
                }
                WriteMainLogEntry();
            }
            // Progress is added whether or not ProcessDocument succeeded.
            CompletedProgressUnits += progressUnits;
            RecordElapsedTime();
            return succeeded;
        }
    }
}

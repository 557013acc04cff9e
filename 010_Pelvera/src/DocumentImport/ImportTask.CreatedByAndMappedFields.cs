/*
 * Builds the metadata results that an import attaches to each item: a created-by user value, a
 * modified-by user value, and one result per mapped column. The two user builders share one flow.
 * They check the plugin's metadata preconditions, pick a user name by the configured option and
 * resolve it on the target server. If that fails they try the configured alternative and then a
 * user mapping, and they record a warning or a result on the returned hook. The two column
 * builders pass each mapped source value through WriteFieldValue and mark empty dependent columns
 * as unchanged; SplitColumnValues later merges each hook's validated value into the per-column
 * value lists.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using ExportContracts;
using TaskModels;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Logging;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Returns a hook for the created-by column, with the add-metadata event name. Its result
        /// is stored as a warning when any fallback resolved a user, and as PreHookResult (prefixed
        /// with the created-by column key) when none did. The final validate status and the
        /// resolver's exception text are always copied onto the hook.
        /// </summary>
        private FormatPreehook BuildCreatedByValue(Dictionary<string, object> sourceData, FieldSet fieldSet, string sourceName)
        {
            // Set only when a fallback (current user, configured alternate or mapping) succeeds;
            // it decides at the end whether the message is a warning or a result.
            bool alternateResolved = false;
            // validateResult starts as the user-not-found status. Any path that never calls the
            // resolver (DoNothing, an empty row, an empty directory value) therefore counts as not
            // found and enters the fallback chain below.
            string message = string.Empty, userName = string.Empty, validateResult = Resources.Messages.UserNotFoundStatus(), exceptionMessage = string.Empty;
            FormatPreehook hook = null;
            FieldSet currentFieldSet = null;
            Dictionary<string, object> data = null;
            string currentSource = string.Empty;
            try
            {
                hook = new FormatPreehook();
                hook.EventName = Resources.Messages.AddMetadataEvent();
                data = sourceData;
                currentFieldSet = fieldSet;
                currentSource = sourceName;
                // With no current plugin the hook carries no message, and the status stays
                // user-not-found.
                if (_CurrentPlugin != null)
                {
                    // A non-empty text from BuildByMetadataSuffix skips the whole created-by
                    // lookup and becomes the hook's result in the else branch at the end.
                    message = BuildByMetadataSuffix(false, true);
                    if (string.IsNullOrEmpty(message))
                    {
                        // When created-by import is switched off, no lookup or fallback runs and
                        // the hook keeps only the not-found status with no message.
                        if (_CurrentPlugin.MetadataSettings.ImportFolderCreatedBy)
                        {
                            string alternateMessage = string.Empty;
                            switch (_CurrentPlugin.MetadataSettings.FolderCreatedByOptions)
                            {
                                // No lookup is made, so validateResult stays not-found. The
                                // message built below then names an empty user, and the fallbacks
                                // still run.
                                case MetadataSystemUserUpdateOptions.DoNothing:
                                    userName = string.Empty;
                                    break;
                                // This option uses the configured setting itself as the user name,
                                // unchanged.
                                case MetadataSystemUserUpdateOptions.SendMail:
                                    userName = _CurrentPlugin.MetadataSettings.FolderCreatedBy;
                                    // exceptionMessage is passed by reference so any resolver
                                    // error text reaches the hook at the end of the method.
                                    validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                    break;
                                case MetadataSystemUserUpdateOptions.GetValueFromSource:
                                    // ApplyRenameRule derives the name from the setting, the row
                                    // data and the source name. A message it returns bypasses the
                                    // not-found messages below and is logged as given.
                                    userName = ApplyRenameRule(_CurrentPlugin.MetadataSettings.FolderCreatedBy, data, currentSource, out message);
                                    validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                    break;
                                case MetadataSystemUserUpdateOptions.SetDefaultValue:
                                    // A null or empty row makes no lookup and sets no message, so
                                    // this case ends as user-not-found with an empty name.
                                    if (data != null && data.Count > 0)
                                    {
                                        // Keys are matched lower-cased, so the row must use
                                        // lower-case keys: a setting of "Author" reads
                                        // data["author"]. A missing key sets the
                                        // invalid-data-source message instead of a lookup.
                                        if (data.ContainsKey(_CurrentPlugin.MetadataSettings.FolderCreatedBy.ToLower()))
                                        {
                                            userName = data[_CurrentPlugin.MetadataSettings.FolderCreatedBy.ToLower()].ToString();
                                            validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                        }
                                        else
                                            message = Resources.Messages.CreatedByColumnPrefix() + _CurrentPlugin.MetadataSettings.FolderCreatedBy + Resources.Messages.InvalidDataSourceSuffix();
                                    }
                                    break;
                                // Both mapping options read the name through
                                // GetDirectoryAttribute. For the restricted task type a fixed
                                // unavailable message is set instead, and no lookup is made.
                                case MetadataSystemUserUpdateOptions.TryDefautlValueapping:
                                case MetadataSystemUserUpdateOptions.TryMapping:
                                    if (TaskType != Resources.Messages.RestrictedTaskType())
                                        userName = GetDirectoryAttribute(_CurrentPlugin.MetadataSettings.FolderCreatedBy, currentSource, out message);
                                    else
                                        message = Resources.Messages.CreatedByMappingUnavailable();
                                    // The resolver is called only when the attribute read gave no
                                    // message and a non-empty name; otherwise the status stays
                                    // not-found.
                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                        validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                    break;
                            }
                            // With no earlier message, only the two not-found statuses produce a
                            // message. Any other status leaves the message empty and logs nothing.
                            if (string.IsNullOrEmpty(message))
                            {
                                if (validateResult == Resources.Messages.UserNotFoundStatus())
                                    message = Resources.Messages.UserPrefix() + userName + Resources.Messages.CreatedByNotFoundSuffix();
                                else if (validateResult == Resources.Messages.GroupNotFoundStatus())
                                    message = Resources.Messages.GroupPrefix() + userName + Resources.Messages.CreatedByNotFoundSuffix();
                                if (!string.IsNullOrEmpty(message))
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.CreatedByLookupFailed(), message);
                            }
                            else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.CreatedByLookupFailed(), message);
                            // First fallback, taken on either not-found status. With the
                            // current-user type, the message names _SystemUserName and
                            // alternateResolved becomes true, but validateResult is left at
                            // not-found. The mapping step below therefore still runs, and its
                            // text, when non-empty, replaces this message while the outcome stays
                            // a warning.
                            if (validateResult == Resources.Messages.UserNotFoundStatus() || validateResult == Resources.Messages.GroupNotFoundStatus())
                            {
                                if (_CurrentPlugin.MetadataSettings.AlternateFolderCreatedByType == AlternatevlaueType.CurrentUser)
                                {
                                    message = Resources.Messages.AlternateUserPrefix() + _SystemUserName + Resources.Messages.CreatedByAlternateSuffix();
                                    alternateResolved = true;
                                }
                                else
                                {
                                    // Resolves the configured alternate name. The alternate
                                    // message is set whether or not this succeeds; only a status
                                    // other than the two not-found values marks the item as
                                    // resolved.
                                    validateResult = ResolveUserId(currentFieldSet, _CurrentPlugin.MetadataSettings.AlternateFolderCreatedBy, ref exceptionMessage);
                                    alternateMessage = Resources.Messages.AlternateUserPrefix() + _CurrentPlugin.MetadataSettings.AlternateFolderCreatedBy + Resources.Messages.CreatedByAlternateSuffix();
                                    if (validateResult != Resources.Messages.UserNotFoundStatus() && validateResult != Resources.Messages.GroupNotFoundStatus())
                                        alternateResolved = true;
                                }
                            }
                            // Last fallback: MapUserDestination is tried with the original user
                            // name and the add-metadata event. Its out text always replaces
                            // alternateMessage, even when empty.
                            if (validateResult == Resources.Messages.UserNotFoundStatus() || validateResult == Resources.Messages.GroupNotFoundStatus())
                            {
                                string mappedMessage = "";
                                validateResult = MapUserDestination(currentFieldSet, out mappedMessage, userName, Resources.Messages.AddMetadataEvent(), ref exceptionMessage);
                                alternateMessage = mappedMessage;
                                if (validateResult != Resources.Messages.UserNotFoundStatus() && validateResult != Resources.Messages.GroupNotFoundStatus())
                                    alternateResolved = true;
                            }
                            // A non-empty alternate or mapping message overrides the primary
                            // message. Worked case: a configured name is not found, and the
                            // configured alternate resolves. Then alternateResolved is true,
                            // mapping is skipped, and the alternate text becomes WarningMessage.
                            if (!string.IsNullOrEmpty(alternateMessage))
                                message = alternateMessage;
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (alternateResolved)
                                    hook.WarningMessage = message;
                                else
                                    hook.PreHookResult = CombinePath(Resources.Messages.CreatedByColumnKey(), message);
                            }
                        }
                    }
                    else
                        hook.PreHookResult = CombinePath(Resources.Messages.CreatedByColumnKey(), message);
                }
            }
            catch (Exception error)
            {
                // Any exception is only logged; the hook is still returned with whatever status
                // and error text were reached before it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.CreatedByUpdateFailed(), error.Message);
            }
            // These are set after the try so that every path, including an early exit, reports the
            // last status and resolver error.
            hook.FormatColumnValidateResult = validateResult;
            hook.ExceptionMessage = exceptionMessage;
            return hook;
        }
        /// <summary>
        /// Same flow as BuildCreatedByValue, with three differences: it uses the modified-by
        /// settings and messages, takes its field set from the document source, and uses the
        /// update-metadata event name.
        /// </summary>
        private FormatPreehook BuildModifiedByValue(Dictionary<string, object> sourceData, DocumentSource documentSource, string sourceName)
        {
            bool alternateResolved = false;
            string message = string.Empty, userName = string.Empty, validateResult = Resources.Messages.UserNotFoundStatus(), exceptionMessage = string.Empty;
            FieldSet currentFieldSet = null;
            FormatPreehook hook = null;
            Dictionary<string, object> data = null;
            string currentSource = string.Empty;
            DocumentSource currentDocumentSource = null;
            try
            {
                hook = new FormatPreehook();
                currentDocumentSource = documentSource;
                data = sourceData;
                currentSource = sourceName;
                // A null document source throws here. The exception is logged by the catch at the
                // end, and the hook keeps the not-found status.
                currentFieldSet = currentDocumentSource.GetFieldSet();
                hook.EventName = Resources.Messages.UpdateMetadataEvent();
                if (_CurrentPlugin != null)
                {
                    // The second argument differs from the created-by call; a non-empty text again
                    // skips the lookup and becomes the hook's result.
                    message = BuildByMetadataSuffix(false, false);
                    if (string.IsNullOrEmpty(message))
                    {
                        if (_CurrentPlugin.MetadataSettings.ImportFolderModifiedBy)
                        {
                            string alternateMessage = string.Empty;
                            switch (_CurrentPlugin.MetadataSettings.FolderModifiedByOptions)
                            {
                                case MetadataSystemUserUpdateOptions.DoNothing:
                                    userName = string.Empty;
                                    break;
                                case MetadataSystemUserUpdateOptions.SendMail:
                                    userName = _CurrentPlugin.MetadataSettings.FolderModifiedBy;
                                    validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                    break;
                                case MetadataSystemUserUpdateOptions.GetValueFromSource:
                                    // A message from ApplyRenameRule is kept, and it skips the
                                    // not-found message building below.
                                    userName = ApplyRenameRule(_CurrentPlugin.MetadataSettings.FolderModifiedBy, data, currentSource, out message);
                                    validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                    break;
                                case MetadataSystemUserUpdateOptions.SetDefaultValue:
                                    if (data != null && data.Count > 0)
                                    {
                                        if (data.ContainsKey(_CurrentPlugin.MetadataSettings.FolderModifiedBy.ToLower()))
                                        {
                                            userName = data[_CurrentPlugin.MetadataSettings.FolderModifiedBy.ToLower()].ToString();
                                            validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                        }
                                        else
                                            message = Resources.Messages.ModifiedByColumnPrefix() + _CurrentPlugin.MetadataSettings.FolderModifiedBy + Resources.Messages.InvalidDataSourceSuffix();
                                    }
                                    break;
                                case MetadataSystemUserUpdateOptions.TryDefautlValueapping:
                                case MetadataSystemUserUpdateOptions.TryMapping:
                                    // For the restricted task type, no directory attribute is read
                                    // and the modified-by unavailable message is set.
                                    if (TaskType != Resources.Messages.RestrictedTaskType())
                                        userName = GetDirectoryAttribute(_CurrentPlugin.MetadataSettings.FolderModifiedBy, currentSource, out message);
                                    else
                                        message = Resources.Messages.ModifiedByMappingUnavailable();
                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                        validateResult = currentFieldSet.GetUserResolver().GetUserID(userName, UserIDQueryType.TargetServer, ref exceptionMessage);
                                    break;
                            }
                            // Only the two not-found statuses are turned into modified-by messages
                            // when no earlier message exists.
                            if (string.IsNullOrEmpty(message))
                            {
                                if (validateResult == Resources.Messages.UserNotFoundStatus())
                                    message = Resources.Messages.UserPrefix() + userName + Resources.Messages.ModifiedByNotFoundSuffix();
                                else if (validateResult == Resources.Messages.GroupNotFoundStatus())
                                    message = Resources.Messages.GroupPrefix() + userName + Resources.Messages.ModifiedByNotFoundSuffix();
                                if (!string.IsNullOrEmpty(message))
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.ModifiedByLookupFailed(), message);
                            }
                            else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.ModifiedByLookupFailed(), message);
                            // The choice of the current-user alternative here reads the modified-by
                            // alternate type setting, and the alternate name below reads the
                            // modified-by setting.
                            if (validateResult == Resources.Messages.UserNotFoundStatus() || validateResult == Resources.Messages.GroupNotFoundStatus())
                            {
                                if (_CurrentPlugin.MetadataSettings.AlternateFolderModifiedByType == AlternatevlaueType.CurrentUser)
                                {
                                    message = Resources.Messages.AlternateUserPrefix() + _SystemUserName + Resources.Messages.ModifiedByAlternateSuffix();
                                    alternateResolved = true;
                                }
                                else
                                {
                                    // The alternate message is built even when this lookup fails;
                                    // only a found status sets alternateResolved.
                                    validateResult = ResolveUserId(currentFieldSet, _CurrentPlugin.MetadataSettings.AlternateFolderModifiedBy, ref exceptionMessage);
                                    alternateMessage = Resources.Messages.AlternateUserPrefix() + _CurrentPlugin.MetadataSettings.AlternateFolderModifiedBy + Resources.Messages.ModifiedByAlternateSuffix();
                                    if (validateResult != Resources.Messages.UserNotFoundStatus() && validateResult != Resources.Messages.GroupNotFoundStatus())
                                        alternateResolved = true;
                                }
                            }
                            if (validateResult == Resources.Messages.UserNotFoundStatus() || validateResult == Resources.Messages.GroupNotFoundStatus())
                            {
                                string currentValue = "";
                                // Same mapping fallback as the created-by path, but with the
                                // update-metadata event, so the mapping can tell the two builders
                                // apart.
                                validateResult = MapUserDestination(currentFieldSet, out currentValue, userName, Resources.Messages.UpdateMetadataEvent(), ref exceptionMessage);
                                alternateMessage = currentValue;
                                if (validateResult != Resources.Messages.UserNotFoundStatus() && validateResult != Resources.Messages.GroupNotFoundStatus())
                                    alternateResolved = true;
                            }
                            if (!string.IsNullOrEmpty(alternateMessage))
                                message = alternateMessage;
                            // A resolved fallback keeps the message as a warning; otherwise it
                            // becomes the result, keyed by the modified-by column.
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (alternateResolved)
                                    hook.WarningMessage = message;
                                else
                                    hook.PreHookResult = CombinePath(Resources.Messages.ModifiedByColumnKey(), message);
                            }
                        }
                    }
                    else
                        hook.PreHookResult = CombinePath(Resources.Messages.ModifiedByColumnKey(), message);
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.ModifiedByUpdateFailed(), error.Message);
            }
            hook.FormatColumnValidateResult = validateResult;
            hook.ExceptionMessage = exceptionMessage;
            return hook;
        }
        /// <summary>
        /// Builds one hook per column mapping from a row keyed by lower-cased source column names.
        /// The result is null when the row is null, there are no mappings, or an error occurs
        /// before the loop. Each hook always gets a result message and a validate status, even when
        /// its own column fails.
        /// </summary>
        private IEnumerable<FormatPreehook> BuildMappedFields(Dictionary<string, object> sourceData, FieldSet fieldSet, ImportSession session, DocumentSource documentSource, ColumnDefinition columnDefinition, Dictionary<System.Data.DataColumn, ColumnMapping> columnMappings)
        {
            List<FormatPreehook> hooks = null;
            FieldSet currentFieldSet = null;
            Dictionary<string, object> data = null;
            ImportSession currentSession = null;
            ColumnDefinition currentDefinition = null;
            DocumentSource currentDocumentSource = null;
            Dictionary<System.Data.DataColumn, ColumnMapping> mappings = null;
            Dictionary<string, string> specialColumns = null;
            try
            {
                specialColumns = new Dictionary<string, string>();
                currentFieldSet = fieldSet;
                data = sourceData;
                currentSession = session;
                currentDocumentSource = documentSource;
                currentDefinition = columnDefinition;
                mappings = columnMappings;
                if (data != null)
                {
                    // Special columns come from the field set for this document source; a column
                    // listed there is never flagged as unchanged below.
                    specialColumns = currentFieldSet.BuildRpcSpecialArgumentColumns(currentDocumentSource);
                    if (mappings != null && mappings.Count > 0)
                    {
                        hooks = new List<FormatPreehook>();
                        Dictionary<string, object> rowData;
                        FormatPreehook hook;
                        string value, message, validateResult;
                        bool ignoreColumn, isSpecialColumn, isDocumentSource;
                        // Only the mapping values are used; the DataColumn keys play no part in
                        // the lookup.
                        foreach (ColumnMapping mapping in mappings.Values)
                        {
                            rowData = data;
                            hook = new FormatPreehook();
                            value = string.Empty;
                            message = string.Empty;
                            validateResult = string.Empty;
                            try
                            {
                                hook.EventName = mapping.GetFormatColumnMapName();
                                hook.Column = mapping.GetSPListColumnName();
                                // An empty or null row leaves the value empty without adding a
                                // missing-column message.
                                if (rowData != null && rowData.Count > 0)
                                {
                                    // The source value is matched by the lower-cased map name and
                                    // trimmed before it is written.
                                    if (rowData.ContainsKey(mapping.GetFormatColumnMapName().ToLower()))
                                        value = rowData[mapping.GetFormatColumnMapName().ToLower()].ToString().Trim();
                                    else
                                    {
                                        // A missing source column still goes through
                                        // WriteFieldValue with an empty value; that call's text is
                                        // appended after a line separator.
                                        message = Resources.Messages.ColumnPrefix() + mapping.GetFormatColumnMapName() + Resources.Messages.MissingInSourceSuffix();
                                        value = "";
                                    }
                                }
                                if (!string.IsNullOrEmpty(message))
                                {
                                    // Keeps both the missing-column note and any write message in
                                    // one result string.
                                    message = message + Resources.Messages.LineSeparator() + WriteFieldValue(currentSession, mapping, value, out validateResult);
                                }
                                else
                                    message = WriteFieldValue(currentSession, mapping, value, out validateResult);
                                // The not-changed check runs when there is a message, or when the
                                // validated value is empty once multi-value markers are removed
                                // and it is trimmed. A value made only of markers counts as empty.
                                if (!string.IsNullOrEmpty(message) || string.IsNullOrEmpty(validateResult.Replace(Resources.Messages.MultiValueMarker(), "").Trim()))
                                {
                                    // With no column definition every mapping is checked; with
                                    // one, only the definition's dependent columns are.
                                    if (currentDefinition == null || currentDefinition.DependentColumns.Contains(mapping.GetSPListColumnName()))
                                    {
                                        // Without a definition, ignoring depends on
                                        // IsDependedColumn; with one, every dependent column is
                                        // ignorable.
                                        ignoreColumn = currentDefinition == null ? mapping.IsDependedColumn() : true;
                                        isSpecialColumn = specialColumns.ContainsKey(mapping.GetSPListColumnName()) ? true : false;
                                        // True only when the session's runtime type is exactly
                                        // DocumentSource (a subclass does not match) and no
                                        // definition is given.
                                        isDocumentSource = (typeof(DocumentSource) == currentSession.GetType() && currentDefinition == null) ? true : false;
                                        // All five conditions must hold: ignorable, no data type,
                                        // not special, an empty validated value, and not a plain
                                        // document source. Then a not-changed note is added, and
                                        // IgnoreMetadata is set so the column is left as it is.
                                        if (ignoreColumn && mapping.GetDataType() == string.Empty && !isSpecialColumn && validateResult.Replace(Resources.Messages.MultiValueMarker(), "").Trim() == string.Empty && !isDocumentSource)
                                        {
                                            if (string.IsNullOrEmpty(message))
                                                message = Resources.Messages.ColumnPrefix() + mapping.GetFormatColumnMapName() + Resources.Messages.NotChangedSuffix();
                                            else
                                                message = message + Resources.Messages.ColumnSeparatorPrefix() + mapping.GetFormatColumnMapName() + Resources.Messages.NotChangedSuffix();
                                            hook.IgnoreMetadata = ignoreColumn;
                                        }
                                    }
                                }
                            }
                            catch (Exception columnError)
                            {
                                // A per-column failure becomes that column's message, and the loop
                                // continues with the next mapping.
                                message = columnError.Message;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.MappedFieldsFailed(), new object[] { mapping.GetFormatColumnMapName(), columnError.Message });
                            }
                            // Each mapping yields exactly one hook, added after its try block,
                            // whether it succeeded or failed.
                            hook.PreHookResult = message;
                            hook.FormatColumnValidateResult = validateResult;
                            hooks.Add(hook);
                        }
                    }
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.MappedFieldsFailed(), error.Message);
            }
            return hooks;
        }
        /// <summary>
        /// Works like BuildMappedFields, but the mappings are keyed by MappingColumns and values
        /// come from ResolveColumnValue with the folder name. When the first write leaves a
        /// message, it retries with the column's default value and then, for people-picker columns,
        /// an alternate mapping. Unlike BuildMappedFields, it does not check the row for null
        /// before the loop.
        /// </summary>
        private IEnumerable<FormatPreehook> BuildMappedFieldsByColumn(Dictionary<string, object> sourceData, FieldSet fieldSet, ImportSession session, DocumentSource documentSource, ColumnDefinition columnDefinition, Dictionary<MappingColumns, ColumnMapping> columnMappings, string folderName = "")
        {
            List<FormatPreehook> hooks = null;
            Dictionary<string, object> data = null;
            ImportSession currentSession = null;
            ColumnDefinition currentDefinition = null;
            Dictionary<MappingColumns, ColumnMapping> mappings = null;
            string currentFolder = string.Empty;
            FieldSet currentFieldSet = null;
            DocumentSource currentDocumentSource = null;
            Dictionary<string, string> specialColumns = null;
            try
            {
                specialColumns = new Dictionary<string, string>();
                currentFieldSet = fieldSet;
                data = sourceData;
                currentSession = session;
                currentDocumentSource = documentSource;
                currentDefinition = columnDefinition;
                mappings = columnMappings;
                currentFolder = folderName;
                // Runs before the mappings check, so a null field set throws; the catch then logs
                // the folder, and the method returns null.
                specialColumns = currentFieldSet.BuildRpcSpecialArgumentColumns(currentDocumentSource);
                if (mappings != null && mappings.Count > 0)
                {
                    hooks = new List<FormatPreehook>();
                    Dictionary<string, object> rowData;
                    FormatPreehook hook;
                    MappingColumns column;
                    ColumnMapping mapping;
                    string message, defaultValue, value, validateResult;
                    bool ignoreColumn, isSpecialColumn, isDocumentSource;
                    string defaultMessage, alternateMessage;

                    foreach (KeyValuePair<MappingColumns, ColumnMapping> entry in mappings)
                    {
                        rowData = data;
                        hook = new FormatPreehook();
                        column = entry.Key;
                        mapping = entry.Value;
                        message = string.Empty;
                        defaultValue = string.Empty;
                        value = string.Empty;
                        validateResult = string.Empty;
                        try
                        {
                            hook.EventName = mapping.GetFormatColumnMapName();
                            hook.Column = mapping.GetSPListColumnName();
                            defaultValue = column.DefaultValue;
                            // ResolveColumnValue returns the value and may set a message, which is
                            // kept ahead of the write result.
                            value = ResolveColumnValue(column, rowData, currentFolder, out message);
                            if (!string.IsNullOrEmpty(message))
                            {
                                message = message + Resources.Messages.LineSeparator() + WriteFieldValue(currentSession, mapping, value, out validateResult);
                            }
                            else
                                message = WriteFieldValue(currentSession, mapping, value, out validateResult);
                            if (!string.IsNullOrEmpty(message) || string.IsNullOrEmpty(validateResult.Replace(Resources.Messages.MultiValueMarker(), "").Trim()))
                            {
                                if (currentDefinition == null || currentDefinition.DependentColumns.Contains(mapping.GetSPListColumnName()))
                                {
                                    ignoreColumn = currentDefinition == null ? mapping.IsDependedColumn() : true;
                                    isSpecialColumn = specialColumns.ContainsKey(mapping.GetSPListColumnName()) ? true : false;
                                    isDocumentSource = (typeof(DocumentSource) == currentSession.GetType() && currentDefinition == null) ? true : false;
                                    // The same five-condition not-changed rule as in
                                    // BuildMappedFields, applied to the resolved value.
                                    if (ignoreColumn && mapping.GetDataType() == string.Empty && !isSpecialColumn && validateResult.Replace(Resources.Messages.MultiValueMarker(), "").Trim() == string.Empty && !isDocumentSource)
                                    {
                                        if (string.IsNullOrEmpty(message))
                                            message = Resources.Messages.ColumnPrefix() + mapping.GetFormatColumnMapName() + Resources.Messages.NotChangedSuffix();
                                        else
                                            message = message + Resources.Messages.ColumnSeparatorPrefix() + mapping.GetFormatColumnMapName() + Resources.Messages.NotChangedSuffix();
                                        hook.IgnoreMetadata = ignoreColumn;
                                    }
                                }
                            }
                            // Any remaining message, whether an error or a not-changed note,
                            // triggers the default-value and alternate retries.
                            if (!string.IsNullOrEmpty(message))
                            {
                                // The default is used only when it is non-empty and differs,
                                // ignoring case, from the empty-value text.
                                if (!string.IsNullOrEmpty(defaultValue) && !string.Equals(defaultValue, Resources.Messages.EmptyValueText(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // The default value is written through ComputeMappedValue and
                                    // overwrites validateResult. An empty result clears the
                                    // message and IgnoreMetadata; otherwise the default's message
                                    // replaces the original one.
                                    defaultMessage = ComputeMappedValue(currentSession, mapping, currentFieldSet, defaultValue, out validateResult);
                                    if (string.IsNullOrEmpty(defaultMessage))
                                    {
                                        message = string.Empty;
                                        hook.IgnoreMetadata = false;
                                    }
                                    else
                                        message = defaultMessage;
                                }
                                if (!string.IsNullOrEmpty(message))
                                {
                                    // The alternate retry applies only to single or multi
                                    // people-picker columns, and only when an alternate user or
                                    // group field is configured.
                                    if (mapping.GetPeoplePickerDataType() == Resources.Messages.PeoplePickerSingle() || mapping.GetPeoplePickerDataType() == Resources.Messages.PeoplePickerMulti())
                                    {
                                        if (!string.IsNullOrEmpty(ImportSettings.Options.AlternateUserField) || !string.IsNullOrEmpty(ImportSettings.Options.AlternateGroupField))
                                        {
                                            // This uses the original source value, not the
                                            // default. A failure leaves the message unchanged, but
                                            // validateResult still takes this call's status.
                                            alternateMessage = MapSourceValue(currentSession, mapping, currentFieldSet, value, out validateResult);
                                            if (string.IsNullOrEmpty(alternateMessage))
                                            {
                                                message = string.Empty;
                                                hook.IgnoreMetadata = false;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception columnError)
                        {
                            message = columnError.Message;
                            // The log entry records the column data type, the map name and the
                            // folder, so a failure can be traced to one column of one folder.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.ColumnValueFailed(), new object[] { column.dataType, mapping.GetFormatColumnMapName(), currentFolder, columnError.Message });
                        }
                        hook.PreHookResult = message;
                        hook.FormatColumnValidateResult = validateResult;
                        hooks.Add(hook);
                    }
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.MappedColumnsFailed(), new object[] { currentFolder, error.Message });
            }
            return hooks;
        }
        /// <summary>
        /// For each column mapping, takes the validated value of the first matching hook and adds
        /// its split parts to that column's StringCollection. The collection is the reference
        /// stored in the dictionary, so it is updated in place, and the passed-in dictionary is
        /// returned.
        /// </summary>
        private Dictionary<ColumnMapping, StringCollection> SplitColumnValues(List<FormatPreehook> hooks, Dictionary<ColumnMapping, StringCollection> columnValues)
        {
            Dictionary<ColumnMapping, StringCollection> result = null;
            try
            {
                result = new Dictionary<ColumnMapping, StringCollection>();
                string validateResult;
                StringCollection values;
                string[] parts;
                IEnumerable<FormatPreehook> matches;
                string checkedValue;
                ColumnPredicate predicate;
                foreach (KeyValuePair<ColumnMapping, StringCollection> entry in columnValues)
                {
                    // A new predicate per entry carries the current mapping, and Matches uses it
                    // to select that column's hooks.
                    predicate = new ColumnPredicate();
                    validateResult = string.Empty;
                    values = entry.Value;
                    predicate.Column = entry.Key;
                    parts = null;
                    matches = hooks.Cast<FormatPreehook>().Where(predicate.Matches);
                    // With no matching hook, validateResult stays empty; Split then yields a
                    // single empty part, which still goes through CheckVersion.
                    if (matches.Count() > 0)
                        validateResult = matches.First().FormatColumnValidateResult.ToString();
                    // A value that both starts and ends with the multi-value marker is split by
                    // RpcText; any other value is split on semicolons, so "a;b" gives "a" and "b".
                    if (validateResult.StartsWith(Resources.Messages.MultiValueMarker()) && validateResult.EndsWith(Resources.Messages.MultiValueMarker()))
                        parts = RpcText.SplitRpcMultiValueString(validateResult);
                    else
                        parts = validateResult.Split(new char[] { ';' });
                    foreach (string part in parts)
                    {
                        checkedValue = string.Empty;
                        // CheckVersion fills checkedValue by reference; that value is trimmed and
                        // added only when CheckVersion returns false.
                        if (!ColumnMapping.CheckVersion(values, part, ref checkedValue))
                            values.Add(checkedValue.Trim());
                    }
                    parts = null;
                    result.Add(predicate.Column, values);
                }
            }
            catch (Exception error)
            {
                // An error, such as a null hooks list, stops the loop. Columns processed before it
                // keep their added values, and the input dictionary is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.SplitValuesFailed(), error.Message);
            }
            return columnValues;
        }
        /// <summary>
        /// Writes a single value, such as a column default, through WriteFieldValue and returns its
        /// message. An exception is logged, and its text becomes the return value, so callers treat
        /// a non-empty result as a failure.
        /// </summary>
        private string ComputeMappedValue(ImportSession session, ColumnMapping ImpColMap, FieldSet fieldSet, string Value, out string ColumnValidateResult)
        {
            string FunctionResult = string.Empty;
            ImportSession objSession = null;
            ColumnMapping objImpColMap = null;
            string _Value = string.Empty;
            // The out parameter is cleared first, so it is assigned even if the write never runs.
            ColumnValidateResult = string.Empty;
            try
            {
                objSession = session;
                objImpColMap = ImpColMap;
                _Value = Value;
                FunctionResult = WriteFieldValue(objSession, objImpColMap, _Value, out ColumnValidateResult);
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportTaskSource(), Resources.Messages.DefaultValueFailed(), error.Message);
                FunctionResult = error.Message;
            }
            return FunctionResult;
        }
    }
}

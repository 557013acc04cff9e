/*
 * Resolves the per-file metadata that an import sets beyond ordinary columns: the approver
 * comment, the created and modified dates, and the created-by and modified-by users, each returned
 * as an ExtendedFieldsValue. Each resolver reads its source choice from
 * mmSettingsObject.MetadataSettings and gets the value from one of several sources: a constant, an
 * expression run through ApplyRenameRule, a source-row column looked up by its lowercased name, or
 * a list/library lookup through GetFileAttribute, which is refused when TaskType is the task-list
 * type. Problems are written to ErrorLog. The date and user resolvers then try configured
 * replacements and report the outcome as WarningMessage when a replacement was assigned, otherwise
 * as ErrorMessage. The date resolvers share PasswordText and ConnectionString as a parse format,
 * and each resolver catches exceptions from its body, logs them and returns the value reached so
 * far.
 */
using System;
using System.Collections.Generic;
using Pelvera.DocKIT;
using System.Globalization;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Builds the approver comment text for a file. A value is resolved only when
        /// mmSettingsObject exists and the file content approval status is not Inherited; otherwise
        /// ExtendedFieldValue is the empty string. Failures here are only logged. Unlike the date
        /// and user resolvers, this method sets neither ErrorMessage nor WarningMessage, so the
        /// caller cannot tell an empty comment from a failed one.
        /// </summary>
        private ExtendedFieldsValue ResolveApprovalComment(Dictionary<string, object> dataRowValue, string webUrl, string sourceContainerPath)
        {
            // Stays empty when no case assigns it, and that empty string is then returned as the
            // comment.
            string metadataValueInfo = string.Empty;
            string errorMsg = string.Empty;
            ExtendedFieldsValue extendedFieldsValue = null;
            Dictionary<string, object> dataRow = null;
            string orgString = string.Empty;
            try
            {
                // Created first inside the try, so a later exception still leaves an object for
                // the final assignments to fill.
                extendedFieldsValue = new ExtendedFieldsValue();
                dataRow = dataRowValue;
                orgString = sourceContainerPath;
                // The type label is the localized text looked up for this resource key, not the
                // key itself.
                extendedFieldsValue.ExtendedFieldsType = OperationCore.CultureResources.getResource("Importing_US_ContentApprovalStatus");
                if (mmSettingsObject != null)
                {
                    // With the approval status Inherited, the comment setting is ignored entirely
                    // and nothing is logged.
                    if (mmSettingsObject.MetadataSettings.FileContentApprovalStatus !=
                        MetadataContentApprovalStatusOptions.Inherited)
                    {
                        // Every option reads the same FileContentApprovalStatusComment setting but
                        // treats it differently: as a column name, a token template, an
                        // expression, a lookup field name or the literal comment.
                        switch (mmSettingsObject.MetadataSettings.FileApproverCommentsOption)
                        {
                            case MetadataApproverCommentOptions.MetadataColumn:
                                // A null or empty row sets neither a value nor an error, so in
                                // that case the comment resolves to empty without any log entry.
                                if (dataRow != null)
                                {
                                    if (dataRow.Count > 0)
                                    {
                                        // The key is the setting lowercased with the current
                                        // culture, so the row must hold that lowercased form
                                        // unless its dictionary compares keys another way. A
                                        // missing column produces a message that quotes the name
                                        // as configured. A null cell throws at ToString and ends
                                        // in the outer catch, which leaves the comment empty.
                                        if (dataRow.ContainsKey(mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment.ToLower()))
                                            metadataValueInfo = dataRow[mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment.ToLower()].ToString();
                                        else
                                            errorMsg = OperationCore.CultureResources.getResource("warn_source_column_not_available") + " '" + mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment + "' " + OperationCore.CultureResources.getResource("for_i_milestone_current_count_title");
                                    }
                                }
                                break;
                            case MetadataApproverCommentOptions.Constant:
                                // Only webUrl is supplied as context to ReplaceTokens here; the
                                // data row is not passed, and the third argument is false.
                                metadataValueInfo = ReplaceTokens(mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment, webUrl, false);
                                break;
                            case MetadataApproverCommentOptions.BuildExpression:
                                // ApplyRenameRule gets both the row and the source container path
                                // and reports problems through errorMsg. The string it returns is
                                // kept as the comment even when it also reports an error.
                                metadataValueInfo = ApplyRenameRule(mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment, dataRow, orgString, out errorMsg);
                                break;
                            case MetadataApproverCommentOptions.List:
                            case MetadataApproverCommentOptions.Library:
                                // List and library lookups are refused for task-list imports. The
                                // refusal becomes the logged error, and the comment stays empty.
                                if (TaskType != Resources.Messages.TaskListType())
                                {
                                    // The lookup is given the source container path, not webUrl.
                                    metadataValueInfo = GetFileAttribute(mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment, orgString, out errorMsg);
                                }
                                else
                                {
                                    errorMsg = OperationCore.CultureResources.getResource("datalookup_not_supported_for_tasklist");
                                }
                                break;
                            case MetadataApproverCommentOptions.NA:
                                 // NA takes the setting text verbatim, with no token replacement.
                                 metadataValueInfo = mmSettingsObject.MetadataSettings.FileContentApprovalStatusComment;
                                break;
                        }

                        // Any error from the switch is logged under the approver-comment heading,
                        // and the comment reached so far, possibly empty, is still returned.
                        if (!string.IsNullOrEmpty(errorMsg))
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorSettingFileApproverComments"), errorMsg);
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches anything thrown above, such as a null cell or a null MetadataSettings.
                // The comment resolved before the throw is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorSettingFileApproverComments"), ex.Message);
            }

            // Assigned outside the try, so a caught exception still yields a value: the empty
            // string in the worst case.
            extendedFieldsValue.ExtendedFieldValue = metadataValueInfo;
            return extendedFieldsValue;
        }

        /// <summary>
        /// Resolves the file's created date into two fields. ExtendedFieldValue holds the local
        /// value, and SecondaryValue holds UTC, which is filled only when a list or library lookup
        /// succeeds; every other path leaves SecondaryValue at DateTime.MinValue. A source problem
        /// is logged, then AlternateFileCreatedDate is tried. The outcome is reported as
        /// WarningMessage when a replacement counts as assigned, otherwise as ErrorMessage.
        /// </summary>
        private ExtendedFieldsValue ResolveCreatedDate(Dictionary<string, object> dataRowValue, string webUrl)
        {
            // Set when a replacement date counts as used; it turns the final message into a
            // warning instead of an error.
            bool alternateValueAssigned = false;

            string errorMsg = string.Empty;
            // Starts at the current time. That value survives when mmSettingsObject is null, when
            // the prerequisite check fails, when ImportFileCreatedDate is off, and after a failed
            // list or library lookup with no alternate date configured.
            DateTime metadataValueInfo = DateTime.Now;
            // Only the successful list or library path sets this; otherwise it stays
            // DateTime.MinValue, including when an alternate date is used.
            DateTime metadataUTCInfo = DateTime.MinValue;

            ExtendedFieldsValue extendedFieldsValue = null;
            Dictionary<string, object> dataRow = null;

            string curWebUrl = string.Empty;
            try
            {
                extendedFieldsValue = new ExtendedFieldsValue();
                dataRow = dataRowValue;
                curWebUrl = webUrl;
                extendedFieldsValue.ExtendedFieldsType = OperationCore.CultureResources.getResource("Importing_US_FileCreatedDate");
                if (mmSettingsObject != null)
                {
                    // Called with (true, true) here and with (true, false) for the modified date.
                    // A non-empty result skips resolution and becomes ErrorMessage with
                    // MetadataCheckSuffix appended, while the value keeps its starting current
                    // time.
                    errorMsg = BuildDateMetadataSuffix(true, true);
                    if (string.IsNullOrEmpty(errorMsg))
                    {
                        // With ImportFileCreatedDate off, no message is set and the current time
                        // from the start is returned.
                        if (mmSettingsObject.MetadataSettings.ImportFileCreatedDate)
                        {
                            // Holds the raw text before parsing, so that parse-failure messages
                            // can quote it.
                            string originalValue = string.Empty;
                            switch (mmSettingsObject.MetadataSettings.FileCreatedDateOptions)
                            {
                                case MetadataSystemDateUpdateOptions.DefaultValue:
                                    // DefaultValue yields DateTime.MinValue with no message, so
                                    // the fallback below does not run.
                                    metadataValueInfo = DateTime.MinValue;
                                    break;
                                case MetadataSystemDateUpdateOptions.List:
                                case MetadataSystemDateUpdateOptions.Library:
                                    // Parsed into a separate variable, so a failed lookup does not
                                    // overwrite metadataValueInfo, which keeps its starting
                                    // current time.
                                    DateTime dtVal = DateTime.MinValue;
                                    // Lookups are refused for task-list imports; the refusal
                                    // message sends the method into the fallback below.
                                    if (TaskType != Resources.Messages.TaskListType())
                                    {
                                        try
                                        {
                                            // GetFileAttribute reports lookup problems through
                                            // errorMsg. If its text then fails to parse, the
                                            // exception message replaces that errorMsg. This call
                                            // passes curWebUrl, whereas the modified-date resolver
                                            // passes the source container path.
                                            dtVal = DateTime.Parse(GetFileAttribute(mmSettingsObject.MetadataSettings.FileCreatedDate, curWebUrl, out errorMsg), CultureInfo.CurrentCulture);
                                        }
                                        catch (Exception ex)
                                        {
                                            // The parse error names the configured FileCreatedDate
                                            // field, and the local value keeps its starting
                                            // current time until the fallback runs.
                                            errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message 
                                                + OperationCore.CultureResources.getResource("in_column_name_msg")  
                                                + mmSettingsObject.MetadataSettings.FileCreatedDate + OperationCore.CultureResources.getResource("error_value_msg") + originalValue + "'";
                                        }
                                    }
                                    else
                                    {
                                        errorMsg = OperationCore.CultureResources.getResource("datalookup_not_supported_for_tasklist");
                                    }

                                    // Both values are taken only when no error was reported, even
                                    // if the lookup text parsed; otherwise the fallback below
                                    // decides.
                                    if (string.IsNullOrEmpty(errorMsg))
                                    {
                                        metadataValueInfo = dtVal;
                                        // ToUniversalTime treats a value parsed without an offset
                                        // as local time, so on a machine at UTC+2 a parsed 10:00
                                        // becomes 08:00 here.
                                        metadataUTCInfo = dtVal.ToUniversalTime();
                                    }

                                    break;
                                case MetadataSystemDateUpdateOptions.MetadataColumn:
                                    // Reset first, so an empty cell or a failed parse leaves
                                    // DateTime.MinValue unless the fallback replaces it.
                                    metadataValueInfo = DateTime.MinValue;
                                    string dateFormat;
                                    // A null or empty row sets no error in this resolver, so the
                                    // created date stays DateTime.MinValue with no alternate and
                                    // no message. The modified-date resolver treats the same case
                                    // as an error.
                                    if (dataRow != null)
                                    {
                                        if (dataRow.Count > 0)
                                        {
                                            // The lookup key is the setting lowercased with the
                                            // current culture; a null cell would throw at ToString
                                            // and reach the outer catch.
                                            if (dataRow.ContainsKey(mmSettingsObject.MetadataSettings.FileCreatedDate.ToLower()))
                                                originalValue = dataRow[mmSettingsObject.MetadataSettings.FileCreatedDate.ToLower()].ToString();
                                            else
                                            {
                                                // The current time as text stands in for the missing
                                                // column so that the parse below still runs. With no
                                                // custom format it normally parses back to the
                                                // current time, to the second. Because errorMsg is
                                                // already set, the fallback still runs, and with no
                                                // alternate configured it keeps that time.
                                                originalValue = DateTime.Now.ToString();
                                                errorMsg = OperationCore.CultureResources.getResource("warn_source_column_not_available") + " '" + mmSettingsObject.MetadataSettings.FileCreatedDate + "' " + OperationCore.CultureResources.getResource("for_i_milestone_current_count_title");
                                            }

                                            // The format is PasswordText and ConnectionString
                                            // joined by a space. For example, "dd/MM/yyyy" and
                                            // "HH:mm" give "dd/MM/yyyy HH:mm". With both empty the
                                            // result is a single space, which trims to "" and
                                            // selects culture-based parsing; with only one set,
                                            // trimming drops the extra space.
                                            dateFormat = PasswordText + " " + ConnectionString;

                                            // Text that is empty after trimming counts as no data
                                            // in the column.
                                            if (originalValue != null && !string.IsNullOrEmpty(originalValue.Trim()))
                                            {
                                                try { 
                                                    // An empty format parses with the current culture's
                                                    // conventions. A non-empty format requires an exact
                                                    // match under the invariant culture, so a value
                                                    // carrying seconds fails against a format without
                                                    // them.
                                                    if (dateFormat.Trim() == "" )
                                                        metadataValueInfo = DateTime.Parse(originalValue, CultureInfo.CurrentCulture);
                                                     else
                                                        metadataValueInfo = DateTime.ParseExact(originalValue, dateFormat.Trim(), CultureInfo.InvariantCulture);
                                                }
                                                catch (Exception ex)
                                                {
                                                    // The parse error quotes the configured column name
                                                    // and the raw value, and the date is forced back to
                                                    // DateTime.MinValue.
                                                    errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message 
                                                        + OperationCore.CultureResources.getResource("in_column_name_msg")
                                                        + mmSettingsObject.MetadataSettings.FileCreatedDate 
                                                        + OperationCore.CultureResources.getResource("error_value_msg") + originalValue + "'";
                                                    metadataValueInfo = DateTime.MinValue;
                                                }
                                            }
                                            else
                                            {
                                                // A blank cell is reported as no data and leaves
                                                // DateTime.MinValue for the fallback.
                                                errorMsg = OperationCore.CultureResources.getResource("Importing_US_NoDataInColumn");
                                            }
                                        }
                                    }
                                    break;
                                case MetadataSystemDateUpdateOptions.Constant:
                                    // For Constant, the setting itself is the date text. It is
                                    // parsed with the current culture; the custom format does not
                                    // apply here.
                                    metadataValueInfo = DateTime.MinValue;
                                    try
                                    {
                                        metadataValueInfo = DateTime.Parse(mmSettingsObject.MetadataSettings.FileCreatedDate, CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception ex)
                                    {
                                        // A constant that does not parse leaves DateTime.MinValue
                                        // and an error quoting the constant, which the fallback
                                        // then handles.
                                        metadataValueInfo = DateTime.MinValue;
                                        errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message 
                                            + OperationCore.CultureResources.getResource("error_value_msg")
                                            + mmSettingsObject.MetadataSettings.FileCreatedDate + OperationCore.CultureResources.getResource("for_i_milestone_current_count_title");
                                    }
                                    break;
                                    
                                case MetadataSystemDateUpdateOptions.BuildExpression:
                                    // Reset first, so an empty expression, an empty result or a
                                    // failed parse leaves DateTime.MinValue.
                                    metadataValueInfo = DateTime.MinValue;

                                    // An empty expression skips evaluation and reports no data.
                                    if (!string.IsNullOrEmpty(mmSettingsObject.MetadataSettings.FileCreatedDate))
                                    {
                                        // The expression gets the row and curWebUrl, whereas the
                                        // modified-date resolver passes the source container path.
                                        // An error reported by ApplyRenameRule is kept when its
                                        // result parses, so the fallback still runs; a parse
                                        // failure replaces it.
                                        originalValue = ApplyRenameRule(mmSettingsObject.MetadataSettings.FileCreatedDate, dataRow, curWebUrl, out errorMsg);
                                        // The same PasswordText and ConnectionString format as the
                                        // column case, with the same empty-format rule.
                                        dateFormat = PasswordText + " " + ConnectionString;

                                        if (originalValue != null && !string.IsNullOrEmpty(originalValue.Trim()))
                                        {
                                            try
                                            {
                                                if (dateFormat.Trim() == "")
                                                    metadataValueInfo = DateTime.Parse(originalValue, CultureInfo.CurrentCulture);
                                                else
                                                    metadataValueInfo = DateTime.ParseExact(originalValue, dateFormat.Trim(), CultureInfo.InvariantCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                // Parse failures quote the expression text and its
                                                // result, not a column.
                                                errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message
                                                    + OperationCore.CultureResources.getResource("in_column_name_msg")
                                                    + mmSettingsObject.MetadataSettings.FileCreatedDate
                                                    + OperationCore.CultureResources.getResource("error_value_msg") + originalValue + "'";
                                                metadataValueInfo = DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            errorMsg = OperationCore.CultureResources.getResource("Importing_US_NoDataInColumn");
                                        }
                                    }
                                    else
                                    {
                                        // Only originalValue and errorMsg change here; the
                                        // current-time text is not parsed, so the date stays
                                        // DateTime.MinValue.
                                        originalValue = DateTime.Now.ToString();
                                        errorMsg = OperationCore.CultureResources.getResource("Importing_US_NoDataInColumn");
                                    }
                                    break;
                            }

                            // The fallback covers every case that left a message, and it logs the
                            // original problem before any replacement.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingFileDate"), errorMsg);

                                // A configured alternate is parsed with the current culture. It
                                // has no UTC counterpart, so SecondaryValue stays
                                // DateTime.MinValue.
                                if (!string.IsNullOrEmpty(mmSettingsObject.MetadataSettings.AlternateFileCreatedDate))
                                {
                                    // Reset first, so a failed alternate leaves DateTime.MinValue
                                    // rather than the failed source's value.
                                    metadataValueInfo = DateTime.MinValue;
                                    try
                                    {
                                        metadataValueInfo = DateTime.Parse(mmSettingsObject.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                                        // Clearing here lets the check below swap the source error
                                        // for the "alternate used" warning.
                                        errorMsg = string.Empty;
                                    }
                                    catch (Exception ex)
                                    {
                                       metadataValueInfo = DateTime.MinValue;
                                       // When the alternate fails, errorMsg holds its parse error
                                       // and alternateValueAssigned stays false, so the final
                                       // message is an ErrorMessage.
                                       errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message 
                                           + OperationCore.CultureResources.getResource("in_column_name_msg")
                                           + mmSettingsObject.MetadataSettings.AlternateFileCreatedDate + "'";
                                    }

                                    if (string.IsNullOrEmpty(errorMsg))
                                    {
                                        errorMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToAlternateCreatedDate")
                                            + mmSettingsObject.MetadataSettings.AlternateFileCreatedDate
                                            + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");
                                        // A parsed alternate counts as assigned, so the message
                                        // that names it becomes a warning.
                                        alternateValueAssigned = true;
                                    }
                                }
                                else
                                {
                                    // With no alternate configured, the value is left as it is and
                                    // the result is still counted as assigned. That value is the
                                    // starting current time after a failed lookup, the current
                                    // time parsed from a missing column, or DateTime.MinValue
                                    // after most other failures. The warning quotes today's short
                                    // date.
                                    alternateValueAssigned = true;
                                    errorMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToCurrentCreatedDate") + DateTime.Now.ToShortDateString()
                                        + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");
                                }
                            }
                            // The final message is a warning when a replacement counts as
                            // assigned; otherwise CombinePath puts it under the localized
                            // created-date heading as an error.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                if (alternateValueAssigned)
                                {
                                    extendedFieldsValue.WarningMessage = errorMsg;
                                }
                                else
                                {
                                    extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingFileDate") + ":", errorMsg);
                                }
                            }
                        }
                    }
                    else
                        extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingFileDate") + ":", errorMsg + Resources.Messages.MetadataCheckSuffix());
                }
            }
            catch (Exception ex)
            {
                // The values reached before the throw are still returned. No ErrorMessage is set
                // here, so the problem appears only in the log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingFileDate"), ex.Message);
            }

            // Assigned outside the try, so every path that created the result object reaches these
            // lines.
            extendedFieldsValue.ExtendedFieldValue = metadataValueInfo;
            extendedFieldsValue.SecondaryValue = metadataUTCInfo;
            return extendedFieldsValue;
        }

        /// <summary>
        /// Resolves the modified date in the same way as the created date, using the
        /// FileModifiedDate settings. It differs in a few ways: lookups and expressions receive the
        /// source container path, and a null or empty row is an error that triggers the fallback.
        /// The prerequisite-failure message also carries no MetadataCheckSuffix. The fieldSet and
        /// fileItem parameters are not read in this method.
        /// </summary>
        private ExtendedFieldsValue ResolveModifiedDate(Dictionary<string, object> dataRowValue, FieldSet fieldSet, FileItem fileItem, string sourceContainerPath)
        {
            bool alternateValueAssigned = false;
            string errorMsg = string.Empty;
            // Starts at the current time, which survives the same early exits as in the
            // created-date resolver.
            DateTime metadataValueInfo = DateTime.Now;
            DateTime metadataUTCInfo = DateTime.MinValue;

            ExtendedFieldsValue extendedFieldsValue = null;
            Dictionary<string, object> dataRow = null;

            string orgString = string.Empty;
            try
            {
                extendedFieldsValue = new ExtendedFieldsValue();

                dataRow = dataRowValue;
                orgString = sourceContainerPath;

                extendedFieldsValue.ExtendedFieldsType = OperationCore.CultureResources.getResource("Importing_US_FileModifiedDate");
                if (mmSettingsObject != null)
                {
                    // The second argument false selects the modified-date variant of the
                    // prerequisite check; a non-empty result skips resolution.
                    errorMsg = BuildDateMetadataSuffix(true, false);
                    if (string.IsNullOrEmpty(errorMsg))
                    {
                        // With ImportFileModifiedDate off, no message is set and the starting
                        // current time is returned.
                        if (mmSettingsObject.MetadataSettings.ImportFileModifiedDate)
                        {
                            // Kept separate from metadataValueInfo, so a failed lookup leaves the
                            // starting current time in place.
                            DateTime dtVal = DateTime.MinValue;
                            string originalValue = string.Empty;
                            switch (mmSettingsObject.MetadataSettings.FileModifiedDateOptions)
                            {
                                case MetadataSystemDateUpdateOptions.DefaultValue:
                                    metadataValueInfo = DateTime.MinValue;
                                    break;
                                case MetadataSystemDateUpdateOptions.List:
                                case MetadataSystemDateUpdateOptions.Library:
                                    dtVal = DateTime.MinValue;

                                    if (TaskType != Resources.Messages.TaskListType())
                                    {
                                        // A lookup value that will not parse is turned into
                                        // errorMsg so the alternate value can take over.
                                        try
                                        {
                                            // The lookup is given the source container path rather
                                            // than a web URL.
                                            dtVal = DateTime.Parse(GetFileAttribute(mmSettingsObject.MetadataSettings.FileModifiedDate, orgString, out errorMsg), CultureInfo.CurrentCulture);
                                        }
                                        catch (Exception ex)
                                        {
                                            errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message
                                                + OperationCore.CultureResources.getResource("in_column_name_msg")
                                                + mmSettingsObject.MetadataSettings.FileModifiedDate + OperationCore.CultureResources.getResource("error_value_msg") + originalValue + "'";
                                        }
                                    }
                                    else
                                    {
                                        errorMsg = OperationCore.CultureResources.getResource("datalookup_not_supported_for_tasklist");
                                    }

                                    // The value and its UTC form are applied only when errorMsg is
                                    // still the empty string after the lookup and parse.
                                    if (errorMsg == string.Empty)
                                    {
                                        metadataValueInfo = dtVal;
                                        // The value is treated as local time when converted, so at
                                        // UTC+2 a parsed 10:00 becomes 08:00 here.
                                        metadataUTCInfo = dtVal.ToUniversalTime();
                                    }

                                    break;
                                case MetadataSystemDateUpdateOptions.Constant:
                                    // The constant is parsed directly with the current culture. On
                                    // success it replaces the starting current time; on failure
                                    // the value becomes DateTime.MinValue.
                                    try
                                    {
                                        metadataValueInfo = DateTime.Parse(mmSettingsObject.MetadataSettings.FileModifiedDate, CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception ex)
                                    {
                                        metadataValueInfo = DateTime.MinValue;
                                        // This failure message quotes the constant after the
                                        // column-name text, which differs from the created-date
                                        // wording.
                                        errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message
                                            + OperationCore.CultureResources.getResource("in_column_name_msg")
                                            + mmSettingsObject.MetadataSettings.FileModifiedDate + "'";
                                    }
                                    break;
                                case MetadataSystemDateUpdateOptions.MetadataColumn:
                                    // Reset first, so a blank cell or a failed parse leaves
                                    // DateTime.MinValue unless the fallback replaces it.
                                    metadataValueInfo = DateTime.MinValue;

                                    string dateFormat;
                                    // A null or empty row goes to the else branch and is reported
                                    // as an error, so the alternate date or current-date warning
                                    // applies.
                                    if (dataRow != null && dataRow.Count > 0)
                                    {
                                        // The key is the setting lowercased with the current
                                        // culture; a null cell throws at ToString and ends in the
                                        // outer catch.
                                        if (dataRow.ContainsKey(mmSettingsObject.MetadataSettings.FileModifiedDate.ToLower()))
                                            originalValue = dataRow[mmSettingsObject.MetadataSettings.FileModifiedDate.ToLower()].ToString();
                                        else
                                        {
                                            // As in the created-date resolver, the current time as
                                            // text is parsed in place of the missing column, while
                                            // errorMsg is already set so the fallback still runs.
                                            originalValue = DateTime.Now.ToString();
                                            errorMsg = OperationCore.CultureResources.getResource("warn_source_column_not_available") + " '" + mmSettingsObject.MetadataSettings.FileModifiedDate + "' " + OperationCore.CultureResources.getResource("for_i_milestone_current_count_title");
                                        }

                                        // The same joined PasswordText and ConnectionString
                                        // format; when both are empty, trimming turns it into ""
                                        // and culture-based parsing is used.
                                        dateFormat = PasswordText + " " + ConnectionString;

                                        // originalValue here comes from ToString or from the
                                        // current-time text, and whitespace-only text counts as no
                                        // data.
                                        if (!string.IsNullOrEmpty(originalValue.Trim()))
                                        {
                                            try
                                            {
                                                if (dateFormat.Trim() == "")
                                                    metadataValueInfo = DateTime.Parse(originalValue, CultureInfo.CurrentCulture);
                                                else
                                                    metadataValueInfo = DateTime.ParseExact(originalValue, dateFormat.Trim(), CultureInfo.InvariantCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                // The parse error quotes the configured column and
                                                // the raw value, and the date is forced back to
                                                // DateTime.MinValue.
                                                errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message + OperationCore.CultureResources.getResource("in_column_name_msg")
                                                    + mmSettingsObject.MetadataSettings.FileModifiedDate 
                                                    + OperationCore.CultureResources.getResource("error_value_msg") + originalValue + "'";
                                                metadataValueInfo = DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            errorMsg = OperationCore.CultureResources.getResource("Importing_US_NoDataInColumn");
                                        }
                                    }
                                    else
                                    {
                                        // A missing row is an error in this resolver, unlike the
                                        // created date, so the fallback below replaces the value.
                                        errorMsg = Resources.Messages.NoMetadataRow();
                                    }
                                    break;
                                case MetadataSystemDateUpdateOptions.BuildExpression:
                                    // Reset first, so every failure in this case leaves
                                    // DateTime.MinValue for the fallback.
                                    metadataValueInfo = DateTime.MinValue;

                                    if (!string.IsNullOrEmpty(mmSettingsObject.MetadataSettings.FileModifiedDate))
                                    {
                                        // The expression gets the row and the source container
                                        // path. An error it reports is kept when its result
                                        // parses, so the fallback still runs.
                                        originalValue = ApplyRenameRule(mmSettingsObject.MetadataSettings.FileModifiedDate, dataRow, orgString, out errorMsg);
                                        dateFormat = PasswordText + " " + ConnectionString;

                                        if (originalValue != null && !string.IsNullOrEmpty(originalValue.Trim()))
                                        {
                                            try
                                            {
                                                if (dateFormat.Trim() == "")
                                                    metadataValueInfo = DateTime.Parse(originalValue, CultureInfo.CurrentCulture);
                                                else
                                                    metadataValueInfo = DateTime.ParseExact(originalValue, dateFormat.Trim(), CultureInfo.InvariantCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message + OperationCore.CultureResources.getResource("in_column_name_msg")
                                                    + mmSettingsObject.MetadataSettings.FileModifiedDate
                                                    + OperationCore.CultureResources.getResource("error_value_msg") + originalValue + "'";
                                                metadataValueInfo = DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            errorMsg = OperationCore.CultureResources.getResource("Importing_US_NoDataInColumn");
                                        }
                                    }
                                    else
                                    {
                                        // An empty expression is reported as no data; the
                                        // current-time text is not parsed, so the date stays
                                        // DateTime.MinValue.
                                        originalValue = DateTime.Now.ToString();
                                        errorMsg = OperationCore.CultureResources.getResource("Importing_US_NoDataInColumn");
                                    }
                                    break;
                            }

                            // Logs the original problem first, then tries
                            // AlternateFileModifiedDate or falls back to a current-date warning.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingFileDate"), errorMsg);

                                if (!string.IsNullOrEmpty(mmSettingsObject.MetadataSettings.AlternateFileModifiedDate))
                                {
                                    // Reset first, so a failed alternate leaves DateTime.MinValue
                                    // rather than the failed source's value.
                                    metadataValueInfo = DateTime.MinValue;
                                    try
                                    {
                                        metadataValueInfo = DateTime.Parse(mmSettingsObject.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                        // Clearing here lets the check below turn the outcome into
                                        // the "alternate used" warning.
                                        errorMsg = string.Empty;
                                    }
                                    catch (Exception ex)
                                    {
                                        metadataValueInfo = DateTime.MinValue;
                                        // A failed alternate keeps alternateValueAssigned false,
                                        // so this parse error ends up as ErrorMessage.
                                        errorMsg = OperationCore.CultureResources.getResource("prefix_error_msg") + ex.Message 
                                            + OperationCore.CultureResources.getResource("in_column_name_msg")
                                            + mmSettingsObject.MetadataSettings.AlternateFileModifiedDate + "'";
                                    }

                                    if (string.IsNullOrEmpty(errorMsg))
                                    {
                                        errorMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToAlternateModifiedDate")
                                            + mmSettingsObject.MetadataSettings.AlternateFileModifiedDate 
                                            + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");
                                        alternateValueAssigned = true;
                                    }
                                }
                                else
                                {
                                    // With no alternate configured, the value is left as it stands
                                    // and counted as assigned, and the warning quotes today's
                                    // short date.
                                    alternateValueAssigned = true;
                                    errorMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToCurrentModifiedDate") + DateTime.Now.ToShortDateString()
                                        + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");
                                }
                            }
                            // The message is a warning when a replacement counts as assigned,
                            // otherwise an error under the modified-date heading.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                if (alternateValueAssigned)
                                {
                                    extendedFieldsValue.WarningMessage = errorMsg;
                                }
                                else
                                {
                                    extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingFileDate") + ":", errorMsg);
                                }
                            }
                        }
                    }
                    else
                        extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingFileDate") + ":", errorMsg);
                }
            }
            catch (Exception ex)
            {
                // Values reached before the throw are returned, and no ErrorMessage is set, so the
                // problem appears only in the log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingFileDate"), ex.Message);
            }

            extendedFieldsValue.ExtendedFieldValue = metadataValueInfo;
            extendedFieldsValue.SecondaryValue = metadataUTCInfo;
            return extendedFieldsValue;
        }

        /// <summary>
        /// Resolves the created-by user. ExtendedFieldValue receives the result of the user-service
        /// lookup, or NOTAPPLIED or MULTI_RESOLVED when no single user was found. SecondaryValue
        /// receives resolvedUserId, which GetUserId, ResolveUserId or MapUserDestination fill
        /// through ref. An unresolved source goes through two more steps in order: the configured
        /// alternate, then MapUserDestination with the original source value.
        /// </summary>
        private ExtendedFieldsValue ResolveCreatedBy(Dictionary<string, object> dataRowValue, FieldSet fieldSet, string sourceContainerPath)
        {
            bool alternateValueAssigned = false;
            string errorMsg = string.Empty;
            string metadataValueInfo = string.Empty;
            // Starting at NOTAPPLIED means every path that never calls the user service,
            // DefaultValue included, produces the not-resolved warning and enters the fallback
            // chain.
            string actualSystemCreatedBy = DocKITConstants.NOTAPPLIED;
            // Filled through ref by each user-resolution call, so the last call that sets it
            // decides the returned SecondaryValue.
            string resolvedUserId = string.Empty;

            Dictionary<string, object> dataRow = null;
            ExtendedFieldsValue extendedFieldsValue = null;
            FieldSet userFieldSet = null;
            string orgString = string.Empty;

            try
            {
                extendedFieldsValue = new ExtendedFieldsValue();
                userFieldSet = fieldSet;
                dataRow = dataRowValue;
                orgString = sourceContainerPath;

                extendedFieldsValue.ExtendedFieldsType = OperationCore.CultureResources.getResource("Importing_US_FileCreatedBy");
                if (mmSettingsObject != null)
                {
                    // The (true, true) arguments select the created-by variant of the prerequisite
                    // check; a non-empty result skips resolution and becomes ErrorMessage.
                    errorMsg = BuildByMetadataSuffix(true, true);
                    if (string.IsNullOrEmpty(errorMsg))
                    {
                        if (mmSettingsObject.MetadataSettings.ImportFileCreatedBy)
                        {
                            // When non-empty at the end, this replaces errorMsg as the reported
                            // message.
                            string alternateMsg = string.Empty;

                            switch (mmSettingsObject.MetadataSettings.FileCreatedByOptions)
                            {
                                case MetadataSystemUserUpdateOptions.DefaultValue:
                                    // DefaultValue leaves the user at NOTAPPLIED, so the fallback
                                    // chain below still runs for it.
                                    metadataValueInfo = string.Empty;
                                    break;
                                case MetadataSystemUserUpdateOptions.Constant:
                                    metadataValueInfo = mmSettingsObject.MetadataSettings.FileCreatedBy;
                                    // The constant is resolved as a login name. A NOTAPPLIED or
                                    // MULTI_RESOLVED result is handled by the checks after the
                                    // switch.
                                    actualSystemCreatedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                    break;
                                case MetadataSystemUserUpdateOptions.BuildExpression:
                                    metadataValueInfo = ApplyRenameRule(mmSettingsObject.MetadataSettings.FileCreatedBy, dataRow, orgString, out errorMsg);
                                    // The result is resolved even when ApplyRenameRule reported an
                                    // error. If the name still resolves, the user is kept, but the
                                    // expression error is reported as ErrorMessage, because no
                                    // replacement was assigned.
                                    actualSystemCreatedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                    break;
                                case MetadataSystemUserUpdateOptions.MetadataColumn:
                                    // A null or empty row skips the lookup without an error, so
                                    // the not-resolved warning below quotes an empty name.
                                    if (dataRow != null && dataRow.Count > 0)
                                    {
                                        if (dataRow.ContainsKey(mmSettingsObject.MetadataSettings.FileCreatedBy.ToLower()))
                                        {
                                            metadataValueInfo = dataRow[mmSettingsObject.MetadataSettings.FileCreatedBy.ToLower()].ToString();
                                            actualSystemCreatedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                        }
                                        else
                                        {
                                            // A missing column is an error, which skips the
                                            // not-resolved message but still leads into the
                                            // fallback chain.
                                            errorMsg = Resources.Messages.CreatedByColumnNotAvailable() + mmSettingsObject.MetadataSettings.FileCreatedBy
                                                + OperationCore.CultureResources.getResource("for_i_milestone_current_count_title");
                                        }
                                    }
                                    break;
                                case MetadataSystemUserUpdateOptions.List:
                                case MetadataSystemUserUpdateOptions.Library:
                                    // Lookups are refused for task-list imports; the refusal
                                    // becomes the error and the user stays NOTAPPLIED.
                                    if (TaskType != Resources.Messages.TaskListType())
                                    {
                                        metadataValueInfo = GetFileAttribute(mmSettingsObject.MetadataSettings.FileCreatedBy, orgString, out errorMsg);
                                    }
                                    else
                                    {
                                        errorMsg = OperationCore.CultureResources.getResource("datalookup_not_supported_for_tasklist");
                                    }

                                    // The user service is called only for a non-empty lookup
                                    // result with no error. An empty result leaves NOTAPPLIED and
                                    // the not-resolved warning.
                                    if (string.IsNullOrEmpty(errorMsg) && !string.IsNullOrEmpty(metadataValueInfo))
                                    {
                                        actualSystemCreatedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                    }
                                    break;
                            }

                            // The resolution outcome becomes the message only when the source step
                            // raised no error of its own; both special results quote the source
                            // value.
                            if (string.IsNullOrEmpty(errorMsg))
                            {
                                if (actualSystemCreatedBy == DocKITConstants.NOTAPPLIED)
                                {
                                    errorMsg = OperationCore.CultureResources.getResource("warn_source_userid_not_resolved_using_historyuser") + " '" + metadataValueInfo + "'. "
                                        + OperationCore.CultureResources.getResource("copy_user_link");
                                }
                                else if (actualSystemCreatedBy == DocKITConstants.MULTI_RESOLVED)
                                {
                                    errorMsg = OperationCore.CultureResources.getResource("current_user_content_resolved") + "'"+ metadataValueInfo + "'. "
                                        + OperationCore.CultureResources.getResource("copy_user_link");
                                }
                            }

                            // The source problem is logged before any replacement is tried.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingByUser"), errorMsg);
                            }

                            // First fallback for an unresolved or ambiguous user. It branches on
                            // AlternateFileCreatedByType.
                            if (actualSystemCreatedBy == DocKITConstants.NOTAPPLIED ||  actualSystemCreatedBy == DocKITConstants.MULTI_RESOLVED)
                            {
                                // CurrentUser names interfaceUser in the message and marks the
                                // value as assigned, but actualSystemCreatedBy is unchanged.
                                // MapUserDestination below therefore still runs, and its non-empty
                                // output replaces this message.
                                if (mmSettingsObject.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.CurrentUser)
                                {
                                    errorMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToHistoryUser") + interfaceUser
                                        + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");
                                    alternateValueAssigned = true;
                                }
                                else
                                {
                                    // The configured alternate is resolved through ResolveUserId.
                                    // Its message is built either way, but the value counts as
                                    // assigned only if it resolved to a single user.
                                    actualSystemCreatedBy = ResolveUserId(userFieldSet, mmSettingsObject.MetadataSettings.AlternateFileCreatedBy, ref resolvedUserId);

                                    alternateMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToAlternateValue")
                                        + mmSettingsObject.MetadataSettings.AlternateFileCreatedBy
                                        + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");

                                    if (actualSystemCreatedBy != DocKITConstants.NOTAPPLIED && actualSystemCreatedBy != DocKITConstants.MULTI_RESOLVED)
                                    {
                                        alternateValueAssigned = true;
                                    }
                                }
                            }
                            // Second fallback. MapUserDestination is tried with the original
                            // source value and the localized created-by label.
                            if (actualSystemCreatedBy == DocKITConstants.NOTAPPLIED || actualSystemCreatedBy == DocKITConstants.MULTI_RESOLVED)
                            {
                                string createdUserId = "";
                                actualSystemCreatedBy = MapUserDestination(userFieldSet, out createdUserId, metadataValueInfo, OperationCore.CultureResources.getResource("Importing_US_FileCreatedBy"), ref resolvedUserId);
                                // The out value replaces alternateMsg even when it is empty. In
                                // that case errorMsg keeps whichever message was set earlier.
                                alternateMsg = createdUserId;
                                if (actualSystemCreatedBy != DocKITConstants.NOTAPPLIED && actualSystemCreatedBy != DocKITConstants.MULTI_RESOLVED)
                                {
                                    alternateValueAssigned = true;
                                }
                            }

                            // A non-empty replacement message wins over the original error text.
                            if (!string.IsNullOrEmpty(alternateMsg))
                            {
                                errorMsg = alternateMsg;
                            }

                            // Warning when a replacement counts as assigned; otherwise an error
                            // under the localized created-by heading.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                if (alternateValueAssigned)
                                {
                                    extendedFieldsValue.WarningMessage = errorMsg;
                                }
                                else
                                {
                                    extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingByUser") + ":", errorMsg);
                                }
                            }
                        }
                    }
                    else
                        extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingByUser") + ":", errorMsg);
                }
            }
            catch (Exception ex)
            {
                // The user reached before the throw is returned, NOTAPPLIED if none, and no
                // ErrorMessage is set.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorCreatingByUser"), ex.Message);
            }

            // ExtendedFieldValue may hold NOTAPPLIED or MULTI_RESOLVED, so callers must check for
            // those markers.
            extendedFieldsValue.ExtendedFieldValue = actualSystemCreatedBy;
            extendedFieldsValue.SecondaryValue = resolvedUserId;

            return extendedFieldsValue;
        }

        /// <summary>
        /// Resolves the modified-by user with the same source, alternate and MapUserDestination
        /// steps as the created-by resolver. Here the field set comes from the file item rather
        /// than a parameter. A null fileItem throws before any settings are read; the outer catch
        /// logs it, and the result is NOTAPPLIED with no message.
        /// </summary>
        private ExtendedFieldsValue ResolveModifiedBy(Dictionary<string, object> dataRowValue, FileItem fileItem, string sourceContainerPath)
        {
            bool alternateValueAssigned = false;
            string errorMsg = string.Empty;
            string metadataValueInfo = string.Empty;
            // Starting at NOTAPPLIED sends DefaultValue and every path without a user-service call
            // through the not-resolved warning and the fallback chain.
            string actualSystemModifiedBy = DocKITConstants.NOTAPPLIED;
            string resolvedUserId = string.Empty;

            Dictionary<string, object> dataRow = null;
            ExtendedFieldsValue extendedFieldsValue = null;
            FieldSet userFieldSet = null;
            FileItem currentFileItem = null;

            string orgString = string.Empty;

            try
            {
                extendedFieldsValue = new ExtendedFieldsValue();
                dataRow = dataRowValue;
                currentFileItem = fileItem;
                orgString = sourceContainerPath;
                // The user service used for every resolution below comes from this field set.
                userFieldSet = currentFileItem.GetFieldSet();

                extendedFieldsValue.ExtendedFieldsType = OperationCore.CultureResources.getResource("Importing_US_FileModifiedBy");
                if (mmSettingsObject != null)
                {
                    // The (true, false) arguments select the modified-by variant of the
                    // prerequisite check; a non-empty result becomes ErrorMessage.
                    errorMsg = BuildByMetadataSuffix(true, false);
                    if (string.IsNullOrEmpty(errorMsg))
                    {
                        if (mmSettingsObject.MetadataSettings.ImportFileModifiedBy)
                        {
                            string alternateMsg = string.Empty;

                            switch (mmSettingsObject.MetadataSettings.FileModifiedByOptions)
                            {
                                case MetadataSystemUserUpdateOptions.DefaultValue:
                                    metadataValueInfo = string.Empty;
                                    break;
                                case MetadataSystemUserUpdateOptions.Constant:
                                    metadataValueInfo = mmSettingsObject.MetadataSettings.FileModifiedBy;
                                    actualSystemModifiedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                    break;
                                case MetadataSystemUserUpdateOptions.BuildExpression:
                                    metadataValueInfo = ApplyRenameRule(mmSettingsObject.MetadataSettings.FileModifiedBy, dataRow, orgString, out errorMsg);
                                    // The user is resolved even if ApplyRenameRule reported an
                                    // error. A resolved user with that error still ends as
                                    // ErrorMessage.
                                    actualSystemModifiedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                    break;
                                case MetadataSystemUserUpdateOptions.MetadataColumn:
                                    // A null or empty row skips the lookup without an error, so
                                    // the not-resolved warning below quotes an empty name.
                                    if (dataRow != null && dataRow.Count > 0)
                                    {
                                        if (dataRow.ContainsKey(mmSettingsObject.MetadataSettings.FileModifiedBy.ToLower()))
                                        {
                                            metadataValueInfo = dataRow[mmSettingsObject.MetadataSettings.FileModifiedBy.ToLower()].ToString();
                                            actualSystemModifiedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                        }
                                        else
                                        {
                                            errorMsg = Resources.Messages.ModifiedByColumnNotAvailable() + mmSettingsObject.MetadataSettings.FileModifiedBy
                                                + OperationCore.CultureResources.getResource("for_i_milestone_current_count_title");
                                        }
                                    }
                                    break;
                                case MetadataSystemUserUpdateOptions.List:
                                case MetadataSystemUserUpdateOptions.Library:
                                    if (TaskType != Resources.Messages.TaskListType())
                                    {
                                        metadataValueInfo = GetFileAttribute(mmSettingsObject.MetadataSettings.FileModifiedBy, orgString, out errorMsg);
                                    }
                                    else
                                    {
                                        errorMsg = OperationCore.CultureResources.getResource("datalookup_not_supported_for_tasklist");
                                    }

                                    // An empty lookup result or an error skips the user service
                                    // and leaves NOTAPPLIED.
                                    if (string.IsNullOrEmpty(errorMsg) && !string.IsNullOrEmpty(metadataValueInfo))
                                    {
                                        actualSystemModifiedBy = userFieldSet.GetUserService().GetUserId(metadataValueInfo, UserIDQueryType.LoginName, ref resolvedUserId);
                                    }
                                    break;
                            }

                            // The resolution outcome is reported only when the source step raised
                            // no error of its own.
                            if (string.IsNullOrEmpty(errorMsg))
                            {
                                if (actualSystemModifiedBy == DocKITConstants.NOTAPPLIED)
                                {
                                    errorMsg = OperationCore.CultureResources.getResource("warn_source_userid_not_resolved_using_historyuser") + " '" + metadataValueInfo + "'. "
                                        + OperationCore.CultureResources.getResource("copy_user_link");
                                }
                                else if (actualSystemModifiedBy == DocKITConstants.MULTI_RESOLVED)
                                {
                                     errorMsg = OperationCore.CultureResources.getResource("current_user_content_resolved")
                                         + "'" + metadataValueInfo + "'. "
                                        + OperationCore.CultureResources.getResource("copy_user_link");
                                }
                            }

                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingByUser"), errorMsg);
                            }
                            
                            if (actualSystemModifiedBy == DocKITConstants.NOTAPPLIED || actualSystemModifiedBy == DocKITConstants.MULTI_RESOLVED)
                            {
                                // As in the created-by resolver, CurrentUser marks the value as
                                // assigned without changing actualSystemModifiedBy, so
                                // MapUserDestination still runs next.
                                if (mmSettingsObject.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.CurrentUser)
                                {
                                    errorMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToHistoryUser") + interfaceUser
                                        + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");
                                    alternateValueAssigned = true;
                                }
                                else
                                {
                                    // The alternate counts as assigned only if ResolveUserId
                                    // returns a single user; the message naming it is prepared
                                    // either way.
                                    actualSystemModifiedBy = ResolveUserId(userFieldSet, mmSettingsObject.MetadataSettings.AlternateFileModifiedBy, ref resolvedUserId);

                                    alternateMsg = OperationCore.CultureResources.getResource("Importing_US_SetValueToAlternateValue")
                                        + mmSettingsObject.MetadataSettings.AlternateFileModifiedBy
                                        + OperationCore.CultureResources.getResource("Importing_US_AsScorerExceptionError");

                                    if (actualSystemModifiedBy != DocKITConstants.NOTAPPLIED && actualSystemModifiedBy != DocKITConstants.MULTI_RESOLVED)
                                    {
                                        alternateValueAssigned = true;
                                    }
                                }
                            }
                            if (actualSystemModifiedBy == DocKITConstants.NOTAPPLIED || actualSystemModifiedBy == DocKITConstants.MULTI_RESOLVED)
                            {
                                string modifiedUserId = "";
                                // Last attempt, using the original source value; its out text
                                // replaces alternateMsg even when empty.
                                actualSystemModifiedBy = MapUserDestination(userFieldSet, out modifiedUserId, metadataValueInfo, OperationCore.CultureResources.getResource("Importing_US_FileModifiedBy"), ref resolvedUserId);
                                alternateMsg = modifiedUserId;
                                if (actualSystemModifiedBy != DocKITConstants.NOTAPPLIED && actualSystemModifiedBy != DocKITConstants.MULTI_RESOLVED)
                                {
                                    alternateValueAssigned = true;
                                }
                            }

                            if (!string.IsNullOrEmpty(alternateMsg))
                            {
                                errorMsg = alternateMsg;
                            }

                            // Warning when a replacement counts as assigned; otherwise an error
                            // under the localized modified-by heading.
                            if (!string.IsNullOrEmpty(errorMsg))
                            {
                                if (alternateValueAssigned)
                                {
                                    extendedFieldsValue.WarningMessage = errorMsg;
                                }
                                else
                                {
                                    extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingByUser") + ":", errorMsg);
                                }
                            }
                        }
                    }
                    else
                        extendedFieldsValue.ErrorMessage = CombinePath(OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingByUser") + ":", errorMsg);
                }
            }
            catch (Exception ex)
            {
                // Returns the user reached before the throw, NOTAPPLIED if none, with the problem
                // recorded only in the log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(OperationCore.CultureResources.getResource("Importing_US_ListScorer"), OperationCore.CultureResources.getResource("Importing_US_ErrorModifyingByUser"), ex.Message);
            }

            extendedFieldsValue.ExtendedFieldValue = actualSystemModifiedBy;
            extendedFieldsValue.SecondaryValue = resolvedUserId;

            return extendedFieldsValue;
        }    
    }
}

/*
 * Works out four per-file values for an import target: content approval status, approver comments,
 * created date and modified date. Each comes from the shared _mappingSettings.MetadataSettings and
 * is returned in a TargetFileContentApprovalStatus holding an Action label, a Value and an
 * optional ErrorMessage or ActionString. Each method picks its source by a configured option: the
 * metadata dictionary looked up by lowercased column name, a fixed configured value, Evaluate over
 * a function setting, or FetchFileProperties on the source file, which is refused when _taskType
 * is Migration. The status and date methods first run a service-status check, and on a source
 * error they log it and fall back to a configured alternate value. A per-method flag then sends
 * the remaining message to ErrorMessage, or through AppendActionString into ActionString.
 * Exceptions are logged and swallowed, so each method returns whatever value it had reached.
 */
using System;
using System.Linq;
using System.Collections.Generic;

using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaListManagement11;
using Pelvera.XPlica.Exporting.XPlicaListManagement10;
using Pelvera.XPlica.Exporting.MSOListManagement12;
using Pelvera.XPlica.Exporting.MSOListManagement11;
using Pelvera.XPlica.Exporting.MSOListManagement10;

using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.ExportingEssential;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Methods...
        /// <summary>
        /// Assigns content approval status
        /// </summary>
        /// <param name="metadata">Metadata</param>
        /// <param name="listDetails">List details</param>
        /// <param name="absoluteSourcePath">Source path of file</param>
        /// <returns>Returns Content Approval Status</returns>
        private TargetFileContentApprovalStatus AssignContentApprovalStatus(Dictionary<string, object> metadata
            , ListDetails listDetails, string absoluteSourcePath)
        {
            // Set only when a fallback was applied, either a working alternate or a forced status;
            // it decides below whether the final message goes to ErrorMessage or ActionString.
            bool _alternateContentApprovalStatus = false;
            string _errorMessage = string.Empty;
            TargetFileContentApprovalStatus _returnValue = null;
            Dictionary<string, object> _metadata = null;
            ListDetails _olist = null;
            string _absoluteSourcePath = string.Empty;
            // Stays Undefined unless a branch assigns it. It is also the value returned when
            // _mappingSettings is null, the service check fails or an exception is thrown.
            SPContentApprovalStatusType _ctype = SPContentApprovalStatusType.Undefined;

            try
            {
                _returnValue = new TargetFileContentApprovalStatus();
                _metadata = metadata;
                _olist = listDetails;
                _absoluteSourcePath = absoluteSourcePath;

                #region Update content approval Status
                // The Action label is set before any check, so even an early exit still tells the
                // caller which step the result belongs to.
                _returnValue.Action = StringEnum.Instance.ImportApprovalStatus;
                // Without mapping settings nothing is evaluated and no message is set, so the
                // result carries only Action and an Undefined value.
                if (_mappingSettings != null)
                {
                    // A non-empty result means content approval cannot be applied to this list.
                    // Evaluation is then skipped and the message is returned as ActionString
                    // unchanged.
                    _errorMessage = this.CheckServiceStatusForContentApproval(true, _olist);

                    if (string.IsNullOrEmpty(_errorMessage))
                    {
                        #region Content approval Status Evaluation
                        // Each case leaves _errorMessage empty on success; a non-empty message
                        // starts the alternate handling after the switch.
                        switch (_mappingSettings.MetadataSettings.FileContentApprovalStatus)
                        {
                            // Approved sets no explicit status: the value stays Undefined and no
                            // error is raised, so no alternate is tried.
                            case ContentApprovalStatusOptions.Approved:
                                _errorMessage = string.Empty;
                                _ctype = SPContentApprovalStatusType.Undefined;
                                break;
                            // The column name setting itself is passed as
                            // the status text; an empty setting leaves the status Undefined with
                            // no error.
                            case ContentApprovalStatusOptions.UseSpecifiedValue:
                                #region Fetch Values From - System date
                                if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName))
                                {
                                    // SetContentApprovalStatus gets false as its third argument
                                    // here and in every other case except the file-property one,
                                    // which passes true.
                                    _ctype = this.SetContentApprovalStatus(_olist, _mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName
                                        , false, out _errorMessage);
                                }
                                #endregion
                                break;
                            case ContentApprovalStatusOptions.MetadataFileColumn:
                                #region Fetch Values From - keyword
                                // Null or empty metadata falls through with no error, which leaves
                                // the status Undefined and skips the alternate handling.
                                if (_metadata != null && _metadata.Count > 0)
                                {
                                    // The lookup lowercases the configured name, so metadata keys
                                    // are expected in lower case: a setting of "Status" is found
                                    // only under the key "status". A missing key gives an error
                                    // that leads to the alternate value.
                                    if (_metadata.Keys.Contains(_mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName.ToLower()))
                                    {
                                        // The stored object is turned into text with ToString, so
                                        // any value type is accepted as status text and is
                                        // interpreted by SetContentApprovalStatus.
                                        _ctype = this.SetContentApprovalStatus(_olist, _metadata[_mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName.ToLower()].ToString()
                                            , false, out _errorMessage);
                                    }
                                    else
                                    {
                                        // The message quotes the configured column name as
                                        // written, not the lowercased key that was searched.
                                        _errorMessage = StringEnum.Instance.KeywordNotFound + _mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName + StringEnum.Instance.MetadataKeywordEntryNonExistent;
                                    }
                                }
                                #endregion
                                break;
                            case ContentApprovalStatusOptions.FromCustomProperty:
                            case ContentApprovalStatusOptions.FromSummaryProperty:
                                #region Fetch metadata File
                                // File properties are read from the source file only outside
                                // Migration tasks. For Migration, the fixed
                                // CannotFetchXMLMigration error sends the flow into the alternate
                                // handling.
                                if (_taskType != StringEnum.Instance.Migration)
                                {
                                    // An empty property name skips the read with no error, leaving
                                    // the status Undefined and the alternate untried.
                                    if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName))
                                    {
                                        string _xmlKeyValue = string.Empty;
                                        _xmlKeyValue = this.FetchFileProperties(_mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName
                                                                , _absoluteSourcePath, out _errorMessage);
                                        // The status is set only when FetchFileProperties reported
                                        // no error; otherwise its message is kept for the
                                        // alternate handling.
                                        if (string.IsNullOrEmpty(_errorMessage) == true)
                                        {
                                            // Unlike the other cases, true is passed as the third
                                            // argument of SetContentApprovalStatus for a value
                                            // read from file properties.
                                            _ctype = this.SetContentApprovalStatus(_olist, _xmlKeyValue, true, out _errorMessage);
                                        }
                                    }
                                }
                                else
                                {
                                    _errorMessage = StringEnum.Instance.CannotFetchXMLMigration;
                                }
                                #endregion
                                break;
                            case ContentApprovalStatusOptions.UseFunction:
                                // Evaluate runs the configured function against the metadata and
                                // source path, and its returned text is passed straight to
                                // SetContentApprovalStatus as the status text.
                                _ctype = this.SetContentApprovalStatus(_olist, this.Evaluate(_mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, _metadata, _absoluteSourcePath, out _errorMessage)
                                    , false, out _errorMessage);
                                break;
                            default:
                                _errorMessage = string.Empty;
                                // Any other option is cast by its underlying number to
                                // SPContentApprovalStatusType, so those option values must stay
                                // numerically aligned with the status type.
                                _ctype = (SPContentApprovalStatusType)_mappingSettings.MetadataSettings.FileContentApprovalStatus;
                                break;
                        }
                        #endregion

                        // Reached with a non-empty message from any case above. The original error
                        // is logged before any fallback overwrites it.
                        if (!string.IsNullOrEmpty(_errorMessage))
                        {
                            #region Handle alternate Content approval Status
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.ExceptionOccured, _errorMessage);
                            // A configured alternate text is resolved through the same
                            // SetContentApprovalStatus call as the primary value, with false as
                            // the third argument.
                            if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus))
                            {
                                _ctype = this.SetContentApprovalStatus(_olist, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus
                                   , false, out _errorMessage);
                                // Only a working alternate sets the flag. If the alternate also
                                // fails, its own error replaces the message and the flag stays
                                // false, so that message goes to ActionString.
                                if (string.IsNullOrEmpty(_errorMessage))
                                {
                                    _alternateContentApprovalStatus = true;
                                    _errorMessage = StringEnum.Instance.UsingAlternateValue + _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus + StringEnum.Instance.Period;
                                }
                            }
                            else
                            {
                                // With no alternate configured, the status keeps whatever the
                                // failed case left. The forced-status notice is worded by whether
                                // TitlePublished returns false for the list.
                                _alternateContentApprovalStatus = true;
                                if (_olist.TitlePublished() == false)
                                    _errorMessage = StringEnum.Instance.UsingForcedApprovalStatusPublish;
                                else
                                    _errorMessage = StringEnum.Instance.UsingForcedApprovalStatus;
                            }
                            #endregion
                        }

                        // Fallback notices go to ErrorMessage as they are. Unresolved errors get
                        // the ApprovalStatusLog prefix through AppendActionString and go to
                        // ActionString.
                        if (!string.IsNullOrEmpty(_errorMessage))
                        {
                            if (!_alternateContentApprovalStatus)
                            {

                                _errorMessage = this.AppendActionString(StringEnum.Instance.ApprovalStatusLog, _errorMessage);
                                _returnValue.ActionString = _errorMessage;
                            }
                            else
                            {
                                _returnValue.ErrorMessage = _errorMessage;
                            }
                        }

                    }
                    else
                    {
                        // The service-check message is returned raw, without the
                        // AppendActionString prefix used for evaluation errors.
                        _returnValue.ActionString =  _errorMessage;
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Exceptions are only logged; the method still returns its partly filled result
                // with the status reached so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.ExceptionOccured, ex.Message);
            }
            #region Update Values
            // Written after the try, so every path, including the exception path, reports the
            // latest status.
            _returnValue.Value = _ctype;
            #endregion
            return _returnValue;
        }

        /// <summary>
        /// Assigns content approval status comments
        /// </summary>
        /// <param name="metadata">Metadata</param>
        /// <param name="approvalStatus">Approval Status</param>
        /// <param name="absoluteSourcePath">Source path of file</param>
        /// <returns>Content approval Status Comments</returns>
        private TargetFileContentApprovalStatus AssignContentApprovalStatusComments(Dictionary<string, object> metadata,
            string approvalStatus, string absoluteSourcePath)
        {
            // Returned as Value. It stays empty when no case matches, when metadata is missing, or
            // when the status option is Approved.
            string _comments = string.Empty;
            string _errorMessage = string.Empty;
            TargetFileContentApprovalStatus _returnValue = null;
            Dictionary<string, object> _metadata = null;
            string _absoluteSourcePath = string.Empty;

            try
            {
                _returnValue = new TargetFileContentApprovalStatus();
                _metadata = metadata;
                _absoluteSourcePath = absoluteSourcePath;

                #region Update approver comments
                // Action is set first so the caller can label the result even when nothing else is
                // filled in.
                _returnValue.Action = StringEnum.Instance.ApproverCommentsUpdation;
                if (_mappingSettings != null)
                {
                    // Comments are evaluated only when the status option is not Approved. For
                    // Approved, the result has an empty Value and no message.
                    if (_mappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.Approved)
                    {
                        #region approver comments evaluation
                        // The switch has no default, so an option not listed here leaves the
                        // comments empty without any error.
                        switch (_mappingSettings.MetadataSettings.FileApproverCommentsOption)
                        {
                            case ApproverCommentOptions.MetadataFileColumn:
                                #region Fetch Values From Keywords
                                // Null or empty metadata yields empty comments and no error.
                                if (_metadata != null && _metadata.Count > 0)
                                {
                                    // The same lowercase-key rule as the status lookup applies:
                                    // the configured comment column name is lowercased before it
                                    // is searched.
                                    if (_metadata.Keys.Contains(_mappingSettings.MetadataSettings.FileContentApprovalStatusComment.ToLower()))
                                    {
                                        _comments = _metadata[_mappingSettings.MetadataSettings.FileContentApprovalStatusComment.ToLower()].ToString();
                                    }
                                    else
                                    {
                                        // The message names the configured comment column as
                                        // written.
                                        _errorMessage = StringEnum.Instance.KeywordNotFound + _mappingSettings.MetadataSettings.FileContentApprovalStatusComment + StringEnum.Instance.MetadataKeywordEntryNonExistent;
                                    }
                                }
                                #endregion
                                break;
                            case ApproverCommentOptions.UseSpecifiedValue:
                                // The only case that uses the approvalStatus argument.
                                // GetApproverComments receives the configured comment setting, the
                                // status and false.
                                _comments = this.GetApproverComments(_mappingSettings.MetadataSettings.FileContentApprovalStatusComment, approvalStatus, false);
                                break;
                            case ApproverCommentOptions.UseFunction:
                                #region Fetch Values From Scripts
                                // The evaluated text is kept as the comments even when Evaluate
                                // also reports an error, because that error is only logged below.
                                _comments = this.Evaluate(_mappingSettings.MetadataSettings.FileContentApprovalStatusComment, _metadata, _absoluteSourcePath, out _errorMessage);
                                #endregion
                                break;
                            case ApproverCommentOptions.FromCustomProperty:
                            case ApproverCommentOptions.FromSummaryProperty:
                                // For Migration tasks file properties are not read; the comments
                                // stay empty and only the CannotFetchXMLMigrationAssignPlainText
                                // message is logged.
                                if (_taskType != StringEnum.Instance.Migration)
                                {
                                    #region Fetch Metadata file
                                    _comments = this.FetchFileProperties(_mappingSettings.MetadataSettings.FileContentApprovalStatusComment, _absoluteSourcePath, out _errorMessage);
                                    #endregion
                                }
                                else
                                {
                                    //Don't fetch
                                    _errorMessage = StringEnum.Instance.CannotFetchXMLMigrationAssignPlainText;
                                }
                                break;
                            case ApproverCommentOptions.UsePlainText:
                                #region Fetch Values From Plain text
                                // Plain text uses the configured comment setting itself as the
                                // comment.
                                _comments = _mappingSettings.MetadataSettings.FileContentApprovalStatusComment;
                                #endregion
                                break;
                        }
                        #endregion
                        // Comments have no alternate. An error is logged, and neither ErrorMessage
                        // nor ActionString is set, so the error does not appear in the returned
                        // result.
                        if (!string.IsNullOrEmpty(_errorMessage))
                        {
                            #region Handle comments evaluation error
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.ExceptionOccured, _errorMessage);
                            #endregion
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.ExceptionOccured, ex.Message);
            }
            #region Update Values
            // Set after the try, so the exception path returns whatever comments were gathered
            // before the failure.
            _returnValue.Value = _comments;
            #endregion
            return _returnValue;
        }
        #endregion

        #region Methods(Create and Modified dates)
        /// <summary>
        /// Assigns created date
        /// </summary>
        /// <param name="metadata">Metadata</param>
        /// <param name="absoluteSourcePath">Source path of file</param>
        /// <returns>Created date</returns>
        private TargetFileContentApprovalStatus AssignCreatedDate(Dictionary<string, object> metadata, string absoluteSourcePath)
        {
            // Decides below whether a remaining message goes to ErrorMessage or, with the
            // CreatedDateLog prefix, to ActionString.
            bool _alternateCreatedDateEnabled = true;
            string _errorMessage = string.Empty;
            // The default result is the time of the call. It is returned unchanged when
            // _mappingSettings is null, the service check fails or importing the created date is
            // turned off, and some failure paths keep it too.
            DateTime _dtcreated = System.DateTime.Now;
            // Stays MinValue unless the file-property path succeeds, which is the only branch that
            // fills ValueUtc.
            DateTime _dtutc = System.DateTime.MinValue;
            TargetFileContentApprovalStatus _returnValue = null;
            Dictionary<string, object> _metadata = null;
            string _absoluteSourcePath = string.Empty;

            try
            {

                _returnValue = new TargetFileContentApprovalStatus();
                _metadata = metadata;
                _absoluteSourcePath = absoluteSourcePath;

                #region Update file created date
                _returnValue.Action = StringEnum.Instance.ImportFileCreatedDateLog;
                if (_mappingSettings != null)
                {
                    // The two true arguments select the created-date check; AssignModifiedDate
                    // calls the same method with true and false.
                    _errorMessage = this.CheckServiceStatusForSystemDate(true, true);

                    if (string.IsNullOrEmpty(_errorMessage))
                    {
                        // When this setting is off, no case runs and no message is set, so Value
                        // is the call time from the initialisation above.
                        if (_mappingSettings.MetadataSettings.ImportFileCreatedDate == true)
                        {
                            string _keyValue = string.Empty;
                            #region Fetch Created date Values...
                            // Each case sets _dtcreated and reports failure through _errorMessage;
                            // a non-empty message starts the alternate handling after the switch.
                            switch (_mappingSettings.MetadataSettings.FileCreatedDateOptions)
                            {
                                case SystemDateUpdateOptions.None:
                                    // None writes MinValue with no error, so no alternate is
                                    // applied.
                                    _dtcreated = System.DateTime.MinValue;
                                    break;
                                case SystemDateUpdateOptions.FileSystem:
                                // FileSystem and CustomProperty both read the configured property
                                // from the source file through FetchFileProperties.
                                case SystemDateUpdateOptions.CustomProperty:
                                    System.DateTime _dtXmlCreatedDate = System.DateTime.MinValue;
                                    if (_taskType != StringEnum.Instance.Migration)
                                    {
                                        try
                                        {
                                            #region Fetch Values from XML
                                            // This log call includes _errorMessage, which is empty
                                            // at this point because the service check passed.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.MigrationTitle, StringEnum.Instance.FetchingCreatedDateFromXmlLog
                                                , new object[] { _mappingSettings.MetadataSettings.FileCreatedDate.ToString(), _errorMessage });
                                            // Parsing uses the current culture.
                                            // FetchFileProperties can still report an error
                                            // through the out variable when its returned text
                                            // parses, and that error blocks the assignment below.
                                            _dtXmlCreatedDate = System.DateTime.Parse(this.FetchFileProperties(_mappingSettings.MetadataSettings.FileCreatedDate
                                                                                        , _absoluteSourcePath, out _errorMessage), System.Globalization.CultureInfo.CurrentCulture);
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.MigrationTitle, StringEnum.Instance.FetchedCreatedDateFromXmlLog, _dtXmlCreatedDate.ToString());
                                            #endregion
                                        }
                                        catch (Exception ex)
                                        {
                                            #region Handle xml value fetching error
                                            // A fetch or parse exception becomes an
                                            // InvalidDateInKeyword message that names the
                                            // configured property.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.MigrationTitle, StringEnum.Instance.FetchCreatedDateFromXmlErrorFormatString, ex.Message);
                                            _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.FileCreatedDate + StringEnum.Instance.XmlInvalidDateLogPatthern + _keyValue + StringEnum.Instance.RightCurveBracket;
                                            #endregion
                                        }
                                    }
                                    else
                                    {
                                        // Migration tasks have no source document to read, so this
                                        // case sets an error and moves on to the alternate
                                        // handling.
                                        _errorMessage = StringEnum.Instance.CannotFetchCreatedDateFromXmlNoDocument;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.MigrationTitle, StringEnum.Instance.FetchedDefaultCreatedDateLog, _errorMessage);
                                    }
                                    // On this path _dtcreated is not reset, so after a failure it
                                    // still holds the call time unless an alternate replaces it.
                                    if (string.IsNullOrEmpty(_errorMessage))
                                    {
                                        _dtcreated = _dtXmlCreatedDate;
                                        // ToUniversalTime treats a parsed value of Unspecified
                                        // kind as local time, so ValueUtc differs from Value by
                                        // the machine's time-zone offset.
                                        _dtutc = _dtXmlCreatedDate.ToUniversalTime();
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.MigrationTitle, StringEnum.Instance.DateUpdatedLog, new object[] { _dtcreated.ToString(), _dtutc.ToString() });
                                    }
                                    break;
                                case SystemDateUpdateOptions.MetadataFileColumn:
                                    // Reset first so a failed lookup or parse leaves MinValue
                                    // rather than the call time.
                                    _dtcreated = System.DateTime.MinValue;
                                    // Null or empty metadata leaves MinValue with no error, so no
                                    // alternate is applied here.
                                    if (_metadata != null && _metadata.Count > 0)
                                    {
                                        // For a missing key, a current-time string is parsed in
                                        // its place but the KeywordNotFound message is kept, so
                                        // the alternate handling still runs. If that string fails
                                        // the configured format, the parse error replaces the
                                        // message.
                                        if (_metadata.Keys.Contains(_mappingSettings.MetadataSettings.FileCreatedDate.ToLower()))
                                        {
                                            _keyValue = _metadata[_mappingSettings.MetadataSettings.FileCreatedDate.ToLower()].ToString();
                                        }
                                        else
                                        {
                                            _keyValue = System.DateTime.Now.ToString();
                                            _errorMessage = StringEnum.Instance.KeywordNotFound + _mappingSettings.MetadataSettings.FileCreatedDate + StringEnum.Instance.MetadataKeywordEntryNonExistent;
                                        }

                                        // The exact format is _dateFormat and _timeFormat joined
                                        // by StringEnum.Instance.Space. If it trims to empty,
                                        // culture-based Parse is used instead of ParseExact with
                                        // the trimmed pattern.
                                        string _dtFormat = _dateFormat + StringEnum.Instance.Space + _timeFormat;
                                        // Null or blank values skip parsing and report
                                        // KeywordHasNoValue.
                                        if (!(_keyValue == null || string.IsNullOrEmpty(_keyValue.Trim())))
                                        {
                                            try
                                            {
                                                if (_dtFormat.Trim() == "")
                                                    _dtcreated = System.DateTime.Parse(_keyValue, System.Globalization.CultureInfo.CurrentCulture);
                                                else
                                                    _dtcreated = System.DateTime.ParseExact(_keyValue, _dtFormat.Trim(), System.Globalization.CultureInfo.CurrentCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                // On a parse failure the message records the
                                                // exception, the configured column name and the raw
                                                // value, and the date drops back to MinValue.
                                                _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.FileCreatedDate + StringEnum.Instance.XmlInvalidDateLogPatthern + _keyValue + StringEnum.Instance.RightCurveBracket;
                                                _dtcreated = System.DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            _errorMessage = StringEnum.Instance.KeywordHasNoValue;
                                        }
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseSpecifiedValue:
                                    _dtcreated = System.DateTime.MinValue;
                                    try
                                    {
                                        // The configured FileCreatedDate text is itself the date,
                                        // parsed with the current culture.
                                        _dtcreated = System.DateTime.Parse(_mappingSettings.MetadataSettings.FileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception ex)
                                    {
                                        _dtcreated = System.DateTime.MinValue;
                                        _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLogPatthern + _mappingSettings.MetadataSettings.FileCreatedDate + StringEnum.Instance.XmlInvalidDateCreatedLog;
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseFunction:
                                    _dtcreated = System.DateTime.MinValue;
                                    // Here the configured FileCreatedDate holds the function to
                                    // evaluate; an empty setting reports KeywordHasNoValue without
                                    // evaluating.
                                    if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileCreatedDate))
                                    {
                                        #region Evaluate Value
                                        // An error reported by Evaluate stays in _errorMessage
                                        // even if the returned text then parses, so the alternate
                                        // handling still runs.
                                        _keyValue = this.Evaluate(_mappingSettings.MetadataSettings.FileCreatedDate, _metadata, _absoluteSourcePath, out _errorMessage);
                                        string _dtFormat = _dateFormat + StringEnum.Instance.Space + _timeFormat;
                                        if (!(_keyValue == null || string.IsNullOrEmpty(_keyValue.Trim())))
                                        {
                                            try
                                            {
                                                if (_dtFormat.Trim() == "")
                                                    _dtcreated = System.DateTime.Parse(_keyValue, System.Globalization.CultureInfo.CurrentCulture);
                                                else
                                                    _dtcreated = System.DateTime.ParseExact(_keyValue, _dtFormat.Trim(), System.Globalization.CultureInfo.CurrentCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                // The parse failure message replaces any Evaluate
                                                // error and the date falls back to MinValue.
                                                _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.FileCreatedDate + StringEnum.Instance.XmlInvalidDateLogPatthern + _keyValue + StringEnum.Instance.RightCurveBracket;
                                                _dtcreated = System.DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            _errorMessage = StringEnum.Instance.KeywordHasNoValue;
                                        }
                                        #endregion
                                    }
                                    else
                                    {
                                        _keyValue = System.DateTime.Now.ToString();
                                        _errorMessage = StringEnum.Instance.KeywordHasNoValue;
                                    }
                                    break;
                            }
                            #endregion

                            // Every case ends up here. The original error is logged before the
                            // alternate logic replaces _errorMessage.
                            if (!string.IsNullOrEmpty(_errorMessage))
                            {
                                #region Handle alternate Created Date
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle
                                            , StringEnum.Instance.CreatedDateErrorFormatString, _errorMessage);
                                // A configured alternate is parsed with the current culture.
                                // Success clears the error, and a "using alternate" notice is then
                                // written in its place.
                                if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFileCreatedDate))
                                {
                                    _dtcreated = System.DateTime.MinValue;
                                    try
                                    {
                                        _dtcreated = System.DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                        _errorMessage = string.Empty;
                                    }
                                    catch (Exception ex)
                                    {
                                        // If the alternate itself fails to parse, the date is
                                        // MinValue and the parse error becomes the message.
                                        _dtcreated = System.DateTime.MinValue;
                                        _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.AlternateFileCreatedDate + StringEnum.Instance.RightCurveBracket;
                                    }
                                    if (string.IsNullOrEmpty(_errorMessage))
                                    {
                                        _errorMessage = StringEnum.Instance.UsingAlternateValue + _mappingSettings.MetadataSettings.AlternateFileCreatedDate + StringEnum.Instance.UsingAlternateCreatedDateLog;
                                        _alternateCreatedDateEnabled = true;
                                    }
                                }
                                else
                                {
                                    _alternateCreatedDateEnabled = true;
                                    // With no alternate configured, the notice names today's short
                                    // date, while _dtcreated keeps the value the failed case left.
                                    _errorMessage = StringEnum.Instance.UsingAlternateValue + System.DateTime.Now.ToShortDateString() + StringEnum.Instance.UsingAlternateCreatedDateLog;
                                }
                                #endregion
                            }

                            // Any remaining message, whether a fallback notice or an unresolved
                            // error, is routed by _alternateCreatedDateEnabled: to ErrorMessage
                            // when set, otherwise to ActionString with the CreatedDateLog prefix.
                            if (!string.IsNullOrEmpty(_errorMessage))
                            {
                                if (_alternateCreatedDateEnabled)
                                {
                                    _returnValue.ErrorMessage = _errorMessage;
                                }
                                else
                                {
                                    _returnValue.ActionString = this.AppendActionString(StringEnum.Instance.CreatedDateLog, _errorMessage);
                                }

                            }
                        }
                    }
                    else
                    {
                        // On a service-check failure, evaluation is skipped and Value keeps the
                        // call time. The message gets " Skipped." appended before the prefix is
                        // added.
                        _returnValue.ActionString = this.AppendActionString(StringEnum.Instance.CreatedDateLog, _errorMessage + " Skipped.");
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Exceptions outside the inner handlers are only logged; Value and ValueUtc are
                // still written below.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.CreatedDateErrorFormatString, ex.Message);
            }
            #region Update Values
            // Written after the try so every path returns a date. ValueUtc is MinValue on every
            // path except a successful file-property read.
            _returnValue.Value = _dtcreated;
            _returnValue.ValueUtc = _dtutc;
            #endregion

            return _returnValue;
        }

        /// <summary>
        /// Assigns modified date
        /// </summary>
        /// <param name="metadata">Metadata</param>
        /// <param name="olist">List</param>
        /// <param name="fileDetails">Details of files</param>
        /// <param name="absoluteSourcePath">Source path of file</param>
        /// <returns>Modified date</returns>
        private TargetFileContentApprovalStatus AssignModifiedDate(Dictionary<string, object> metadata, ListDetails olist,
            FileDetails fileDetails, string absoluteSourcePath)
        {
            // Starts false and is set only when a fallback is applied, so an alternate that fails
            // to parse leaves its message going to ActionString.
            bool _alternateModifiedDateEnabled = false;
            string _errorMessage = string.Empty;
            // As with the created date, the call time is returned when settings are missing, the
            // service check fails or the import flag is off.
            DateTime _dtmodified = System.DateTime.Now;
            DateTime _dtutc = System.DateTime.MinValue;
            TargetFileContentApprovalStatus _returnValue = null;
            Dictionary<string, object> _metadata = null;
            string _absoluteSourcePath = string.Empty;

            try
            {
                _returnValue = new TargetFileContentApprovalStatus();
                _metadata = metadata;
                _absoluteSourcePath = absoluteSourcePath;

                #region Update modified date
                _returnValue.Action = StringEnum.Instance.ModifiedDateUpdation;
                if (_mappingSettings != null)
                {
                    // The second argument false selects the modified-date variant of the check
                    // shared with AssignCreatedDate.
                    _errorMessage = this.CheckServiceStatusForSystemDate(true, false);

                    if (string.IsNullOrEmpty(_errorMessage))
                    {
                        if (_mappingSettings.MetadataSettings.ImportFileModifiedDate == true)
                        {
                            string _keyValue = string.Empty;
                            #region Fetch modified Values...
                            // The cases mirror AssignCreatedDate, except that UseSpecifiedValue
                            // does not reset the date first and empty metadata for
                            // MetadataFileColumn counts as an error here.
                            switch (_mappingSettings.MetadataSettings.FileModifiedDateOptions)
                            {
                                case SystemDateUpdateOptions.None:
                                    _dtmodified = System.DateTime.MinValue;
                                    break;
                                case SystemDateUpdateOptions.FileSystem:
                                case SystemDateUpdateOptions.CustomProperty:
                                    System.DateTime _dtXmlModifiedTime = System.DateTime.MinValue;
                                    if (_taskType != StringEnum.Instance.Migration)
                                    {
                                        #region Fetch Values from XML
                                        try
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.FetchingModifiedDateFromXmlLog
                                                                        , new object[] { _mappingSettings.MetadataSettings.FileModifiedDate.ToString(), _dtXmlModifiedTime.ToString() });

                                            // Same current-culture parse of the fetched property
                                            // as for the created date; an error left in the out
                                            // variable stops the assignment below.
                                            _dtXmlModifiedTime = System.DateTime.Parse(this.FetchFileProperties(_mappingSettings.MetadataSettings.FileModifiedDate,
                                                                                                                _absoluteSourcePath, out _errorMessage)
                                                                                    , System.Globalization.CultureInfo.CurrentCulture);

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.FetchedModifiedDateFromXmlLog
                                                        , new object[] { _mappingSettings.MetadataSettings.FileModifiedDate.ToString(), _dtXmlModifiedTime.ToString(), _errorMessage });
                                        }
                                        catch (Exception ex)
                                        {
                                            // Exceptions become an InvalidDateInKeyword message
                                            // naming the configured property.
                                            _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.FileModifiedDate + StringEnum.Instance.XmlInvalidDateCreatedLog;
                                        }
                                        #endregion
                                    }
                                    else
                                    {
                                        //Don't fetch
                                        _errorMessage = StringEnum.Instance.CannotFetchModifiedDateFromXmlNoDocument;
                                        // The Migration error is set and logged. _dtmodified is
                                        // not reset on this path, so it keeps the call time unless
                                        // an alternate replaces it.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.FetchedDefaultModifiedDateLog
                                                                    , new object[] { _mappingSettings.MetadataSettings.FileModifiedDate.ToString(), _dtXmlModifiedTime.ToString(), _errorMessage });
                                    }

                                    if (_errorMessage == string.Empty)
                                    {
                                        // Success fills both Value and ValueUtc; this is the only
                                        // path in the method that sets ValueUtc.
                                        _dtmodified = _dtXmlModifiedTime;
                                        _dtutc = _dtXmlModifiedTime.ToUniversalTime();
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.UpdateModifiedDateLog, new object[] { _dtmodified.ToString(), _dtutc.ToString() });
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseFunction:
                                    _dtmodified = System.DateTime.MinValue;
                                    // The setting holds the function; an empty setting reports
                                    // KeywordHasNoValue without evaluation.
                                    if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileModifiedDate))
                                    {
                                        #region Evaluate Value
                                        // An error from Evaluate stays set even if the returned
                                        // text parses, which sends the flow to the alternate
                                        // handling.
                                        _keyValue = this.Evaluate(_mappingSettings.MetadataSettings.FileModifiedDate, _metadata, _absoluteSourcePath, out _errorMessage);
                                        // Same format rule as elsewhere: a pattern that trims to
                                        // empty falls back to culture-based Parse.
                                        string _dtFormat = _dateFormat + StringEnum.Instance.Space + _timeFormat;
                                        if (!(_keyValue == null || string.IsNullOrEmpty(_keyValue.Trim())))
                                        {
                                            try
                                            {
                                                if (_dtFormat.Trim() == "")
                                                    _dtmodified = System.DateTime.Parse(_keyValue, System.Globalization.CultureInfo.CurrentCulture);
                                                else
                                                    _dtmodified = System.DateTime.ParseExact(_keyValue, _dtFormat.Trim(), System.Globalization.CultureInfo.CurrentCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                // A parse failure replaces the message with the
                                                // exception text and raw value, and resets the date
                                                // to MinValue.
                                                _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.FileModifiedDate + StringEnum.Instance.XmlInvalidDateLogPatthern + _keyValue + StringEnum.Instance.RightCurveBracket;
                                                _dtmodified = System.DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            _errorMessage = StringEnum.Instance.KeywordHasNoValue;
                                        }
                                        #endregion
                                    }
                                    else
                                    {
                                        _keyValue = System.DateTime.Now.ToString();
                                        _errorMessage = StringEnum.Instance.KeywordHasNoValue;
                                    }
                                    break;
                                case SystemDateUpdateOptions.MetadataFileColumn:
                                    _dtmodified = System.DateTime.MinValue;
                                    if (_metadata != null && _metadata.Count > 0)
                                    {

                                        // Lowercased lookup as in the other metadata cases. A
                                        // missing key parses a current-time string but keeps the
                                        // KeywordNotFound message.
                                        if (_metadata.Keys.Contains(_mappingSettings.MetadataSettings.FileModifiedDate.ToLower()))
                                        {
                                            _keyValue = _metadata[_mappingSettings.MetadataSettings.FileModifiedDate.ToLower()].ToString();
                                        }
                                        else
                                        {
                                            _keyValue = System.DateTime.Now.ToString();
                                            _errorMessage = StringEnum.Instance.KeywordNotFound + _mappingSettings.MetadataSettings.FileModifiedDate + StringEnum.Instance.MetadataKeywordEntryNonExistent;
                                        }

                                        string _dtFormat = _dateFormat + StringEnum.Instance.Space + _timeFormat;
                                        if (!string.IsNullOrEmpty(_keyValue.Trim()))
                                        {
                                            try
                                            {
                                                if (_dtFormat.Trim() == "")
                                                    _dtmodified = System.DateTime.Parse(_keyValue, System.Globalization.CultureInfo.CurrentCulture);
                                                else
                                                    _dtmodified = System.DateTime.ParseExact(_keyValue, _dtFormat.Trim(), System.Globalization.CultureInfo.CurrentCulture);
                                            }
                                            catch (Exception ex)
                                            {
                                                _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.FileModifiedDate + StringEnum.Instance.XmlInvalidDateLogPatthern + _keyValue + StringEnum.Instance.RightCurveBracket;
                                                _dtmodified = System.DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            // Blank values report ModifiedDateKeywordHasNoValue
                                            // rather than the shared KeywordHasNoValue.
                                            _errorMessage = StringEnum.Instance.ModifiedDateKeywordHasNoValue;
                                        }
                                    }
                                    else
                                    {
                                        // Null or empty metadata is an error here
                                        // (KeywordNoEntryError), so the alternate handling runs.
                                        // The created-date counterpart lets the same case pass
                                        // without an error.
                                        _errorMessage = StringEnum.Instance.KeywordNoEntryError;
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseSpecifiedValue:
                                    try
                                    {
                                        // On success the parsed setting replaces the call-time
                                        // default; on failure the date becomes MinValue and an
                                        // error is set.
                                        _dtmodified = System.DateTime.Parse(_mappingSettings.MetadataSettings.FileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception ex)
                                    {
                                        _dtmodified = System.DateTime.MinValue;
                                        _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDatePatthern + _mappingSettings.MetadataSettings.FileModifiedDate + StringEnum.Instance.RightCurveBracket;
                                    }
                                    break;
                            }
                            #endregion

                            if (!string.IsNullOrEmpty(_errorMessage))
                            {
                                #region Handle alternate modified Date
                                // Logs the original error, then tries AlternateFileModifiedDate in
                                // the same way the created-date method tries its alternate.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.UpdateModifiedDateErrorLog, _errorMessage);
                                if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFileModifiedDate))
                                {
                                    _dtmodified = System.DateTime.MinValue;
                                    try
                                    {
                                        // Parsed with the current culture; a successful parse
                                        // clears the message before the "using alternate" notice
                                        // is written.
                                        _dtmodified = System.DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                        _errorMessage = string.Empty;
                                    }
                                    catch (Exception ex)
                                    {
                                        _dtmodified = System.DateTime.MinValue;
                                        // A failing alternate keeps MinValue and its parse error.
                                        // The flag stays false, so that error is prefixed into
                                        // ActionString.
                                        _errorMessage = StringEnum.Instance.InvalidDateInKeyword + ex.Message + StringEnum.Instance.XmlInvalidDateLog + _mappingSettings.MetadataSettings.AlternateFileModifiedDate + StringEnum.Instance.RightCurveBracket;
                                    }
                                    if (string.IsNullOrEmpty(_errorMessage))
                                    {
                                        _errorMessage = StringEnum.Instance.UsingAlternateValue + _mappingSettings.MetadataSettings.AlternateFileModifiedDate + StringEnum.Instance.UsingModifiedDateErrorLog;
                                        _alternateModifiedDateEnabled = true;
                                    }
                                }
                                else
                                {
                                    _alternateModifiedDateEnabled = true;
                                    // With no alternate configured, the flag is set and the notice
                                    // names today's short date, while the date keeps what the case
                                    // left.
                                    _errorMessage = StringEnum.Instance.UsingAlternateValue + System.DateTime.Now.ToShortDateString() + StringEnum.Instance.UsingModifiedDateErrorLog;
                                }
                                #endregion
                            }

                            // Fallback notices go to ErrorMessage; unresolved errors get the
                            // ModifiedDateLog prefix through AppendActionString and go to
                            // ActionString.
                            if (!string.IsNullOrEmpty(_errorMessage))
                            {
                                if (_alternateModifiedDateEnabled)
                                {
                                    _returnValue.ErrorMessage = _errorMessage;
                                }
                                else
                                {
                                    _returnValue.ActionString = this.AppendActionString(StringEnum.Instance.ModifiedDateLog, _errorMessage);
                                }
                            }
                        }
                    }
                    else
                    {
                        // On a service-check failure the message is prefixed and returned in
                        // ActionString, without the " Skipped." suffix used by the created-date
                        // method.
                        _returnValue.ActionString = this.AppendActionString(StringEnum.Instance.ModifiedDateLog, _errorMessage);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Only logged; the partly filled result is still returned with the date reached so
                // far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringEnum.Instance.ApplicationTitle, StringEnum.Instance.UpdateModifiedDateErrorLog, ex.Message);
            }
            #region Update Values
            // Written after the try so every path returns a date. ValueUtc stays MinValue unless
            // the file-property read succeeded.
            _returnValue.Value = _dtmodified;
            _returnValue.ValueUtc = _dtutc;
            #endregion
            return _returnValue;
        }
        #endregion
    }
}

/*
 * Works out the system field values for one imported item: creator, last modifier, check-in
 * comment, folder content type, folder approval status and approval comment. Each method builds a
 * new TaxonomyFieldValue, sets its Name, and picks a source for the value from the shared
 * _mappingSettings or _taskSettings option: a fixed value, an evaluated function, a metadata
 * column, or a file property read from absoluteSourcePath. Failures come back as message strings
 * from helpers, not as exceptions. Those messages drive the fallbacks and end up in Error or
 * PartialError. The user-field methods fall back first to a configured alternate or _userName and
 * then to a user mapping table. Exceptions are logged, and the field is still returned with
 * whatever value had been reached.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting.TaxonomyFieldManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Api;
using Pelvera.Dockit.Common;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.Security;
using Pelvera.XPlica.Exporting.XPlicaWorkflowManagement;
using Pelvera.Dockit.Importing.ErrorLogManagement;
using Pelvera.Dockit.Importing.Model.MappingSettingsDetails;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Private Members

        /// <summary>
        /// Resolves the creator to a system user ID and returns it in Value, with the resolved name
        /// in Source. Any text explaining a failure or fallback goes into Error or PartialError.
        /// With a null _mappingSettings, or with ImportFileCreatedBy off, the field comes back with
        /// Value set to GeneralError and no message.
        /// </summary>
        private TaxonomyFieldValue AssignCreatedBy(Dictionary<string, object> metadata, ListDetails listDetails, string absoluteSourcePath)
        {
            // Set once any fallback in the chain has been applied. It decides whether the final
            // message is stored as Error or as PartialError.
            bool throwValueToAlternate = false;
            string propertyValue = string.Empty;
            string columnValue = string.Empty;
            string assignedUserName = string.Empty;
            // Starts as the GeneralError sentinel, so any path that never looks up a user (the
            // None option, a missing column, an empty metadata dictionary) still enters both
            // fallback blocks below.
            string userID = SystemUserIDMessageTypes.GeneralError;
            Dictionary<string, object> metadataDetails = null;
            TaxonomyFieldValue taxonomyField = null;
            ListDetails olist = null;
            string absoluteSourcePath1 = string.Empty;
            try
            {
                taxonomyField = new TaxonomyFieldValue();
                olist = listDetails;
                metadataDetails = metadata; absoluteSourcePath1 = absoluteSourcePath;
                taxonomyField.Name = ValueConstants.SP_FILECREATEDBY;
                if (_mappingSettings != null)
                {
                    // A non-empty result skips all resolution, and that text is reported as
                    // PartialError in the else branch near the end of the method.
                    propertyValue = CheckServiceStatusForSystemUser(true, true);
                    if (string.IsNullOrEmpty(propertyValue))
                    {
                        if (_mappingSettings.MetadataSettings.ImportFileCreatedBy)
                        {
                            string noMatchAlternatePropertyValue = string.Empty;
                            switch (_mappingSettings.MetadataSettings.FileCreatedByOptions)
                            {
                                // None performs no lookup, so userID stays GeneralError. The
                                // no-user message is then built with an empty column value, and
                                // the fallbacks still run.
                                case SystemUserUpdateOptions.None:
                                    columnValue = string.Empty;
                                    break;
                                case SystemUserUpdateOptions.UseSpecifiedValue:
                                    columnValue = _mappingSettings.MetadataSettings.FileCreatedBy;
                                    userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                    break;
                                case SystemUserUpdateOptions.UseFunction:
                                    // A non-empty out value from Evaluate marks a failure, but the
                                    // user lookup still runs on whatever was returned. The message
                                    // takes priority in the checks that follow.
                                    columnValue = Evaluate(_mappingSettings.MetadataSettings.FileCreatedBy, metadataDetails, absoluteSourcePath1, out propertyValue);
                                    userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                    break;
                                case SystemUserUpdateOptions.MetadataFileColumn:
                                    // Lookup keys are the configured column name lower-cased, so
                                    // only dictionary keys stored in lower case can match. A null
                                    // or empty dictionary leaves both columnValue and
                                    // propertyValue empty.
                                    if (metadataDetails != null && metadataDetails.Count > 0)
                                    {
                                        if (metadataDetails.ContainsKey(_mappingSettings.MetadataSettings.FileCreatedBy.ToLower()))
                                        {
                                            columnValue = metadataDetails[_mappingSettings.MetadataSettings.FileCreatedBy.ToLower()].ToString();
                                            userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                        }
                                        else
                                        { propertyValue = ValueConstants.SP_FILECREATEDBY_COLUMN_NOTFOUND + _mappingSettings.MetadataSettings.FileCreatedBy + ValueConstants.SP_NOT_AVAILABLE_IN_FILE; }
                                    }
                                    break;

                                case SystemUserUpdateOptions.CustomProperty:
                                case SystemUserUpdateOptions.SummaryProperty:
                                    // File properties are not read for XPLICA_IMPORT tasks. In
                                    // that case the option is reported through the not-applicable
                                    // message.
                                    if (_taskType != ValueConstants.XPLICA_IMPORT)
                                    {
                                        string retrieveProperties = _mappingSettings.MetadataSettings.FileCreatedBy;
                                        // Logged before the fetch, so columnValue is still empty
                                        // in this entry.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_PROPERTY_RETRIVE_LOG, columnValue, retrieveProperties.ToString());
                                        columnValue = FetchFileProperties(_mappingSettings.MetadataSettings.FileCreatedBy, absoluteSourcePath1, out propertyValue);
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_PROPERTY_RETRIVE_VALUE_LOG, columnValue, retrieveProperties.ToString(), propertyValue);
                                    }
                                    else
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_PROPERTY_RETRIVE_VALUE_WHILE_IMPORTING_LOG, columnValue, _mappingSettings.MetadataSettings.FileCreatedBy.ToString(), propertyValue);
                                        propertyValue = ValueConstants.SP_NOT_APPLICABLE;
                                    }
                                    // The name lookup runs only when the property read produced no
                                    // message and returned a non-empty value. Otherwise userID
                                    // stays GeneralError.
                                    if (string.IsNullOrEmpty(propertyValue) && !string.IsNullOrEmpty(columnValue))
                                    {
                                        userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_GET_USER_ID, userID, assignedUserName);
                                    }
                                    break;
                            }
                            // When no earlier message exists, one is built from the sentinel. For
                            // example, column value "abc" with a ValueResolutionError result gives
                            // SP_USERNAMEGROUP_NOTFOUND + "abc" + SP_CONTROLCHARACTERS. A real
                            // user ID builds nothing.
                            if (string.IsNullOrEmpty(propertyValue))
                            {
                                if (userID == SystemUserIDMessageTypes.GeneralError)
                                { propertyValue = ValueConstants.SP_NOUSERNAMEGROUP_FOUND + columnValue + ValueConstants.SP_CONTROLCHARACTERS; }
                                else if (userID == SystemUserIDMessageTypes.ValueResolutionError)
                                { propertyValue = ValueConstants.SP_USERNAMEGROUP_NOTFOUND + columnValue + ValueConstants.SP_CONTROLCHARACTERS; }
                                if (!string.IsNullOrEmpty(propertyValue))
                                { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_CREATEDBY_ERROR_TRACE, propertyValue); }
                            }
                            else
                            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_CREATEDBY_ERROR_TRACE, propertyValue); }

                            // First fallback. SharePointDefault only records a message naming
                            // _userName and sets the flag. It leaves userID as the sentinel, so
                            // the mapping fallback below still runs.
                            if (userID == SystemUserIDMessageTypes.GeneralError || userID == SystemUserIDMessageTypes.ValueResolutionError)
                            {
                                if (_mappingSettings.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.SharePointDefault)
                                {
                                    propertyValue = ValueConstants.SP_USE_DEFAULTUSER + _userName + ValueConstants.SP_INSTEAD;
                                    throwValueToAlternate = true;
                                }
                                else
                                {
                                    // The alternate text is prepared whether or not the lookup
                                    // succeeds. If the lookup fails, the mapping step below
                                    // replaces that text with its own output.
                                    userID = GetAlternateSystemUserID(olist, _mappingSettings.MetadataSettings.AlternateFileCreatedBy, ref assignedUserName);
                                    noMatchAlternatePropertyValue = ValueConstants.SP_USE_DEFAULTUSER + _mappingSettings.MetadataSettings.AlternateFileCreatedBy + ValueConstants.SP_INSTEAD;
                                    if (userID != SystemUserIDMessageTypes.GeneralError && 
                                        userID != SystemUserIDMessageTypes.ValueResolutionError)
                                    { throwValueToAlternate = true; }
                                }
                            }
                            // Second fallback: the original columnValue is looked up in the user
                            // mapping. This runs after a failed alternate, and also after
                            // SharePointDefault.
                            if (userID == SystemUserIDMessageTypes.GeneralError || userID == SystemUserIDMessageTypes.ValueResolutionError)
                            {
                                string propertyNoMatch = "";
                                userID = GetSystemUserIDFromMapping(olist, out propertyNoMatch, columnValue, ValueConstants.SP_FILECREATEDBY, ref assignedUserName);
                                // Replaces any alternate message, even with an empty string. When
                                // the mapping gives no text, propertyValue keeps what it held
                                // before.
                                noMatchAlternatePropertyValue = propertyNoMatch;
                                if (userID != SystemUserIDMessageTypes.GeneralError && 
                                    userID != SystemUserIDMessageTypes.ValueResolutionError)
                                { throwValueToAlternate = true; }
                            }
                            // Fallback text overrides the earlier resolution message, so the
                            // stored message describes the last step that ran.
                            if (!String.IsNullOrEmpty(noMatchAlternatePropertyValue))
                            { propertyValue = noMatchAlternatePropertyValue; }

                            // A message goes to Error when a fallback succeeded or
                            // SharePointDefault was chosen. Otherwise it goes to PartialError with
                            // the created-by action prefix. A first-try success leaves both empty.
                            if (!string.IsNullOrEmpty(propertyValue))
                            {
                                if (throwValueToAlternate)
                                { taxonomyField.Error = propertyValue; }
                                else
                                { taxonomyField.PartialError = AppendActionString(ValueConstants.SUCCESS__CREATEDBY, propertyValue); }
                            }
                        }
                    }
                    else
                    { taxonomyField.PartialError = AppendActionString(ValueConstants.SUCCESS__CREATEDBY, propertyValue); }
                }
            }
            catch (Exception error)
            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_CREATEDBY_ERROR_TRACE, error.Message); }
            // Assigned after the try block, so even after a logged exception the field carries the
            // last userID and name reached, often still GeneralError.
            taxonomyField.Value = userID;
            taxonomyField.Source = assignedUserName;
            return taxonomyField;
        }

        /// <summary>
        /// Resolves the last modifier with the same chain as AssignCreatedBy, driven by the
        /// FileModifiedBy settings. It differs in the service-check arguments, in its message
        /// constants and in log ordering. The list used for lookups comes from fileDetails.List.
        /// </summary>
        private TaxonomyFieldValue AssignModifiedBy(Dictionary<string, object> metadata, RemoteFile fileDetails, string absoluteSourcePath)
        {
            bool throwValueToAlternate = false;
            string propertyValue = string.Empty;
            string columnValue = string.Empty;
            string assignedUserName = string.Empty;
            string userID = SystemUserIDMessageTypes.GeneralError;
            Dictionary<string, object> metadataDetails = null;
            TaxonomyFieldValue taxonomyField = null;
            ListDetails olist = null;
            string absPath = string.Empty;
            try
            {
                taxonomyField = new TaxonomyFieldValue();
                metadataDetails = metadata;
                RemoteFile ofileDetails = fileDetails;
                absPath = absoluteSourcePath;
                // A null fileDetails throws here. That is after the field is created but before
                // Name is set, so the logged exception returns a field with no Name and Value
                // GeneralError.
                olist = ofileDetails.List;
                taxonomyField.Name = ValueConstants.SP_MODIFIEDBY;
                if (_mappingSettings != null)
                {
                    // The second argument differs from the creator call, which passes true. A
                    // non-empty result bypasses resolution and becomes PartialError.
                    propertyValue = CheckServiceStatusForSystemUser(true, false);
                    if (string.IsNullOrEmpty(propertyValue))
                    {
                        if (_mappingSettings.MetadataSettings.ImportFileModifiedBy)
                        {
                            string noMatchAlternatePropertyValue = string.Empty;
                            switch (_mappingSettings.MetadataSettings.FileModifiedByOptions)
                            {
                                // None leaves userID at GeneralError, so the fallback chain still
                                // runs, as it does for the creator field.
                                case SystemUserUpdateOptions.None:
                                    columnValue = string.Empty;
                                    break;
                                case SystemUserUpdateOptions.UseSpecifiedValue:
                                    columnValue = _mappingSettings.MetadataSettings.FileModifiedBy;
                                    userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                    break;
                                case SystemUserUpdateOptions.UseFunction:
                                    columnValue = Evaluate(_mappingSettings.MetadataSettings.FileModifiedBy, metadataDetails, absoluteSourcePath, out propertyValue);
                                    userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                    break;
                                // The configured column name is lower-cased for the lookup. A
                                // missing key is reported as an invalid column, unlike the
                                // creator-specific text.
                                case SystemUserUpdateOptions.MetadataFileColumn:
                                    if (metadataDetails != null && metadataDetails.Count > 0)
                                    {
                                        if (metadataDetails.ContainsKey(_mappingSettings.MetadataSettings.FileModifiedBy.ToLower()))
                                        {
                                            columnValue = metadataDetails[_mappingSettings.MetadataSettings.FileModifiedBy.ToLower()].ToString();
                                            userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                        }
                                        else
                                        { propertyValue = ValueConstants.SP_INVALID_COLUMN_AVAILABLE + _mappingSettings.MetadataSettings.FileModifiedBy + ValueConstants.SP_NOT_AVAILABLE_IN_FILE; }
                                    }
                                    break;

                                case SystemUserUpdateOptions.CustomProperty:
                                case SystemUserUpdateOptions.SummaryProperty:
                                    // For XPLICA_IMPORT tasks, propertyValue is set before
                                    // logging, so this log entry includes the not-applicable text.
                                    if (_taskType != ValueConstants.XPLICA_IMPORT)
                                    {
                                        string retrieveProperties = _mappingSettings.MetadataSettings.FileModifiedBy;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_PROPERTY_MODIFIEDBY_RETRIVE, columnValue, retrieveProperties.ToString());
                                        columnValue = FetchFileProperties(_mappingSettings.MetadataSettings.FileModifiedBy, absPath, out propertyValue);
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_PROPERTY_MODIFIEDBY_VALUE_RETRIVE, columnValue, retrieveProperties.ToString(), propertyValue);
                                    }
                                    else
                                    {
                                        propertyValue = ValueConstants.SP_MODIFIEDBY_NOT_APPLICABLE;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_PROPERTY_MODIFIEDBY_WHILE_IMPORTING, columnValue, _mappingSettings.MetadataSettings.FileModifiedBy.ToString(), propertyValue);
                                    }
                                    // The name lookup runs only on a clean, non-empty property
                                    // value. A message or an empty value leaves userID at
                                    // GeneralError for the fallbacks.
                                    if (string.IsNullOrEmpty(propertyValue) && !string.IsNullOrEmpty(columnValue))
                                    {
                                        userID = olist.Provider.GetSystemUserIDFromName(columnValue, UserIDQueryType.All, ref assignedUserName);
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_RETRIEVE_USER_ID_LOG, userID, assignedUserName);
                                    }
                                    break;
                            }
                            // Builds the sentinel-based message with the modified-by suffix.
                            // Existing text is logged unchanged.
                            if (string.IsNullOrEmpty(propertyValue))
                            {
                                if (userID == SystemUserIDMessageTypes.GeneralError)
                                { propertyValue = ValueConstants.SP_NOUSERNAMEGROUP_FOUND + columnValue + ValueConstants.SP_MODIFIEDBY_CONTROLCHARACTERS; }
                                else if (userID == SystemUserIDMessageTypes.ValueResolutionError)
                                { propertyValue = ValueConstants.SP_USERNAMEGROUP_NOTFOUND + columnValue + ValueConstants.SP_MODIFIEDBY_CONTROLCHARACTERS; }
                                if (!string.IsNullOrEmpty(propertyValue))
                                { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_MODIFIEDBY_ERROR_LOG, propertyValue); }
                            }
                            else
                            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_MODIFIEDBY_ERROR_LOG, propertyValue); }

                            // SharePointDefault names _userName in the message and sets the flag
                            // without changing userID. The mapping fallback therefore still runs
                            // next.
                            if (userID == SystemUserIDMessageTypes.GeneralError || userID == SystemUserIDMessageTypes.ValueResolutionError)
                            {
                                if (_mappingSettings.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.SharePointDefault)
                                {
                                    propertyValue = ValueConstants.SP_USE_DEFAULTUSER + _userName + ValueConstants.SP_INSTANCE;
                                    throwValueToAlternate = true;
                                }
                                else
                                {
                                    // The alternate lookup result is kept only if it is a real ID.
                                    // Otherwise the mapping block below tries the original column
                                    // value.
                                    userID = GetAlternateSystemUserID(olist, _mappingSettings.MetadataSettings.AlternateFileModifiedBy, ref assignedUserName);
                                    noMatchAlternatePropertyValue = ValueConstants.SP_USE_DEFAULTUSER + _mappingSettings.MetadataSettings.AlternateFileModifiedBy + ValueConstants.SP_INSTANCE;
                                    if (userID != SystemUserIDMessageTypes.GeneralError && 
                                        userID != SystemUserIDMessageTypes.ValueResolutionError)
                                    { throwValueToAlternate = true; }
                                }
                            }
                            // The mapping fallback is keyed by SP_MODIFIEDBY. Its out text
                            // replaces any alternate message when it is non-empty.
                            if (userID == SystemUserIDMessageTypes.GeneralError || userID == SystemUserIDMessageTypes.ValueResolutionError)
                            {
                                string propertyNoMatch = "";
                                userID = GetSystemUserIDFromMapping(olist, out propertyNoMatch, columnValue, ValueConstants.SP_MODIFIEDBY, ref assignedUserName);
                                noMatchAlternatePropertyValue = propertyNoMatch;
                                if (userID != SystemUserIDMessageTypes.GeneralError && 
                                    userID != SystemUserIDMessageTypes.ValueResolutionError)
                                { throwValueToAlternate = true; }
                            }
                            if (!String.IsNullOrEmpty(noMatchAlternatePropertyValue))
                            { propertyValue = noMatchAlternatePropertyValue; }

                            // A fallback that was applied stores the text as Error. Otherwise the
                            // text gets the modified-by prefix and goes to PartialError.
                            if (!string.IsNullOrEmpty(propertyValue))
                            {
                                if (throwValueToAlternate)
                                { taxonomyField.Error = propertyValue; }
                                else
                                { taxonomyField.PartialError = AppendActionString(ValueConstants.SUCCESS__MODIFIEDBY, propertyValue); }
                            }
                        }
                    }
                    else
                    { taxonomyField.PartialError = AppendActionString(ValueConstants.SUCCESS__MODIFIEDBY, propertyValue); }
                }
            }
            catch (Exception error)
            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_MODIFIEDBY_ERROR_LOG, error.Message); }
            // Set outside the try block, so a caught exception still returns the ID and name
            // reached so far.
            taxonomyField.Value = userID;
            taxonomyField.Source = assignedUserName;
            return taxonomyField;
        }

        /// <summary>
        /// Produces the check-in comment text in Value. It never sets Error or PartialError. The
        /// out messages from Evaluate and FetchFileProperties are captured but not placed on the
        /// field.
        /// </summary>
        private TaxonomyFieldValue AssignCheckInComments(Dictionary<string, object> metadata, string absoluteSourcePath)
        {
            string scondColumnValue = string.Empty;
            string propertyValue = string.Empty;
            TaxonomyFieldValue taxonomyField = null;
            Dictionary<string, object> metadataDetails = null;
            string absoluteSourcePath1 = string.Empty;
            try
            {
                taxonomyField = new TaxonomyFieldValue();
                metadataDetails = metadata;
                absoluteSourcePath1 = absoluteSourcePath;
                taxonomyField.Name = ValueConstants.SP_CHECKINCOMMENTS;
                if (_mappingSettings != null)
                {
                    // Default, a missing metadata column, an empty dictionary and XPlica imports
                    // all leave the comment empty.
                    switch (_mappingSettings.MetadataSettings.CheckInCommentOption)
                    {
                        case CheckInCommentOptions.Default:
                            propertyValue = string.Empty;
                            break;
                        case CheckInCommentOptions.Specified:
                            // The specified text goes through GetImportComments with true rather
                            // than being copied directly.
                            propertyValue = GetImportComments(_mappingSettings.MetadataSettings.CheckInComments, true);
                            break;
                        case CheckInCommentOptions.FromMetadata:
                            if (metadataDetails != null && metadataDetails.Count > 0)
                            {
                                // Matching uses the lower-cased column name, as in the user
                                // fields.
                                if (metadataDetails.ContainsKey(_mappingSettings.MetadataSettings.CheckInComments.ToLower()))
                                { propertyValue = metadataDetails[_mappingSettings.MetadataSettings.CheckInComments.ToLower()].ToString(); }
                            }
                            break;
                        case CheckInCommentOptions.UseFunction:
                            propertyValue = Evaluate(_mappingSettings.MetadataSettings.CheckInComments, metadataDetails, absoluteSourcePath1, out scondColumnValue);
                            break;
                        case CheckInCommentOptions.FromCustomProperty:
                        case CheckInCommentOptions.FromSummaryProperty:
                            // Property reads are skipped for XPLICA_IMPORT tasks, and the comment
                            // stays empty.
                            if (_taskType != ValueConstants.XPLICA_IMPORT)
                            { propertyValue = FetchFileProperties(_mappingSettings.MetadataSettings.CheckInComments, absoluteSourcePath1, out scondColumnValue); }
                            else
                            { scondColumnValue = ValueConstants.SP_CANNOT_APPLIED; }
                            break;
                    }
                }
            }
            catch (Exception error)
            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_EXCEPTION_THROWN, error.Message); }
            // Assigned after the try block, so an exception leaves the value empty.
            taxonomyField.Value = propertyValue;
            return taxonomyField;
        }

        /// <summary>
        /// Chooses the content type for a folder and returns the ListContentType object in Value,
        /// or null. SetContentType both returns a message and sets contentType by ref. If no source
        /// set one, the list's default content type is considered.
        /// </summary>
        private TaxonomyFieldValue AssignFolderContentType(Dictionary<string, object> metadata, ListDetails olist, RemoteFolder folderDetails, ContentTypeDetails contentTypeDetails, ContentTypeDetails contentTypeIDDetails, string absoluteSourcePath)
        {
            string propertyValue = string.Empty;
            bool throwValueToAlternate = false;
            TaxonomyFieldValue taxonomyField = null;
            ListDetails olist1 = null;
            RemoteFolder ofolderDetails = null;
            ListContentType contentType = null;
            Dictionary<string, object> metadataDetails = null;
            ContentTypeDetails ocontentTypeDetails = null;
            ContentTypeDetails ocontentTypeIDDetails = null;
            string absoluteSourcePath1 = string.Empty;
            try
            {
                taxonomyField = new TaxonomyFieldValue();
                metadataDetails = metadata;
                ofolderDetails = folderDetails;
                ocontentTypeDetails = contentTypeDetails;
                ocontentTypeIDDetails = contentTypeIDDetails;
                absoluteSourcePath1 = absoluteSourcePath;
                olist1 = olist;
                // With no FolderContentType setting, the switch and message handling are skipped
                // and only the default fallback below applies.
                if (_taskSettings.FolderContentType != null)
                {
                    // Matched against exact literal strings. Any other SourceType leaves
                    // contentType null and no message.
                    switch (_taskSettings.FolderContentType.SourceType)
                    {
                        case "File Property":
                            // File properties are rejected for both XPlica import and export task
                            // types, and the content-type error text is reported instead.
                            if (_taskType != ValueConstants.XPLICA_IMPORT &&
                                 _taskType != ValueConstants.XPLICA_EXPORT)
                            {
                                string columnValue = string.Empty;
                                columnValue = FetchFileProperties(_taskSettings.FolderContentType.Source, absoluteSourcePath1, out propertyValue);
                                // SetContentType runs only when reading the property produced no
                                // message.
                                if (string.IsNullOrEmpty(propertyValue))
                                { propertyValue = SetContentType(ofolderDetails, columnValue, ocontentTypeDetails, ocontentTypeIDDetails, ref contentType); }
                            }
                            else
                            { propertyValue = ValueConstants.SP_FILECONTENTTYPE_ERROR; }
                            break;
                        case "Metadata Mapping":
                            // A null or empty dictionary gives neither a message nor a content
                            // type, so the default fallback decides.
                            if (metadataDetails != null && metadataDetails.Count > 0)
                            {
                                if (metadataDetails.ContainsKey(_taskSettings.FolderContentType.Source.ToLower()))
                                { propertyValue = SetContentType(ofolderDetails, metadataDetails[_taskSettings.FolderContentType.Source.ToLower()].ToString(), ocontentTypeDetails, ocontentTypeIDDetails, ref contentType); }
                                else
                                { propertyValue = ValueConstants.SP_COLUMN_NOTFOUND + _taskSettings.FolderContentType.Source + ValueConstants.SP_NOT_AVAILABLE_IN_FILE; }
                            }
                            break;
                        case "Extraction":
                            string evaluatedValue = Evaluate(_taskSettings.FolderContentType.Source, metadataDetails, absoluteSourcePath1, out propertyValue).ToString();
                            if (!string.IsNullOrEmpty(propertyValue))
                            { propertyValue = ValueConstants.SP_CTYPE_ERROR_WHILE + taxonomyField.Name + ValueConstants.SP_RETRIEVING_COLUMN_VALUE + propertyValue; }
                            propertyValue = SetContentType(ofolderDetails, evaluatedValue, ocontentTypeDetails, ocontentTypeIDDetails, ref contentType);
                            break;
                        case "Static Value":
                            // The configured Source text is passed straight to SetContentType as
                            // the content type identifier or name.
                            propertyValue = SetContentType(ofolderDetails, _taskSettings.FolderContentType.Source, ocontentTypeDetails, ocontentTypeIDDetails, ref contentType);
                            break;
                    }
                    // Any message from the chosen source is stored as PartialError with the
                    // folder-content-type action prefix.
                    if (!string.IsNullOrEmpty(propertyValue))
                    {
                        if (!throwValueToAlternate)
                        { taxonomyField.PartialError = AppendActionString(ValueConstants.SUCCESS__FOLDERCONTENTTYPE, propertyValue); }
                        else
                        { taxonomyField.Error = propertyValue; }
                    }
                }
                // Runs after message handling, so text returned by this SetContentType call is not
                // copied into the field. A list with zero content types keeps null.
                if (contentType == null && olist1.ContentTypeCount > 0)
                {
                    contentType = olist1.DefaultContentType;
                    if (contentType != null)
                    {
                        // The list default is used only when its name starts with
                        // SP_PUBLISHINGWORKFLOW, and it is passed by StringId. Any other default
                        // is discarded and null is returned.
                        if (contentType.Name.StartsWith(ValueConstants.SP_PUBLISHINGWORKFLOW))
                        { propertyValue = SetContentType(ofolderDetails, contentType.StringId, ocontentTypeDetails, ocontentTypeIDDetails, ref contentType); }
                        else
                        { contentType = null; }
                    }
                }
            }
            catch (Exception error)
            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_FILECONTENTTYPE_ERROR_LOG, error.Message); }
            // Set after the try block, so an exception (for example a null list) returns the
            // content type reached so far or null.
            taxonomyField.Value = contentType;
            return taxonomyField;
        }

        /// <summary>
        /// Determines the folder's content approval status and returns an
        /// SPContentApprovalStatusType in Value. It starts from Pending and tries the configured
        /// source, then the alternate status. Error or PartialError carries the explanation.
        /// </summary>
        private TaxonomyFieldValue AssignFolderContentApprovalStatus(Dictionary<string, object> metadata, ListDetails listDetails, string absoluteSourcePath)
        {
            bool throwValueToAlternate = false;
            string propertyValue = string.Empty;
            TaxonomyFieldValue taxonomyField = null;
            ListDetails olist = null;
            Dictionary<string, object> metadataDetails = null;
            string absLocalPath = string.Empty;
            // Pending is the result when no source sets a status, including None, a missing column
            // and an empty evaluation.
            SPContentApprovalStatusType approvalType = SPContentApprovalStatusType.contApp_Pending;
            try
            {
                taxonomyField = new TaxonomyFieldValue();
                metadataDetails = metadata;
                olist = listDetails;
                absLocalPath = absoluteSourcePath;
                taxonomyField.Name = ValueConstants.SP_APPROVALSTATUS;
                if (_mappingSettings != null)
                {
                    // A non-empty result skips the switch and is stored as PartialError as-is,
                    // without the action prefix used by the other messages.
                    propertyValue = CheckServiceStatusForContentApproval(false, olist);
                    if (string.IsNullOrEmpty(propertyValue))
                    {
                        ContentApprovalStatusOptions folderApprovalStatus = _mappingSettings.MetadataSettings.FolderContentApprovalStatus;
                        switch (folderApprovalStatus)
                        {
                            case ContentApprovalStatusOptions.None:
                                propertyValue = string.Empty;
                                approvalType = SPContentApprovalStatusType.contApp_Pending;
                                break;
                            case ContentApprovalStatusOptions.MetadataFileColumn:
                                if (metadataDetails != null && metadataDetails.Count > 0)
                                {
                                    // The column name is lower-cased for the key lookup. The cell
                                    // text is passed to SetContentApprovalStatus, which also
                                    // returns a message through out.
                                    if (metadataDetails.ContainsKey(_mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName.ToLower()))
                                    { approvalType = SetContentApprovalStatus(olist, metadataDetails[_mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName.ToLower()].ToString(), true, out propertyValue); }
                                    else
                                    { propertyValue = ValueConstants.SP_COLUMN_NOTFOUND + _mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName + ValueConstants.SP_NOT_AVAILABLE_IN_FILE; }
                                }
                                break;

                            case ContentApprovalStatusOptions.FromCustomProperty:
                            case ContentApprovalStatusOptions.FromSummaryProperty:
                                string columnValue = string.Empty;
                                // For XPLICA_IMPORT tasks, columnValue stays empty and
                                // propertyValue holds the administration message, so the status
                                // call below is skipped.
                                if (_taskType != ValueConstants.XPLICA_IMPORT)
                                { columnValue = FetchFileProperties(_mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName, absLocalPath, out propertyValue); }
                                else
                                { propertyValue = ValueConstants.SP_IS_ADMINISTRATION; }
                                if (string.IsNullOrEmpty(propertyValue))
                                { approvalType = SetContentApprovalStatus(olist, columnValue.ToLower().ToString(), true, out propertyValue); }
                                break;

                            case ContentApprovalStatusOptions.UseFunction:
                                string evaluatedValue = string.Empty;
                                evaluatedValue = Evaluate(_mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName, metadataDetails, absLocalPath, out propertyValue);
                                // An empty evaluation without a message sets nothing and reports
                                // nothing, so the status stays Pending silently.
                                if (!string.IsNullOrEmpty(evaluatedValue))
                                { approvalType = SetContentApprovalStatus(olist, evaluatedValue, true, out propertyValue); }
                                break;

                            case ContentApprovalStatusOptions.UseSpecifiedValue:
                                // For this option, the column-name setting holds the literal
                                // status text itself.
                                if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName))
                                { approvalType = SetContentApprovalStatus(olist, _mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName, true, out propertyValue); }
                                break;

                            default:
                                propertyValue = string.Empty;
                                // For any other option, its numeric value is cast directly to
                                // SPContentApprovalStatusType. This relies on the two enums
                                // sharing numbering for those members.
                                approvalType = (SPContentApprovalStatusType)_mappingSettings.MetadataSettings.FolderContentApprovalStatus;
                                break;
                        }

                        // Any message triggers the alternate step. A successful alternate replaces
                        // approvalType and is reported as Error naming the alternate. A failed
                        // alternate leaves its own message, which goes to PartialError.
                        if (!string.IsNullOrEmpty(propertyValue))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_APPROVALSTATUS_VALUE_LOG, propertyValue);
                            // Only an exactly empty alternate counts as absent here. That case
                            // keeps the approvalType reached so far and reports the
                            // alternate-status error as Error.
                            if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus, "", StringComparison.InvariantCultureIgnoreCase))
                            {
                                approvalType = SetContentApprovalStatus(olist, _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus, true, out propertyValue);
                                if (string.IsNullOrEmpty(propertyValue))
                                {
                                    throwValueToAlternate = true;
                                    propertyValue = ValueConstants.SP_USE_DEFAULTUSER + _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus + ValueConstants.SP_URI;
                                }
                            }
                            else
                            {
                                throwValueToAlternate = true;
                                propertyValue = ValueConstants.SP_ALTER_APPROVALSTATUS_ERROR;
                            }
                        }
                        // When no fallback was taken, the remaining message gets the
                        // approval-status action prefix before being stored as PartialError.
                        if (!string.IsNullOrEmpty(propertyValue))
                        {
                            if (!throwValueToAlternate)
                            {
                                propertyValue = AppendActionString(ValueConstants.SUCCESS__APPROVALSTATUS, propertyValue);
                                taxonomyField.PartialError = propertyValue;
                            }
                            else
                            { taxonomyField.Error = propertyValue; }
                        }
                    }
                    else
                    { taxonomyField.PartialError = propertyValue; }
                }
            }
            catch (Exception error) 
            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_APPROVALSTATUS_ERROR_TRACE, error.Message); }
            // Assigned outside the try block, so a caught exception returns Pending or whichever
            // status was last set.
            taxonomyField.Value = approvalType;
            return taxonomyField;
        }

        /// <summary>
        /// Produces the approval comment text in Value. It runs only when the folder approval
        /// option is not None. It never sets Error or PartialError, so missing columns and XPlica
        /// imports just give an empty comment.
        /// </summary>
        private TaxonomyFieldValue AssignFolderContentApprovalStatusComments(Dictionary<string, object> metadata, string approvalStatus, string absoluteSourcePath)
        {
            string propertyValue = string.Empty;
            string columnValue = string.Empty;
            TaxonomyFieldValue taxonomyField = null;
            Dictionary<string, object> metadataDetails = null;
            string absLocalPath = string.Empty;
            try
            {
                taxonomyField = new TaxonomyFieldValue();
                metadataDetails = metadata;
                absLocalPath = absoluteSourcePath;
                taxonomyField.Name = ValueConstants.SP_APPROVALCOMMENTS;
                if (_mappingSettings != null &&
                    _mappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.None)
                {
                    // There is no case for other ApproverCommentOptions values, so they leave the
                    // comment empty.
                    switch (_mappingSettings.MetadataSettings.FolderApproverCommentsOption)
                    {
                        case ApproverCommentOptions.MetadataFileColumn:
                            if (metadataDetails != null && metadataDetails.Count > 0)
                            {
                                // The lookup uses the lower-cased configured column name, as in
                                // the other metadata-column options.
                                if (metadataDetails.ContainsKey(_mappingSettings.MetadataSettings.FolderContentApprovalStatusComment.ToLower()))
                                { propertyValue = metadataDetails[_mappingSettings.MetadataSettings.FolderContentApprovalStatusComment.ToLower()].ToString(); }
                                else
                                { columnValue = ValueConstants.SP_COLUMN_NOTFOUND + _mappingSettings.MetadataSettings.FolderContentApprovalStatusComment + ValueConstants.SP_NOT_AVAILABLE_IN_FILE; }
                            }
                            break;
                        case ApproverCommentOptions.FromCustomProperty:
                        case ApproverCommentOptions.FromSummaryProperty:
                            // Property reads are skipped for XPLICA_IMPORT tasks, and the comment
                            // stays empty.
                            if (_taskType != ValueConstants.XPLICA_IMPORT)
                            { propertyValue = FetchFileProperties(_mappingSettings.MetadataSettings.FolderContentApprovalStatusComment, absLocalPath, out columnValue); }
                            else
                            { columnValue = ValueConstants.SP_APPROVALCOMMENTS_NOT_APPLICABLE; }
                            break;
                        case ApproverCommentOptions.UseFunction:
                            propertyValue = Evaluate(_mappingSettings.MetadataSettings.FolderContentApprovalStatusComment, metadataDetails, absLocalPath, out columnValue);
                            break;
                        case ApproverCommentOptions.UseSpecifiedValue:
                            // Only this option uses approvalStatus. GetApproverComments receives
                            // it with false, unlike the true passed to GetImportComments for
                            // check-in comments.
                            propertyValue = GetApproverComments(_mappingSettings.MetadataSettings.FolderContentApprovalStatusComment, approvalStatus, false);
                            break;
                    }
                }
            }
            catch (Exception error) 
            { ErrorLog.ActiveErrorLogWriter.WriteToLog(LogTypes.KnownError, ValueConstants.SP_APPROVALSTATUS_ERROR_TRACE, error.Message); }
            // Set after the try block, so an exception leaves the comment empty.
            taxonomyField.Value = propertyValue;
            return taxonomyField;
        }
        #endregion
    }
}

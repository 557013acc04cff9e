/*
 * Works out per-item export details for the SharePoint destination. It splits account names into
 * domain and user parts, resolves account keys to destination user IDs through a cache, checks
 * mandatory field values, and picks and applies content types for files, list items and folders.
 * It also gathers check-in and approver comments. The methods read and write state shared across
 * the partial class, such as _propertiesTable, _metadataRow, _fileContentType,
 * _destinationContentType and the _isContentTypeError/_contentTypeErrorDescription pair, so that
 * state must hold the current item before each call. Exceptions are mostly caught and written to
 * the error log; GetUserId, GetSystemUserMessage and the approver-comment setters have no handler
 * of their own.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text;

using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.SharePoint2010OMImplementation;
using Pelvera.SharePoint.Remoting.RequestManagement;

using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.XPlica.Exporting.Log;
using ClientUser = Microsoft.SharePoint.Client.User;
using static Pelvera.Windows.Application.Logging.ErrorLog;

using QueryCamlType = Pelvera.DMS.QueryCamlType;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Common.Constants;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Process Data

        public string GetUserDomain(string UserName)
        {
            string userDomain = string.Empty;
            try
            {
                if (UserName.Contains(@"\"))
                {
                    string[] userValue = UserName.Split('\\');
                    if (userValue[0].Contains(@"|"))
                    {
                        string Value = userValue[0];
                        userDomain = Value.Substring(Value.LastIndexOf('|') + 1);
                    }
                    // Splitting on a backslash always gives at least two parts, so this branch
                    // runs whenever the '|' branch above does not, and takes the whole
                    // text before the first backslash.
                    else if (userValue.Length > 1)
                    {
                        userDomain = userValue[0];
                    }
                }
                else if (UserName.Contains("@"))
                {
                    // Only the text between the first and second '@' is taken, so "a@b@c" gives
                    // "b".
                    string[] userValue = UserName.Split('@');
                    if (userValue.Length > 1)
                    {
                        userDomain = userValue[1];
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskReunnerCore.GetUserDomain", "GetUserDomain threw the exception, Exception Type : " + "Pelvera.XPlica.Exporting.ProcessManagement", ex.Message);
            }
            return userDomain;
        }
        /// <summary>
        /// Returns the account name without its domain, falling back to the input unchanged.
        /// "CORP\jdoe" gives "jdoe"; with several backslashes only the second segment is returned,
        /// so "A\B\C" gives "B". A null input throws in the try, is logged, and null is returned,
        /// since userName starts as the input.
        /// </summary>
        public string GetUserName(string UserName)
        {
            string userName = UserName;
            try
            {
                if (UserName.Contains(@"\"))
                {
                    string[] userValue = UserName.Split('\\');
                    if (userValue.Length > 1)
                    {
                        userName = userValue[1];
                    }
                    else if (userValue.Length == 0)
                    {
                        userName = UserName;
                    }
                }
                else if (UserName.Contains("@"))
                {
                    string[] userValue = UserName.Split('@');
                    if (userValue[0].Contains(@"|"))
                    {
                        string Value = userValue[0];
                        userName = Value.Substring(Value.LastIndexOf('|') + 1);
                    }
                    else if (userValue.Length > 1)
                    {
                        userName = userValue[0];
                    }
                    else if (userValue.Length == 0)
                    {
                        userName = UserName;
                    }
                }
                else if (UserName.Contains(@"|"))
                {
                    userName = UserName;
                }
                else
                {
                    userName = UserName;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskReunnerCore.GetUserDomain", "GetUserName threw the exception, Exception Type : " + "Pelvera.XPlica.Exporting.ProcessManagement", ex.Message);
            }
            return userName;
        }
        /// <summary>
        /// Resolves an account key to a destination user ID and keeps every answer in
        /// _userIdContainer, so a key already looked up is not requested again. A null or empty key
        /// returns Constant.Literal.zero without touching the cache or the server.
        /// </summary>
        private string GetUserId(string key, UserIDQueryType queryType)
        {
            if (!string.IsNullOrEmpty(key))
            {
                // Every ";#" is removed before the key is used for caching and lookup, so
                // "12;#jdoe" and "12jdoe" share one cache entry.
                if (key.Contains(";#"))
                {
                    key = key.Replace(";#", "");
                }
                if (_userIdContainer.ContainsKey(key))
                {
                    return _userIdContainer[key];
                }
                else
                {
                    ISPListWebRepository itemRepository = null;
                    // The destination list's repository is used when a list is set; otherwise the
                    // lookup runs against the destination web.
                    if (_destinationList != null)
                    {
                        itemRepository = _destinationList.GetRepository();
                    }
                    else
                    {
                        itemRepository = _destinationWeb;
                    }
                    string exceptionMessage = string.Empty;
                    string user = itemRepository.GetUserIDOf(key, queryType,out exceptionMessage);

                    
                    // The value returned by the repository is stored before returning, whatever it
                    // is, so the next call with this key is served from the cache.
                    _userIdContainer.Add(key, user);
                    return user;
                }
            }
            else
            {
                return Constant.Literal.zero;
            }
        }

        /// <summary>
        /// Builds the text shown when a user value cannot be carried over, with the value in
        /// quotes. An ID equal to Constant.Literal.zero gives the was-not-part-of-source wording,
        /// and one equal to Constant.Literal.minusOne gives the non-acceptable-characters wording.
        /// Any other ID returns an empty string, meaning nothing to report. Zero is also what
        /// GetUserId returns for an empty key.
        /// </summary>
        private string GetSystemUserMessage(string name, string value, string id)
        {
            string message = string.Empty;
            if (id == Constant.Literal.zero)
            {
                message = Constant.Literal.space + name + Constant.Literal.wasNotPartOfSource + StringFormat.Quotes(value) + Constant.Literal.andHence;
            }
            else if (id == Constant.Literal.minusOne)
            {
                message = Constant.Literal.space + name + Constant.Literal.hasNonAcceptableCharacters + StringFormat.Quotes(value) + Constant.Literal.andHence;
            }
            return message;
        }
        #endregion
        #region Public Members

        /// <summary>
        /// returns the boolean value based on ,The file, folder or list created by XPlica or not 
        /// </summary>
        public bool IsListCreatedByXPlica { get { return _isListCreatedByXPlica; } }


        /// <summary>
        /// Checks one field's compiled value against the mandatory rule and appends any messages to
        /// builder. mandatoryFieldValueError is only ever set to true here, never back to false, so
        /// the caller has to reset it between items. Whatever happens, including the early return
        /// or a logged exception, the finally block appends result as its own line.
        /// </summary>
        private void PerformMandantoryFieldCheck(XPlicaField field, string metadataValue, string compiledValue, string result, StringBuilder builder, ref bool mandatoryFieldValueError)
        {
            bool isRequiredFieldInSharepoint = false;

            try
            {
                // With no destination content type every field counts as present, and the later
                // test falls back to the field's own Required flag. With a content type,
                // membership of the internal name in that content type alone decides, and Required
                // is not consulted.
                if (_destinationContentType == null)
                {
                    isRequiredFieldInSharepoint = true;
                }
                else
                {
                    isRequiredFieldInSharepoint = _destinationContentType.FieldInternalNameColl.Contains(field.InternalName);
                }
                // Lookup fields with cached choices are handled here and return early. A lookup
                // field with no entry in ChoiceFields falls through to the general check below.
                if (field.TypeAsString == Constant.Literal.Lookup || field.TypeAsString == Constant.Literal.LookupMulti)
                {
                    if (_listCache.ChoiceFields.ContainsKey(field))
                    {
                        StringCollection choiceCollection = _listCache.ChoiceFields[field];
                        string[] metaArray = null;
                        // A value wrapped in the multi-value separator at both ends is parsed with
                        // RpcText.SplitRpcMultiValueString. Any other value is split on ";#" with
                        // empty pieces dropped, so "A;#B" yields "A" and "B".
                        if (metadataValue.StartsWith(Constant.Literal.LookupMultiSeperator) && metadataValue.EndsWith(Constant.Literal.LookupMultiSeperator))
                        {
                            metaArray = RpcText.SplitRpcMultiValueString(metadataValue);
                        }
                        else
                        {
                            metaArray = metadataValue.Split(new string[] { ";#" }, StringSplitOptions.RemoveEmptyEntries);
                        }

                        // Each non-blank value not already in the cached choice collection,
                        // compared without case, is added there trimmed, so the shared cache grows
                        // with the values seen in source metadata.
                        foreach (string metaArrayValue in metaArray)
                        {
                            if (!String.IsNullOrEmpty(metaArrayValue.Trim()) && !ContainsCaseInSensitive(choiceCollection, metaArrayValue))
                            {
                                choiceCollection.Add(metaArrayValue.Trim());
                            }
                        }
                        metaArray = null;

                        // The compiled value counts as empty after all separators are removed and
                        // it is trimmed, so a value made only of separators and spaces still
                        // raises the mandatory error. A field with a non-empty ValidationCondition
                        // is never reported.
                        if (isRequiredFieldInSharepoint && ((_destinationContentType == null ? (field.Required) : true)) && field.ValidationCondition == string.Empty && compiledValue.Replace(Constant.Literal.LookupMultiSeperator, "").Trim() == string.Empty)
                        {
                            mandatoryFieldValueError = true;
                            // For exports other than latest-version-only, the message adds that
                            // the field will not be exported; for latest version only, just the
                            // missing value is reported.
                            if (_taskSettings.FileOptions.VersionType != Model.FileOptions.ExportVersionType.LatestVersion)
                            {
                                builder.AppendLine(Constant.Literal.space + field.DisplayName + Constant.Literal.isReferencedAsMandatoryButNoValue + Environment.NewLine + Constant.Literal.hence + field.DisplayName + Constant.Literal.willNotBeExported);
                            }
                            else
                            {
                                builder.AppendLine(Constant.Literal.space + field.DisplayName + Constant.Literal.isReferencedAsMandatoryButNoValue);
                            }
                        }
                        // The return still runs the finally block, so result is appended for
                        // lookup fields as well.
                        return;
                    }
                }
                string fieldType = field.TypeAsString;
                // Metadata-compiler and system fields are never checked here. Unlike the lookup
                // case, compiledValue must be exactly empty, so a value of spaces counts as
                // filled.
                if (fieldType != Constant.Literal.MetadataCompilerField && fieldType != Constant.Literal.SystemField)
                {
                    if (isRequiredFieldInSharepoint && ((_destinationContentType == null ? (field.Required) : true)) && field.ValidationCondition == string.Empty && compiledValue == string.Empty)
                    {
                        mandatoryFieldValueError = true;
                        if (_taskSettings.FileOptions.VersionType != Model.FileOptions.ExportVersionType.LatestVersion)
                        {
                            builder.AppendLine(Constant.Literal.space + field.DisplayName + Constant.Literal.isReferencedAsMandatoryButNoValue + Environment.NewLine + Environment.NewLine + Constant.Literal.hence + field.DisplayName + Constant.Literal.willNotBeExported);
                        }
                        else
                        {

                            builder.AppendLine(Constant.Literal.space + field.DisplayName + Constant.Literal.isReferencedAsMandatoryButNoValue);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, Constant.Literal.threwException, exc.Message);
            }
            finally
            {
                if (result != string.Empty)
                {
                    // A blank line separates result from messages already in builder; on an empty
                    // builder result becomes the first line.
                    if (builder.Length > 0)
                    {
                        builder.AppendLine();
                    }
                    builder.AppendLine(result);
                }
            }
        }
        /// <summary>
        /// Picks the destination file's content type from FileContentTypeOption and applies it. The
        /// outcome is recorded in _isContentTypeError and _contentTypeErrorDescription. An empty
        /// status from SetContentType is taken as success, and a non-empty one as a failure that
        /// may lead to the alternate content type. The error fields are written only when a status
        /// remains, so after a clean assignment they keep whatever they held before.
        /// </summary>
        private void AssignContentType(ISPFileWebRepository file)
        {
            bool isErrorBlunder = false;
            string status = string.Empty;
            try
            {
                ContentTypeOptions typeOption = _columnMappingSettings.MetadataSettings.FileContentTypeOption;
                switch (typeOption)
                {
                    // DoNotImport leaves status empty. _destinationContentType becomes the list
                    // default only when the list has item content types, and otherwise keeps its
                    // earlier value.
                    case ContentTypeOptions.DoNotImport:
                        if (_destinationList.ItemContentTypesCount() > 0)
                        {
                            _destinationContentType = _destinationList.GetDefaultContentType();
                        } break;
                    case ContentTypeOptions.MapToExisting:
                        AddContentTypeInUsedList(_columnMappingSettings.MetadataSettings.FileContentType, ContentTypeSource.Specific);
                        status = SetContentType(file, _columnMappingSettings.MetadataSettings.FileContentType);
                        break;
                    // The name comes first from the property mapped to the file-content-type
                    // source column. _fileContentType is not cleared in this method, so a value
                    // from an earlier call stays unless it is overwritten here.
                    case ContentTypeOptions.FromSource:
                        XPlicaField field = null;
                        if (_listCache.MappedSystemFields.TryGetValue(Constant.TableColumn.FileContentTypeSourceMetadataColumn, out field))
                        {
                            if (field != null)
                            {
                                if (_propertiesTable[field.InternalName] != null)
                                {
                                    _fileContentType = _propertiesTable[field.InternalName].ToString();
                                }
                            }
                        }
                        // Only when no name was found is the item's ContentTypeId property
                        // resolved to a name through the source list, and only if that list has
                        // content types.
                        if (_fileContentType == null)
                        {
                            if (_sourceList.GetRepository().ContentTypesCount() > 0)
                            {
                                if (_propertiesTable[Constant.TableColumn.ContentTypeId] != null)
                                {
                                    SPListContentType cType = _sourceList.GetContentTypeById(_propertiesTable[Constant.TableColumn.ContentTypeId].ToString());
                                    if (cType != null)
                                    {
                                        _fileContentType = cType.ContentTypeName;
                                    }
                                }
                            }
                        }
                        if (_fileContentType != null)
                        {
                            AddContentTypeInUsedList(_fileContentType, ContentTypeSource.SharePoint);
                            status = SetContentType(file, _fileContentType);
                        }
                        else
                        {
                            // When no content type is found, the destination content type is
                            // cleared and only a log entry is written. Status stays empty, so
                            // neither the alternate nor an error flag comes into play.
                            _destinationContentType = null;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, "{0} : {1}{2}", "Its metadata source is set to SourceMetadata and its associated content type could not found. Hence, default content type for this item is used", file.GetItemUrl(), "Error Occurred while Assigning SP Content Type.");
                        }
                        break;
                    case ContentTypeOptions.ExternalColumn:
                        if (_metadataRow != null)
                        {
                            if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FileContentType))
                            {
                                // This local hides the _fileContentType field, so the name read
                                // from the metadata row is used only within this block and the
                                // field keeps its earlier value.
                                string _fileContentType = _metadataRow[_columnMappingSettings.MetadataSettings.FileContentType].ToString();
                                AddContentTypeInUsedList(_fileContentType, ContentTypeSource.LookupFile);
                                status = SetContentType(file, _fileContentType);
                            }
                            else
                            {
                                // A configured column missing from the metadata table becomes a
                                // status, which the alternate below can still rescue.
                                status = Constant.Literal.fileContentType + _columnMappingSettings.MetadataSettings.FileContentType + Constant.Literal.columnNotFound;
                            }
                        }
                        else
                        {
                            // With no metadata row loaded, the destination content type is cleared
                            // and the status says a row is required.
                            _destinationContentType = null;
                            status = Constant.Literal.WhenLookupMetadataIsSelectedRowMustNotBeNull;
                        }
                        break;
                }
                // The alternate is tried only when a column-mapping template is set. Otherwise a
                // non-empty status goes straight to the error branch, because isErrorBlunder is
                // still false.
                if (status != string.Empty && _columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    // When the alternate equals Constant.Literal._Default, ignoring case, no
                    // second assignment is tried. The status is replaced by the decision-to-leave
                    // message, which is stored without the error flag.
                    if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFileContentType, Constant.Literal._Default, StringComparison.InvariantCultureIgnoreCase))
                    {
                        AddContentTypeInUsedList(_columnMappingSettings.MetadataSettings.AlternateFileContentType, ContentTypeSource.Specific);
                        // If the alternate applies cleanly, the status becomes the
                        // unable-to-find-alias note and is stored as a plain description. If the
                        // alternate also fails, the original status is kept and marked as an
                        // error.
                        if (SetContentType(file, _columnMappingSettings.MetadataSettings.AlternateFileContentType) == string.Empty)
                        {
                            isErrorBlunder = true;
                            status = Constant.Literal.unableToFindContentTypeAlias + _columnMappingSettings.MetadataSettings.AlternateFileContentType + Constant.Literal.assignIt;

                        }
                        else
                        {
                            isErrorBlunder = false;
                        }
                    }
                    else
                    {
                        isErrorBlunder = true;
                        status = Constant.Literal.decisionToLeaveContentTypeUpdate;
                    }
                }
                if (status != string.Empty)
                {
                    // isErrorBlunder true clears the error flag and stores the text as is. False
                    // sets the flag and passes the text through AppendActionString with the
                    // content-type-assignment label.
                    if (isErrorBlunder)
                    {
                        _isContentTypeError = false;
                        _contentTypeErrorDescription = status;
                    }
                    else
                    {
                        _isContentTypeError = true;
                        _contentTypeErrorDescription = AppendActionString(Constant.Literal.contentTypeAssignment, status);
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, Constant.Literal.PerformContentTypeAssignment, exc.Message);
            }
        }
        /// <summary>
        /// Assign content type based on source file properties and destination list content types
        /// </summary>
        /// <param name="item">The destination item whose content type should be assigned.</param>
        private void AssignContentType(ISPItemWebRepository item)
        {
            bool isErrorBlunder = false;
            string status = string.Empty;
            try
            {
                // A destination list whose GetOrigntalVersion returns 108 takes a short path that
                // applies only an already set _fileContentType. The options below are never
                // consulted on this path.
                if (_destinationList.GetOrigntalVersion() == 108)
                {
                    if (_fileContentType != null)
                    {
                        AddContentTypeInUsedList(_fileContentType, ContentTypeSource.SharePoint);
                        status = SetContentType(item, _fileContentType);
                        // The returned status is discarded, so the error fields are never written
                        // on this path whatever SetContentType reported.
                        status = "";
                    }
                    else
                    {
                        // Without a name only a log entry is written, and _destinationContentType
                        // is left as it was.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, "{0} : {1}{2}", "Its metadata source is set to SourceMetadata and its associated content type could not found. Hence, default content type for this item is used", item.GetItemUrl(), "Error Occurred while Assigning SP Content Type.");
                    }
                }
                else
                {
                    // For any other version, the same options as the file overload decide the
                    // content type.
                    ContentTypeOptions typeOption = _columnMappingSettings.MetadataSettings.FileContentTypeOption;
                    switch (typeOption)
                    {
                        case ContentTypeOptions.DoNotImport:
                            if (_destinationList.ItemContentTypesCount() > 0)
                            {
                                _destinationContentType = _destinationList.GetDefaultContentType();
                            }
                            break;
                        case ContentTypeOptions.MapToExisting:
                            AddContentTypeInUsedList(_columnMappingSettings.MetadataSettings.FileContentType, ContentTypeSource.Specific);
                            status = SetContentType(item, _columnMappingSettings.MetadataSettings.FileContentType);
                            break;
                        case ContentTypeOptions.FromSource:
                            XPlicaField field = null;
                            if (_listCache.MappedSystemFields.TryGetValue(Constant.TableColumn.FileContentTypeSourceMetadataColumn, out field))
                            {
                                if (field != null)
                                {
                                    // The property is read under RpcText.GetRpcInternalName of the
                                    // field's internal name. There is no ContentTypeId fallback
                                    // here, so an unmapped or absent property leaves
                                    // _fileContentType as it was.
                                    if (_propertiesTable[RpcText.GetRpcInternalName(field.InternalName)] != null)
                                    {
                                        _fileContentType = _propertiesTable[RpcText.GetRpcInternalName(field.InternalName)].ToString();
                                    }
                                }
                            }
                            if (_fileContentType != null)
                            {
                                AddContentTypeInUsedList(_fileContentType, ContentTypeSource.SharePoint);
                                status = SetContentType(item, _fileContentType);
                            }
                            else
                            {
                                _destinationContentType = null;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, "{0} : {1}{2}", "Its metadata source is set to SourceMetadata and its associated content type could not found. Hence, default content type for this item is used", item.GetItemUrl(), "Error Occurred while Assigning SP Content Type.");
                            }
                            break;
                        case ContentTypeOptions.ExternalColumn:
                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FileContentType))
                                {
                                    // This local hides the _fileContentType field, so the field is
                                    // not updated from the metadata row.
                                    string _fileContentType = _metadataRow[_columnMappingSettings.MetadataSettings.FileContentType].ToString();
                                    AddContentTypeInUsedList(_fileContentType, ContentTypeSource.LookupFile);
                                    status = SetContentType(item, _fileContentType);
                                }
                                else
                                {
                                    status = Constant.Literal.fileContentType + _columnMappingSettings.MetadataSettings.FileContentType + Constant.Literal.columnNotFound;
                                }
                            }
                            else
                            {
                                _destinationContentType = null;
                                status = Constant.Literal.WhenLookupMetadataIsSelectedRowMustNotBeNull;
                            }
                            break;
                    }
                    if (status != string.Empty && _columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFileContentType, Constant.Literal._Default, StringComparison.InvariantCultureIgnoreCase))
                        {
                            AddContentTypeInUsedList(_columnMappingSettings.MetadataSettings.AlternateFileContentType, ContentTypeSource.Specific);
                            // In this overload, a clean alternate assignment stores the
                            // unable-to-find-alias text with the error flag set. A failed one
                            // keeps the original status with the error flag cleared.
                            if (SetContentType(item, _columnMappingSettings.MetadataSettings.AlternateFileContentType) == string.Empty)
                            {
                                isErrorBlunder = false;
                                status = Constant.Literal.unableToFindContentTypeAlias + _columnMappingSettings.MetadataSettings.AlternateFileContentType + Constant.Literal.assignIt;

                            }
                            else
                            {
                                isErrorBlunder = true;
                            }
                        }
                        else
                        {
                            // A _Default alternate skips the second attempt and records the
                            // decision-to-leave message without the error flag.
                            isErrorBlunder = true;
                            status = Constant.Literal.decisionToLeaveContentTypeUpdate;
                        }
                    }
                    if (status != string.Empty)
                    {
                        if (isErrorBlunder)
                        {
                            _isContentTypeError = false;
                            _contentTypeErrorDescription = status;
                        }
                        else
                        {
                            _isContentTypeError = true;
                            _contentTypeErrorDescription = AppendActionString(Constant.Literal.contentTypeAssignment, status);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, Constant.Literal.PerformContentTypeAssignment, exc.Message);
            }
        }
        /// <summary>
        /// Assign content type based on source Folder properties and destination list content types
        /// </summary>
        /// <param name="targetFolder">The destination folder whose content type should be assigned.</param>
        /// <param name="sourceFolder">The source folder whose properties are read.</param>
        private void AssignContentType(ISPFolderWebRepository targetFolder, ISPFolderWebRepository sourceFolder)
        {
            bool isErrorBlunder = false;
            string status = string.Empty;

            try
            {
                // Folders use the folder option and folder settings; properties are read from
                // sourceFolder, and the result is applied to targetFolder.
                ContentTypeOptions typeOption = _columnMappingSettings.MetadataSettings.FolderContentTypeOption;
                switch (typeOption)
                {
                    // DoNotImport clears _destinationContentType outright instead of taking the
                    // list default.
                    case ContentTypeOptions.DoNotImport:
                        _destinationContentType = null;
                        break;
                    case ContentTypeOptions.MapToExisting:
                        AddContentTypeInUsedList(_columnMappingSettings.MetadataSettings.FolderContentType, ContentTypeSource.Specific);
                        status = SetContentType(targetFolder, _columnMappingSettings.MetadataSettings.FolderContentType);
                        break;
                    case ContentTypeOptions.FromSource:
                        // Without source properties the lookup is skipped, and any
                        // _folderContentType left from an earlier call is used as is.
                        if (sourceFolder.Properties != null)
                        {
                            XPlicaField field = null;
                            // When the folder source column is mapped, only that property is
                            // consulted. The ContentType and ContentTypeId fallbacks run only when
                            // it is not mapped.
                            if (_listCache.MappedSystemFields.TryGetValue(Constant.TableColumn.FolderContentTypeSourceMetadataColumn, out field))
                            {
                                if (field != null && sourceFolder.Properties[field.InternalName] != null)
                                {
                                    _folderContentType = sourceFolder.Properties[field.InternalName].ToString();
                                }
                            }
                            else
                            {
                                if (sourceFolder.Properties[Constant.TableColumn.ContentType] != null)
                                {
                                    _folderContentType = sourceFolder.Properties[Constant.TableColumn.ContentType].ToString();
                                }
                                else if (sourceFolder.Properties[Constant.TableColumn.ContentTypeId] != null)
                                {
                                    string _folderContentTypeId = sourceFolder.Properties[Constant.TableColumn.ContentTypeId].ToString();
                                    // Any failure while resolving the ID, including a null result
                                    // from GetContentTypeById, is caught here and logged.
                                    // _folderContentType is left null, so the method goes on to
                                    // the not-found branch.
                                    try
                                    {
                                        _folderContentType = _sourceList.GetContentTypeById(_folderContentTypeId).ContentTypeName;
                                    }
                                    catch (Exception exc)
                                    {
                                        _folderContentType = null;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, Constant.Literal.AddContentType, exc.Message);

                                    }

                                }
                            }
                        }
                        if (_folderContentType != null)
                        {
                            AddContentTypeInUsedList(_folderContentType, ContentTypeSource.SharePoint);
                            status = SetContentType(targetFolder, _folderContentType);
                        }
                        else
                        {
                            _destinationContentType = null;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, "{0} : {1}{2}", "Its metadata source is set to SourceMetadata and its associated content type could not found. Hence, default content type for this item is used", targetFolder.GetItemUrl(), "Error Occurred while Assigning SP Folder Content Type.");
                        }
                        break;
                    case ContentTypeOptions.ExternalColumn:
                        if (_metadataRow != null)
                        {
                            if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FolderContentType))
                            {
                                // Here the name from the metadata row is stored in the
                                // _folderContentType field itself, so it carries over to later
                                // calls.
                                _folderContentType = _metadataRow[_columnMappingSettings.MetadataSettings.FolderContentType].ToString();
                                AddContentTypeInUsedList(_folderContentType, ContentTypeSource.LookupFile);
                                status = SetContentType(targetFolder, _folderContentType);
                            }
                            else
                            {
                                status = Constant.Literal.fileContentType + _columnMappingSettings.MetadataSettings.FolderContentType + Constant.Literal.columnNotFound;
                            }
                        }
                        else
                        {
                            status = Constant.Literal.WhenLookupMetadataIsSelectedFileMustNotBeNull;
                            _destinationContentType = null;
                        }
                        break;
                }
                if (status != string.Empty && _columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFolderContentType, Constant.Literal._Default, StringComparison.InvariantCultureIgnoreCase))
                    {
                        AddContentTypeInUsedList(_columnMappingSettings.MetadataSettings.AlternateFolderContentType, ContentTypeSource.Specific);
                        // A clean alternate assignment also sets _isContentTypeWarningOnly and
                        // stores the unable-to-find-alias text without the error flag. A failed
                        // one keeps the original status as an error.
                        if (SetContentType(targetFolder, _columnMappingSettings.MetadataSettings.AlternateFolderContentType) == string.Empty)
                        {
                            status = Constant.Literal.unableToFindContentTypeAlias + _columnMappingSettings.MetadataSettings.AlternateFolderContentType + Constant.Literal.assignIt;
                            _isContentTypeWarningOnly = true;
                            isErrorBlunder = true;
                        }
                        else
                        {
                            isErrorBlunder = false;
                        }
                    }
                    else
                    {
                        isErrorBlunder = true;
                        status = Constant.Literal.decisionToLeaveContentTypeUpdate;
                    }
                }
                // IsNullOrEmpty also passes over a null status, leaving the error fields
                // untouched.
                if (!string.IsNullOrEmpty(status))
                {
                    if (isErrorBlunder)
                    {
                        _isContentTypeError = false;
                        _contentTypeErrorDescription = status;
                    }
                    else
                    {
                        _isContentTypeError = true;
                        _contentTypeErrorDescription = AppendActionString(Constant.Literal.contentTypeAssignment, status);
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, Constant.Literal.AssignContentTypeIssue, exc.Message);
            }
        }

        /// <summary>
        /// Checkin comments will be gathered from source files/folders and will be set for destination file
        /// </summary>
        private void GatherSourceCheckInComments()
        {
            try
            {
                // The CheckInComments setting serves as a column name for
                // FromExternalReferenceFile and as the comment text itself for Specified.
                Model.CheckInCommentOptions asignedValue = _taskSettings.FileOptions.CheckInCommentOption;
                switch (asignedValue)
                {
                    case Model.CheckInCommentOptions.DoNotMigrate:
                        _fileCheckInComment = "";
                        break;
                    case Model.CheckInCommentOptions.FromExternalReferenceFile:
                        // _metadataRow must be loaded. A null row or a missing column throws, is
                        // logged, and leaves _fileCheckInComment unchanged.
                        _fileCheckInComment = _metadataRow[_taskSettings.FileOptions.CheckInComments].ToString();
                        break;
                    case Model.CheckInCommentOptions.Specified:
                        _fileCheckInComment = _taskSettings.FileOptions.CheckInComments;
                        _fileCheckInComment = GetCheckInComments(_fileCheckInComment, false);
                        break;
                    case Model.CheckInCommentOptions.FromSource:
                        XPlicaField field = null;
                        // With the column mapped, an absent property leaves the comment unchanged.
                        // Without a mapping, the current comment is passed through
                        // GetCheckInComments again.
                        if (_listCache.MappedSystemFields.TryGetValue(Constant.TableColumn.CheckInCommentSourceMetadataColumn, out field))
                        {
                            if (field != null && _propertiesTable[RpcText.GetRpcInternalName(field.InternalName)] != null)
                            {
                                _fileCheckInComment = GetCheckInComments(_propertiesTable[RpcText.GetRpcInternalName(field.InternalName)].ToString(), false);
                            }
                        }
                        else
                        {
                            _fileCheckInComment = GetCheckInComments(_fileCheckInComment, false);
                        }
                        break;
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.TableColumn.taskRunnerCore, Constant.Literal.InvalidCheckinComments, exc.Message);
            }
        }

        /// <summary>
        /// Sets _fileApproverComments from FileApproverCommentsOption and copies it into
        /// _contentApprovalStatusComment. There is no try/catch, so exceptions from the property
        /// lookup reach the caller. Options other than DoNotImport and FromSource keep the previous
        /// comment.
        /// </summary>
        private void SetFileApproverComments()
        {
            ApproverCommentOptions asignedValue = _columnMappingSettings.MetadataSettings.FileApproverCommentsOption;
            switch (asignedValue)
            {
                case ApproverCommentOptions.DoNotImport:
                    _fileApproverComments = "";
                    break;
                case ApproverCommentOptions.FromSource:
                    XPlicaField field = null;
                    // A mapped column is read from _propertiesTable under its RPC internal name,
                    // and an absent property keeps the previous comment. Without a mapping, the
                    // current comment is passed through GetApproverComments.
                    if (_listCache.MappedSystemFields.TryGetValue(Constant.TableColumn.FileApproverCommentMetadataColumn, out field))
                    {
                        if (field != null && _propertiesTable[RpcText.GetRpcInternalName(field.InternalName)] != null)
                        {
                            _fileApproverComments = _propertiesTable[RpcText.GetRpcInternalName(field.InternalName)].ToString();
                        }
                    }
                    else
                    {
                        _fileApproverComments = GetApproverComments(_fileApproverComments, false);
                    }
                    break;
            }
            // The copy runs for every option, so after this call the approval-status comment
            // matches the file comment.
            _contentApprovalStatusComment = _fileApproverComments;
        }
        /// <summary>
        /// Folder counterpart of SetFileApproverComments, with the same mapped and unmapped
        /// handling for FromSource. Every other option clears the comment through the default
        /// branch, and the result is copied into _contentApprovalStatusComment.
        /// </summary>
        private void SetFolderApproverComments()
        {
            ApproverCommentOptions asignedValue = _columnMappingSettings.MetadataSettings.FolderApproverCommentsOption;
            switch (asignedValue)
            {
                case ApproverCommentOptions.FromSource:
                    XPlicaField field = null;
                    if (_listCache.MappedSystemFields.TryGetValue(Constant.TableColumn.FolderApproverCommentMetadataColumn, out field))
                    {
                        // The value is read from _propertiesTable, the same table used for files
                        // and items, so that table has to hold the current folder's properties.
                        if (field != null && _propertiesTable[RpcText.GetRpcInternalName(field.InternalName)] != null)
                        {
                            _folderApproveComments = _propertiesTable[RpcText.GetRpcInternalName(field.InternalName)].ToString();
                        }
                        
                    }
                    else
                    {
                        _folderApproveComments = GetApproverComments(_folderApproveComments, false);
                    }
                    break;
                default:
                    _folderApproveComments = "";
                    break;
            }
            _contentApprovalStatusComment = _folderApproveComments;
        }
        #endregion
    }
}

/*
 * Resolves the created-by and modified-by users and the content type for an item being imported
 * into the destination list. It also renames folders and resets per-folder state. SetSystemUsers
 * handles each user role in its own block. Each block tries the configured source first, then an
 * alternate user, then the user-mapping template, then the domain-mapping template, and records
 * the outcome as a warning or an error in shared fields. AssignContentType picks a content type
 * name according to the folder or file option and hands it to SetContentType, which checks the
 * name and writes the fields. The methods share _haswarning, _metadataRow/_metadataTable and the
 * error-description fields; InitializeFolder clears several of these, including _metadataRow.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Fills the created-by and modified-by values for one item. The two roles are handled by
        /// separate blocks, and each runs only when its import flag is set. Every failed step
        /// leaves text in a local result. The fallbacks run only while result is non-empty, and a
        /// fallback that succeeds clears it or turns it into a warning. The user ID is written to
        /// the item only for new items, and only when some lookup returned a positive ID.
        /// </summary>
        private void SetSystemUsers(ImportListItem item)
        {
            // Resets the created-by error fields first, so that an error from the previous item
            // does not stay on this one.
            if (_taskSettings.Metadata.ImportFileCreatedBy)
            {
                string result = "";
                int Id = 0;
                string UserFieldsInAlternateID = string.Empty;
                // _haswarning is shared with the modified-by block and with AssignContentType.
                // Each of them resets it before use, so a warning raised here does not decide how
                // their messages are classified.
                _haswarning = false;
                string encodedFileCreatedby = "";
                _isCreatedByError = false;
                _createdByErrorDescription = "";
                // A non-empty status result skips every lookup and mapping. It is recorded as a
                // created-by error in the else branch at the end of this block.
                result = CheckServiceStatusForSystemUser(true, true);

                if (string.IsNullOrEmpty(result))
                {
                    // Picks where the created-by name comes from. DoNotUpdate sets no ID, so Id
                    // stays 0 and nothing is written to the item later.
                    switch (_taskSettings.Metadata.FileCreatedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.DoNotUpdate:
                            _fileCreatedBy = "";
                            break;

                        case MetadataSystemUserUpdateOptions.Static:
                            _fileCreatedBy = _taskSettings.Metadata.FileCreatedBy;
                            _fileCreatedById = _destinationList.GetUserID(_fileCreatedBy, UserIDQueryType.SharePointRemotingUserName, out _fileCreatedByLoginName);

                            // Any positive number counts as a resolved user. Zero or a negative
                            // value turns into an error text, which starts the fallback chain
                            // below.
                            Id = Convert.ToInt32(_fileCreatedById);

                            if (Id <= 0)
                            {
                                result = Resources.FileCreatedUserID + StringFormat.Quotes(_fileCreatedBy);
                            }

                            break;

                        case MetadataSystemUserUpdateOptions.Metadata:

                            // With no metadata row, result stays empty and Id stays 0. No error is
                            // recorded and the field is not written.
                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FileCreatedBy))
                                {
                                    // The column named by the FileCreatedBy setting supplies the
                                    // source user name for this item.
                                    _fileCreatedBy = _metadataRow[_taskSettings.Metadata.FileCreatedBy].ToString();
                                }
                                else
                                {
                                    result = Resources.LookupColumn + _taskSettings.Metadata.FileCreatedBy + Resources.DoesNotExistInLookupFile;
                                }

                                // The lookup runs only when the column is there.
                                if (string.IsNullOrEmpty(result))
                                {
                                    _fileCreatedById = _destinationList.GetUserID(_fileCreatedBy, UserIDQueryType.SharePointRemotingUserName, out _fileCreatedByLoginName);

                                    Id = Convert.ToInt32(_fileCreatedById);

                                    if (Id <= 0)
                                    {
                                        result = Resources.DestinationFileCreatedUserID + StringFormat.Quotes(_fileCreatedBy);
                                    }
                                }
                            }
                            break;

                        default:
                            result = Resources.Unknown + _taskSettings.Metadata.FileCreatedByOptions.ToString() + Resources.SortedByCreatedBy;
                            break;
                    }
                    // Keeps the source user name for the user and domain mappings below, which
                    // match against the original name and not against the alternate.
                    encodedFileCreatedby = _fileCreatedBy;

                    // The fallback chain runs only on failure, only when mapping settings exist,
                    // and only for Import tasks.
                    if (!string.IsNullOrEmpty(result))
                    {
                        if (_mappingSettings != null)
                        {
                            if (_taskType == ImportTaskType.Import)
                            {
                                // When the alternate setting equals Constants._UserName, no lookup
                                // is made. A warning naming _userName is recorded instead, and the
                                // created-by ID keeps whatever the earlier lookup returned.
                                if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFileCreatedBy, Constants._UserName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // Overwrites the created-by ID with the alternate user's ID.
                                    // If that ID is positive, it is the value written to a new
                                    // item at the end.
                                    _fileCreatedById = _destinationList.GetUserID(_mappingSettings.MetadataSettings.AlternateFileCreatedBy, UserIDQueryType.SharePointRemotingUserName, out _fileCreatedByLoginName);
                                    Id = Convert.ToInt32(_fileCreatedById);

                                    if (Id <= 0)
                                    {
                                        UserFieldsInAlternateID = Resources.AlternateFileCreatedUserID + StringFormat.Quotes(_mappingSettings.MetadataSettings.AlternateFileCreatedBy);
                                    }

                                    // UserFieldsInAlternateID serves only as a flag. When it is
                                    // empty the alternate resolved, result becomes a warning, and
                                    // both mappings below are skipped.
                                    if (string.IsNullOrEmpty(UserFieldsInAlternateID))
                                    {

                                        result = Resources.AlternateUserName + _mappingSettings.MetadataSettings.AlternateFileCreatedBy + Resources.IsValid;
                                        _haswarning = true;
                                    }
                                    else
                                    {
                                        // The alternate failed as well, so result holds an error
                                        // and _haswarning stays false, which lets the user mapping
                                        // run.
                                        result = Resources.DestinationFileCreated + _mappingSettings.MetadataSettings.FileCreatedBy + Resources.IsNotValidLabel + _mappingSettings.MetadataSettings.AlternateFileCreatedBy + Resources.IsNotValid;
                                    }
                                }
                                else
                                {
                                    _haswarning = true;
                                    result = Resources.AlternateUserName + _userName + Resources.IsValid;
                                }

                                // A successful mapping clears result, so the domain mapping below
                                // does not run and no error text is recorded.
                                if (!string.IsNullOrEmpty(result) && !_haswarning)
                                {
                                    // Loads the user-mapping template named in the lookup
                                    // settings, and its user list. This happens each time the
                                    // fallback is reached.
                                    _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                                    List<MappingUsers> userList = _permissionMappingSettings.PermissionsMapping.UsersList;
                                    string strUserName = string.Empty;

                                    foreach (MappingUsers mUser in userList)
                                    {
                                        // The first entry whose Source equals the original name,
                                        // ignoring case, supplies the destination name. Later
                                        // entries are not checked.
                                        if (string.Equals(mUser.Source, encodedFileCreatedby, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            strUserName = mUser.Destination;
                                            break;
                                        }
                                    }
                                    if (!string.IsNullOrEmpty(strUserName))
                                    {
                                        _fileCreatedById = _destinationList.GetUserID(strUserName, UserIDQueryType.SharePointRemotingUserName, out _fileCreatedByLoginName);
                                        Id = Convert.ToInt32(_fileCreatedById);
                                        // Only a positive ID clears result. An empty result also
                                        // keeps the domain mapping from running and counts as
                                        // success later.
                                        if (Id > 0)
                                        {
                                            result = string.Empty;
                                        }
                                    }
                                    // If no entry matched, or the match did not resolve, Id still
                                    // holds the failed alternate value. The earlier message is
                                    // then replaced with the no-permission text.
                                    if (Id <= 0)
                                    {
                                        result = Resources.DestinationFileCreated + encodedFileCreatedby + Resources.ErrorNoPermissionToImport;
                                    }
                                }

                                // Domain mapping is the last fallback and runs only when the user
                                // mapping left an error.
                                if (!string.IsNullOrEmpty(result) && !_haswarning)
                                {
                                    _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                                    List<MappingDomains> DomainList = _permissionMappingSettings.PermissionsMapping.DomainsList;
                                    string strUserName = string.Empty;
                                    NTFSAttributeReader ntfsAttribute = new NTFSAttributeReader();
                                    // The source name is split into a domain part and an account
                                    // part. The domain part is matched against the template, and
                                    // the account part is used to build the destination login.
                                    string sourceDomainName = ntfsAttribute.GetUserDomain(encodedFileCreatedby);
                                    string samAccountName = ntfsAttribute.GetUserName(encodedFileCreatedby);
                                    foreach (MappingDomains mDomain in DomainList)
                                    {
                                        // One Source can list several domains separated by commas,
                                        // and each is trimmed and compared ignoring case. For
                                        // example, a Source of "OLDDOM, LEGACY" matches the domain
                                        // "legacy".
                                        string[] sourceDomainNames = mDomain.Source.Split(',');

                                        foreach (string SourceName in sourceDomainNames)
                                        {
                                            if (string.Equals(SourceName.Trim(), sourceDomainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (mDomain.Destination.Contains(@"\"))
                                                {
                                                    strUserName = samAccountName + @"@" + mDomain.Destination;
                                                }
                                                else
                                                {
                                                    strUserName = mDomain.Destination + @"\" + samAccountName;
                                                }
                                                // This break leaves only the inner loop, so the
                                                // outer loop keeps going. If a later domain entry
                                                // also matches, its name replaces this one: the last
                                                // match wins.
                                                break;
                                            }
                                        }
                                    }

                                    if (!string.IsNullOrEmpty(strUserName))
                                    {
                                        _fileCreatedById = _destinationList.GetUserID(strUserName, UserIDQueryType.SharePointRemotingUserName, out _fileCreatedByLoginName);
                                        Id = Convert.ToInt32(_fileCreatedById);
                                        if (Id > 0)
                                        {
                                            result = string.Empty;
                                        }
                                    }
                                    // If no domain matched, or the mapped login did not resolve,
                                    // the final message is the no-permission text.
                                    if (Id <= 0)
                                    {
                                        result = Resources.DestinationFileCreated + encodedFileCreatedby + Resources.ErrorNoPermissionToImport;
                                    }
                                }
                            }
                        }
                    }

                    // A warning is stored as plain text and does not set the error flag. Any other
                    // remaining text is prefixed with the created-by label and marks the item as
                    // having a created-by error.
                    if (!string.IsNullOrEmpty(result))
                    {
                        if (_haswarning)
                        {
                            _createdByErrorDescription = result;
                        }
                        else
                        {
                            _createdByErrorDescription = AppendActionString(Resources.FileCreatedByErrorLabel, result);
                            _isCreatedByError = true;
                        }
                    }

                    // Existing items never have the created-by field written here. Only items with
                    // TaskExecuteType.New do.
                    if (item.TaskExecuteType == TaskExecuteType.New)
                    {
                        ImportField fileCreatedBy = _destinationList.GetFieldInfoByName(Constants._FileCreatedBy);

                        // Both halves of this condition reduce to Id > 0, so the value is written
                        // only when a lookup resolved a positive ID. An unresolved or skipped
                        // created-by, for example with DoNotUpdate or no metadata row, is never
                        // written.
                        if ((string.IsNullOrEmpty(result) && ((Id > 0))) || Id > 0)
                        {
                            item.AssignValue(fileCreatedBy, _fileCreatedById);
                        }
                    }
                }
                else
                {
                    _isCreatedByError = true;
                    _createdByErrorDescription = AppendActionString(Resources.FileCreatedByErrorLabel, result);
                }
            }


            // Follows the same steps as the created-by block, using the modified-by settings,
            // fields and resource texts. It also has two extra options that take the ID from the
            // item itself.
            if (_taskSettings.Metadata.ImportFileModifiedBy)
            {
                string result = "";
                int Id = 0;
                string UserFieldsInAlternateID = string.Empty;
                _haswarning = false;
                string encodedFileModifiedby = "";

                _isModifiedByError = false;
                _modifiedByErrorDescription = "";
                // The second argument is false here and true in the created-by block. A non-empty
                // result goes straight to the modified-by error in the else branch below.
                result = CheckServiceStatusForSystemUser(true, false);

                if (string.IsNullOrEmpty(result))
                {
                    switch (_taskSettings.Metadata.FileModifiedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.DoNotUpdate:
                            _fileModifiedBy = "";
                            break;

                        case MetadataSystemUserUpdateOptions.Static:
                            _fileModifiedBy = _taskSettings.Metadata.FileModifiedBy;
                            _fileModifiedById = _destinationList.GetUserID(_fileModifiedBy, UserIDQueryType.SharePointRemotingUserName, out _fileModifiedByLoginName);
                            Id = Convert.ToInt32(_fileModifiedById);

                            if (Id <= 0)
                            {
                                result = Resources.FileModifiedUserID + StringFormat.Quotes(_fileModifiedBy);
                            }
                            break;

                        case MetadataSystemUserUpdateOptions.Metadata:

                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FileModifiedBy))
                                {
                                    _fileModifiedBy = _metadataRow[_taskSettings.Metadata.FileModifiedBy].ToString();
                                }
                                else
                                {
                                    result = Resources.LookupColumn + _taskSettings.Metadata.FileModifiedBy + Resources.DoesNotExistInLookupFile;
                                }

                                if (string.IsNullOrEmpty(result))
                                {
                                    _fileModifiedById = _destinationList.GetUserID(_fileModifiedBy, UserIDQueryType.SharePointRemotingUserName, out _fileModifiedByLoginName);
                                    Id = Convert.ToInt32(_fileModifiedById);

                                    if (Id <= 0)
                                    {
                                        result = Resources.FileModifiedUserID + StringFormat.Quotes(_fileModifiedBy);
                                    }
                                }
                            }
                            break;

                        // Both options read the ID already on the item, ModifiedById, and make no
                        // lookup against the destination list.
                        case MetadataSystemUserUpdateOptions.SourceCreated:
                        case MetadataSystemUserUpdateOptions.SourceModified:
                            _fileModifiedById = item.ModifiedById.ToString();
                            Id = Convert.ToInt32(_fileModifiedById);
                            if (Id <= 0)
                            {
                                result = Resources.FileModifiedUserID + StringFormat.Quotes(_fileModifiedBy);
                            }

                            break;
                        default:
                            result = Resources.Unknown + _taskSettings.Metadata.FileModifiedByOptions.ToString() + Resources.SortedByModifiedBy;
                            break;
                    }

                    // Keeps the source name so that the user and domain mappings below match
                    // against the name read above and not the alternate.
                    encodedFileModifiedby = _fileModifiedBy;

                    // As for created-by, the fallbacks run only after a failure, only with mapping
                    // settings, and only for Import tasks.
                    if (!string.IsNullOrEmpty(result))
                    {
                        if (_mappingSettings != null)
                        {
                            if (_taskType == ImportTaskType.Import)
                            {
                                if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFileModifiedBy, Constants._UserName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    _fileModifiedById = _destinationList.GetUserID(_mappingSettings.MetadataSettings.AlternateFileModifiedBy, UserIDQueryType.SharePointRemotingUserName, out _fileModifiedByLoginName);
                                    Id = Convert.ToInt32(_fileModifiedById);
                                    if (Id <= 0)
                                    {
                                        UserFieldsInAlternateID = Resources.AlternateFileModifiedUserID + StringFormat.Quotes(_mappingSettings.MetadataSettings.AlternateFileModifiedBy);
                                    }

                                    // If the alternate modified-by user resolved, its ID is kept
                                    // and the message becomes a warning. The user and domain
                                    // mappings below are then skipped.
                                    if (string.IsNullOrEmpty(UserFieldsInAlternateID))
                                    {
                                        result = Resources.AlternateUserName + _mappingSettings.MetadataSettings.AlternateFileModifiedBy + Resources.IsValidModifiedByLabel;
                                        _haswarning = true;
                                    }
                                    else
                                    {
                                        result = Resources.DestinationFileModifiedLabel + _mappingSettings.MetadataSettings.FileModifiedBy + Resources.IsNotValidLabel + _mappingSettings.MetadataSettings.AlternateFileModifiedBy + Resources.IsNotValidModifiedByLabel;
                                    }
                                }
                                else
                                {
                                    _haswarning = true;
                                    result = Resources.AlternateUserName + _userName + Resources.IsValidModifiedByLabel;
                                }

                                // A mapping success clears result, so the domain mapping does not
                                // run after a user-mapping match.
                                if (!string.IsNullOrEmpty(result) && !_haswarning)
                                {
                                    _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                                    List<MappingUsers> userList = _permissionMappingSettings.PermissionsMapping.UsersList;
                                    string strUserName = string.Empty;
                                    foreach (MappingUsers mUser in userList)
                                    {
                                        if (string.Equals(mUser.Source, encodedFileModifiedby, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            strUserName = mUser.Destination;
                                            break;
                                        }
                                    }

                                    if (!string.IsNullOrEmpty(strUserName))
                                    {
                                        _fileModifiedById = _destinationList.GetUserID(strUserName, UserIDQueryType.SharePointRemotingUserName, out _fileModifiedByLoginName);
                                        Id = Convert.ToInt32(_fileModifiedById);
                                        if (Id > 0)
                                        {
                                            result = string.Empty;
                                        }
                                    }
                                    if (Id <= 0)
                                    {
                                        result = Resources.DestinationFileModifiedLabel + encodedFileModifiedby + Resources.ErrorNoPermissionToImport;
                                    }
                                }

                                // Tries the domain-mapping template when the user mapping left an
                                // error. The login is built the same way as for created-by, and
                                // the last matching entry wins.
                                if (!string.IsNullOrEmpty(result) && !_haswarning)
                                {
                                    _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                                    List<MappingDomains> DomainList = _permissionMappingSettings.PermissionsMapping.DomainsList;
                                    string strUserName = string.Empty;

                                    NTFSAttributeReader ntfsAttribute = new NTFSAttributeReader();
                                    string sourceDomainName = ntfsAttribute.GetUserDomain(encodedFileModifiedby);
                                    string samAccountName = ntfsAttribute.GetUserName(encodedFileModifiedby);
                                    foreach (MappingDomains mDomain in DomainList)
                                    {
                                        string[] sourceDomainNames = mDomain.Source.Split(',');

                                        foreach (string SourceName in sourceDomainNames)
                                        {
                                            if (string.Equals(SourceName.Trim(), sourceDomainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (mDomain.Destination.Contains(@"\"))
                                                {
                                                    strUserName = samAccountName + @"@" + mDomain.Destination;
                                                }
                                                else
                                                {
                                                    strUserName = mDomain.Destination + @"\" + samAccountName;
                                                }
                                                break;
                                            }
                                        }
                                    }
                                    if (!string.IsNullOrEmpty(strUserName))
                                    {
                                        _fileModifiedById = _destinationList.GetUserID(strUserName, UserIDQueryType.SharePointRemotingUserName, out _fileModifiedByLoginName);
                                        Id = Convert.ToInt32(_fileModifiedById);
                                        if (Id > 0)
                                        {
                                            result = string.Empty;
                                        }
                                    }
                                    if (Id <= 0)
                                    {
                                        result = Resources.DestinationFileModifiedLabel + encodedFileModifiedby + Resources.ErrorNoPermissionToImport;
                                    }
                                }
                            }
                        }
                    }

                    // A warning is stored without the label or the flag. An error gets the
                    // modified-by label and sets _isModifiedByError.
                    if (!string.IsNullOrEmpty(result))
                    {
                        if (_haswarning)
                        {
                            _modifiedByErrorDescription = result;
                        }
                        else
                        {
                            _modifiedByErrorDescription = AppendActionString(Resources.FileModifiedByErrorLabel, result);
                            _isModifiedByError = true;
                        }
                    }

                    // Writes the modified-by ID only for new items, and only when Id is positive.
                    // The return ends the method after the write.
                    if (item.TaskExecuteType == TaskExecuteType.New)
                    {
                        ImportField fileModifiedBy = _destinationList.GetFieldInfoByName(Constants._FileModifiedBy);
                        if ((string.IsNullOrEmpty(result) && (Id > 0)) || Id > 0)
                        {
                            item.AssignValue(fileModifiedBy, _fileModifiedById);
                            return;
                        }
                    }
                }
                else
                {
                    _isModifiedByError = true;
                    _modifiedByErrorDescription = AppendActionString(Resources.FileModifiedByErrorLabel, result);
                }
            }
        }

        /// <summary>
        /// Chooses and applies a content type for one folder or file. The Function and Metadata
        /// options produce a name, and SetContentType checks it and writes the content type fields.
        /// An empty description from SetContentType means success. Folders can fall back to an
        /// alternate content type on Import tasks. Any error still remaining is prefixed with a
        /// label and sets _isContentTypeError. An exception is logged and not rethrown, so the
        /// flags keep whatever values they held when it was thrown.
        /// </summary>
        private void AssignContentType(ImportListItem item, bool isFolderItem)
        {
            string contentTypeId = "";
            // Clears the shared warning flag and the content type error state, so nothing from the
            // user blocks or the previous item affects how this result is classified.
            _haswarning = false;
            _isContentTypeError = false;
            _contentTypeErrorDescription = "";
            try
            {

                if (isFolderItem)
                {
                    switch (_taskSettings.Metadata.FolderContentTypeOption)
                    {
                        case MetadataContentTypeOptions.SourceContentType:

                            // The source content type is taken only when the destination list has
                            // a folder path. Otherwise _destinationContentType keeps its current
                            // value and no error is recorded.
                            if (_destinationList.FolderPath.Length > 0)
                            {
                                _destinationContentType = _destinationList.GetSourceContentType();
                            }

                            break;
                        case MetadataContentTypeOptions.Function:
                            // Evaluate computes the content type name from the configured
                            // expression and the current metadata row. Its message is kept in
                            // _FunctionerrorMessage so it can be added to any error below.
                            contentTypeId = Evaluate(_taskSettings.Metadata.FolderContentType, _metadataRow, out _FunctionerrorMessage);
                            // Records the evaluated name and where it came from before it is
                            // applied, whether or not SetContentType accepts it.
                            AddContentTypeInUsedList(contentTypeId, ContentTypeSource.Function);

                            _contentTypeErrorDescription = SetContentType(item, contentTypeId, isFolderItem);
                            // Only an error from SetContentType is rebuilt through this format,
                            // so a content type that was set leaves the description empty.
                            if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                                _contentTypeErrorDescription = string.Format(Resources.ErrorLabel, _contentTypeErrorDescription, _FunctionerrorMessage);
                            break;

                        case MetadataContentTypeOptions.Metadata:
                            // A missing metadata row clears _destinationContentType without an
                            // error. A row without the configured column gives a lookup-column
                            // error, which can start the alternate fallback.
                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FolderContentType))
                                {
                                    _folderContentType = _metadataRow[_taskSettings.Metadata.FolderContentType].ToString();
                                    AddContentTypeInUsedList(_folderContentType, ContentTypeSource.LookupFile);

                                    _contentTypeErrorDescription = SetContentType(item, _folderContentType, isFolderItem);
                                }
                                else
                                {
                                    _contentTypeErrorDescription = Resources.LookupColumn + _taskSettings.Metadata.FolderContentType + Resources.DoesNotExistInLookupFile;
                                }
                            }
                            else
                            {
                                _destinationContentType = null;
                            }
                            break;

                        default:
                            // An option that none of the cases handle leaves an error text, so the
                            // alternate fallback below is attempted.
                            _contentTypeErrorDescription = Resources.UnknownContentTypeOption + _taskSettings.Metadata.FolderContentTypeOption.ToString() + Resources.FolderSortedByContentType;
                            break;
                    }

                    // The fallback needs an error, mapping settings and an Import task. Without
                    // all three, the error goes unchanged to the final check.
                    if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                    {
                        if (_mappingSettings != null)
                        {
                            if (_taskType == ImportTaskType.Import)
                            {
                                // When the alternate equals Constants._UserName, nothing is
                                // applied and a fixed warning is recorded. The item keeps whatever
                                // content type fields were set before.
                                if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFolderContentType, Constants._UserName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    string strAlternateContentType = _mappingSettings.MetadataSettings.AlternateFolderContentType;

                                    AddContentTypeInUsedList(strAlternateContentType, ContentTypeSource.LookupFile);

                                    // Retries with the alternate folder content type. If it is
                                    // accepted, the description is replaced by a warning. If it is
                                    // rejected, SetContentType's error for the alternate name
                                    // replaces the original error.
                                    _contentTypeErrorDescription = SetContentType(item, strAlternateContentType, isFolderItem);

                                    if (string.IsNullOrEmpty(_contentTypeErrorDescription))
                                    {
                                        _haswarning = true;
                                        _contentTypeErrorDescription = Resources.AlternateUserName + _mappingSettings.MetadataSettings.AlternateFileContentType + Resources.IsValidLabel;
                                    }
                                }
                                else
                                {
                                    _haswarning = true;
                                    _contentTypeErrorDescription = Resources.AlternateContentTypeDestinationNameIsValid;
                                }
                            }
                        }
                    }

                    // Only a non-warning message is turned into an error. A warning is left as
                    // plain text in the description.
                    if ((!string.IsNullOrEmpty(_contentTypeErrorDescription)) && (!_haswarning))
                    {
                        _contentTypeErrorDescription = AppendActionString(Resources.FolderContentType, _contentTypeErrorDescription);
                        _isContentTypeError = true;
                    }
                }
                else
                {
                    // Files go through the same options as folders, but without the used-list
                    // recording for Function and Metadata and without an alternate fallback.
                    switch (_taskSettings.Metadata.FileContentTypeOption)
                    {
                        case MetadataContentTypeOptions.SourceContentType:

                            if (_destinationList.FolderPath.Length > 0)
                            {
                                _destinationContentType = _destinationList.GetSourceContentType();
                            }
                            break;

                        case MetadataContentTypeOptions.Function:
                            string value = Evaluate(_taskSettings.Metadata.FileContentType, _metadataRow, out _FunctionerrorMessage);
                            _contentTypeErrorDescription = SetContentType(item, value, isFolderItem);
                            if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                                _contentTypeErrorDescription = string.Format(Resources.ErrorLabel, _contentTypeErrorDescription, _FunctionerrorMessage);
                            break;

                        case MetadataContentTypeOptions.Metadata:
                            if (_metadataRow != null)
                            {
                                // The configured column is read without checking that it exists.
                                // The value goes straight to SetContentType.
                                string fileContentType = _metadataRow[_taskSettings.Metadata.FileContentType].ToString();
                                _contentTypeErrorDescription = SetContentType(item, fileContentType, isFolderItem);
                            }
                            else
                            {
                                // With no metadata row, a file takes the source content type when
                                // the list has a folder path, and otherwise no content type.
                                if (_destinationList.FolderPath.Length > 0)
                                {
                                    _destinationContentType = _destinationList.GetSourceContentType();
                                }
                                else
                                {
                                    _destinationContentType = null;
                                }
                            }
                            break;
                    }

                    if ((!string.IsNullOrEmpty(_contentTypeErrorDescription) && (!_haswarning)))
                    {
                        _contentTypeErrorDescription = AppendActionString(Resources.FolderContentType, _contentTypeErrorDescription);
                        _isContentTypeError = true;
                    }
                }
            }
            catch (Exception Ex)
            {
                // Logs the exception message and goes on, so a failure here does not stop the
                // import of the item.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.FileUnExpectedError, Resources.FileContentTypeError, Ex.Message);
            }
        }

        /// <summary>
        /// Looks up a content type by its trimmed name and checks whether its ID starts with
        /// Constants._ContentTypeId. Folders need that prefix and files must not have it. When the
        /// check passes, the content type name and ID fields are written to the item through the
        /// list cache. Returns an empty string on success, on a null name, or after an exception
        /// that it logs; otherwise it returns error text.
        /// </summary>
        private string SetContentType(ImportListItem item, string contentTypeName, bool isFolderItem)
        {
            string strError = "";
            string lookUpID = "";
            string lookupValue = "";
            try
            {
                // Cleared before the lookup, so a null name or a failed lookup leaves no content
                // type from an earlier call.
                _destinationContentType = null;
                // A null name skips everything and returns an empty string, which callers treat as
                // success.
                if (contentTypeName != null)
                {
                    if (isFolderItem)
                    {
                        _destinationContentType = _destinationList.GetContentType(contentTypeName.Trim());
                        if (_destinationContentType != null && _destinationContentType.ID.StartsWith(Constants._ContentTypeId, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // EvaluateField fills lookUpID and lookupValue by reference. Folders
                            // store lookupValue in the field, while files store lookUpID.
                            _listCache.ContentTypeField.EvaluateField(_destinationContentType.Name, ref lookUpID, ref lookupValue, false);
                            item.AssignValue(_listCache.ContentTypeField.GetFieldMapping(), lookupValue);

                            // The same variables are reused, so this second call replaces the
                            // values from the name field before they are assigned to the ID field.
                            _listCache.ContentTypeIDField.EvaluateField(_destinationContentType.ID, ref lookUpID, ref lookupValue, false);
                            item.AssignValue(_listCache.ContentTypeIDField.GetFieldMapping(), lookupValue);
                        }
                        else
                        {
                            // This message is also used when the lookup found nothing. The null
                            // check below then replaces it with the not-exists text.
                            strError = string.Format(Resources.ContentTypeNameIsReserved, contentTypeName);
                        }
                    }
                    else
                    {
                        _destinationContentType = _destinationList.GetContentType(contentTypeName.Trim());
                        if (_destinationContentType != null && !_destinationContentType.ID.StartsWith(Constants._ContentTypeId, StringComparison.InvariantCultureIgnoreCase))
                        {
                            _listCache.ContentTypeField.EvaluateField(_destinationContentType.Name, ref lookUpID, ref lookupValue, false);
                            item.AssignValue(_listCache.ContentTypeField.GetFieldMapping(), lookUpID);

                            _listCache.ContentTypeIDField.EvaluateField(_destinationContentType.ID, ref lookUpID, ref lookupValue, false);
                            item.AssignValue(_listCache.ContentTypeIDField.GetFieldMapping(), lookUpID);
                        }
                        else
                        {
                            strError = string.Format(Resources.ContentTypeIsFolderType, contentTypeName);
                        }
                    }

                    // A failed lookup always ends with the not-exists message, whichever of the
                    // two prefix branches ran.
                    if (_destinationContentType == null)
                    {
                        strError = string.Format(Resources.ContentTypeNotExists, contentTypeName);
                    }
                }
                return strError;
            }
            catch (Exception Ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ProcessLogging, Resources.ErrorInSetContentType, Ex.Message);
            }
            // Reached only after an exception. The empty string lets callers treat the failure as
            // success, with only the log entry to show it.
            return "";
        }

        /// <summary>
        /// Renames a folder and reports the outcome through _actionStatus, _actionRemarks and
        /// _actionResult. An empty or null name does nothing and returns true. A name containing a
        /// dot is not applied; only a remark is added and true is returned. A false result from
        /// folder.Rename, or an exception, returns false and sets the failure status in the finally
        /// block.
        /// </summary>
        private bool Rename(FolderInfo folder, string newName)
        {
            bool actionSuccess = true;
            string exceptionMessage = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(newName))
                {
                    // The folder keeps its name, but actionSuccess stays true. The finally block
                    // therefore sets no failure code, and _actionStatus is left unchanged.
                    if (newName.Contains(@"."))
                    {
                        _actionRemarks = AppendActionString(Resources.NotRenamedAsFileContainsInvalidnameLabel + StringFormat.Quotes(newName) + Resources.ContainsInvallid, _actionRemarks);
                    }
                    else
                    {

                        // A false return with no exception still reaches the finally failure
                        // branch. Only the result code and status are set, because
                        // exceptionMessage stays empty.
                        actionSuccess = folder.Rename(newName);
                        if (actionSuccess)
                        {
                            _actionStatus = Resources.Renamed + StringFormat.Quotes(newName);
                        }
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                // A SOAP fault's Detail text is preferred over the exception message when Detail
                // is present.
                exceptionMessage = soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message;
                actionSuccess = false;
            }
            catch (Exception Ex)
            {
                exceptionMessage = Ex.Message;
                actionSuccess = false;
            }
            finally
            {
                // Runs for every failure path, including a false result from folder.Rename. An
                // exception message is appended to the remarks only when one was caught.
                if (!actionSuccess)
                {
                    _actionResult = -705;
                    _actionStatus = Resources.NotRenamed + StringFormat.Quotes(newName);
                    if (exceptionMessage != string.Empty)
                    {
                        _actionRemarks = AppendActionString(_actionRemarks, exceptionMessage);
                    }
                }
            }
            return actionSuccess;
        }

        /// <summary>
        /// Resets per-folder state so that no value set while handling an earlier item remains. The
        /// folder starts with the import and error flags cleared, empty descriptions, no metadata
        /// row and no content approval status.
        /// </summary>
        private void InitializeFolder()
        {
            _doesRuleAllowToImport = false;
            _isMandatoryMetadataError = false;
            _isSystemUsersError = false;
            _isMetatdataEntryAvailable = false;
            _isMetadataError = false;
            _isContentTypeError = false;
            _folderExtension = "";
            // The plain time fields start at the current UTC time. Their Utc counterparts start at
            // DateTime.MinValue.
            _folderTimeCreated = DateTime.UtcNow;
            _folderTimeCreatedUtc = DateTime.MinValue;
            _folderTimeLastModified = DateTime.UtcNow;
            _folderTimeLastModifiedUtc = DateTime.MinValue;
            // The created-by and modified-by IDs start as Constants._SystemAccount, and the
            // matching name fields start empty.
            _folderCreatedById = Constants._SystemAccount;
            _folderCreatedBy = string.Empty;
            _folderModifiedById = Constants._SystemAccount;
            _folderModifiedBy = string.Empty;
            _metadataErrorDescription = "";
            _contentTypeErrorDescription = "";
            _metadataRow = null;
            // A new list is created rather than the old one being cleared, so any reference held
            // elsewhere to the previous list keeps its contents.
            _unresolvedTaxonomyFields = new List<ImportField>();
            _contentApprovalStatus = SPContentApprovalStatusType.NotAvailable;
            _contentApprovalStatusComment = "";
            _contentApprovalStatusErrorDescription = "";
        }
    }
}

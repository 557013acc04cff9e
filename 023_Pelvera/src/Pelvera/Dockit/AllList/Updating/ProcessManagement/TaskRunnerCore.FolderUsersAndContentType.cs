using System;
using System.Collections.Generic;
using System.Globalization;
using Microsoft.Win32;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.DMS;
using Pelvera.DMS.AllList;
using Pelvera.DMS.Controls;
using Pelvera.Update.Model;
using i = Pelvera.Dockit.AllList.Updating.ListManagement.i;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ListManagement.Model;
using Pelvera.Windows.Application.Logging;
using Pelvera.Security.Cryptography;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application;
using System.Linq;
using Pelvera.SharePoint.Remoting.GroupManagement;
using Pelvera.Windows.Application.Diagnostics;
using Pelvera.DMS.Controls.AdvancedOptions;
using Pelvera.Dockit.Update.Application;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>
    /// Core executioner
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Sets folder created by and modified by
        /// </summary>
        /// <param name="targetFolder">Target Folder</param>
        private void SetSystemUsers(Folder targetFolder)
        {
            // The created-by and modified-by blocks follow the same order: check the service,
            // resolve the user from the chosen option, then, for the matching task type with
            // mapping settings, fall back to the alternate user, the user mapping template and the
            // domain mapping template in turn.
            if (this._taskSettings.Metadata.ImportFolderCreatedBy)
            {
                string errorMessage = "";
                int result = 0;
                string groupname = string.Empty;
                // _haswarning is shared with the modified-by block and AssignContentType, so each
                // block resets it before use. A warning stops the later fallbacks and is recorded
                // as a description only, without setting the error flag.
                _haswarning = false;
                string createdByValue = "";
                _isCreatedByError = false;
                _createdByErrorDescription = "";
                // A non-empty message here means the service check failed. In that case no user
                // lookup runs and the block goes straight to the error branch at the bottom.
                errorMessage = CheckServiceStatusForSystemUser(false, true);
                if (string.IsNullOrEmpty(errorMessage))
                {
                    switch (_taskSettings.Metadata.FolderCreatedByOptions)
                    {
                        // NotToUpdate only clears the display name. It sets no error message, so
                        // no fallback is tried.
                        case MetadataSystemUserUpdateOptions.NotToUpdate:
                            _folderCreatedBy = string.Empty;
                            break;

                        case MetadataSystemUserUpdateOptions.FixedValue:
                            // With mapped users the login is lower-cased and resolved through
                            // _userManager, which also replaces _folderCreatedBy with the user's
                            // title. Otherwise the configured login stays as the name and the ID
                            // comes from the destination list.
                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(_taskSettings.Metadata.FolderCreatedBy.ToLower(), ref temparyProperties);
                                _folderCreatedById = temparyProperties.Id.ToString();
                                _folderCreatedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderCreatedBy = _taskSettings.Metadata.FolderCreatedBy;
                                _folderCreatedById = _destinationList.GetUserID(_folderCreatedBy, UserIDQueryType.LoginName, ref _folderCreatedByLoginName);
                            }
                            // Convert.ToInt32 on a null string gives 0, which counts as a failure
                            // below. A non-numeric string throws, and this method does not catch
                            // it.
                            result = Convert.ToInt32(_folderCreatedById);
                            if (result <= 0)
                            {
                                errorMessage = i.mx() + StringFormat.Quotes(_folderCreatedBy);
                            }
                            break;

                        // If there is no metadata row, nothing is resolved and no message is set,
                        // so the fallbacks are skipped for this folder.
                        case MetadataSystemUserUpdateOptions.LookupField:
                            if (_metadataRow != null)
                            {
                                // The setting names a column in the metadata sheet. That row's
                                // cell holds the login to resolve.
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FolderCreatedBy))
                                {
                                    _folderCreatedBy = _metadataRow[_taskSettings.Metadata.FolderCreatedBy].ToString();

                                    if (_haveMappeduser)
                                    {
                                        var temparyProperties = new UserProperties();
                                        _userManager.GetUserPropertiesByLoginName(_folderCreatedBy.ToLower(), ref temparyProperties);
                                        _folderCreatedById = temparyProperties.Id.ToString();
                                        _folderCreatedBy = temparyProperties.Title;
                                    }
                                    else
                                    {
                                        _folderCreatedById = _destinationList.GetUserID(_folderCreatedBy, UserIDQueryType.LoginName, ref _folderCreatedByLoginName);
                                    }
                                }
                                else
                                    errorMessage = i.mr() + _taskSettings.Metadata.FolderCreatedBy + i.ms();
                                // This runs even when the column was missing, so result comes from
                                // whatever ID _folderCreatedById already holds.
                                result = Convert.ToInt32(_folderCreatedById);
                                if (result <= 0)
                                    errorMessage = i.mx() + StringFormat.Quotes(_folderCreatedBy);
                            }
                            break;

                        default:
                            errorMessage = i.my() + _taskSettings.Metadata.FolderCreatedByOptions.ToString() + i.mz();
                            break;
                    }
                    // The name as first resolved is kept here, because the fallback steps below
                    // overwrite _folderCreatedBy. The user and domain mapping templates are
                    // matched against this original value.
                    createdByValue = _folderCreatedBy;
                    // Fallbacks run only when resolving failed, mapping settings exist, and the
                    // task is of the type returned by i.қ().
                    if (!string.IsNullOrEmpty(errorMessage) && (_mappingSettings != null) && _taskType == i.қ())
                    {
                        // When the alternate user equals the value returned by i.і(), no alternate
                        // lookup runs. The running user's name goes into a warning instead.
                        if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFolderCreatedBy, i.і(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(_mappingSettings.MetadataSettings.AlternateFolderCreatedBy.ToLower(), ref temparyProperties);
                                _folderCreatedById = temparyProperties.Id.ToString();
                                _folderCreatedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderCreatedById = _destinationList.GetUserID(_mappingSettings.MetadataSettings.AlternateFolderCreatedBy, UserIDQueryType.LoginName, ref _folderCreatedByLoginName);
                            }
                            // GetUserID may return null. The null check keeps result at its
                            // earlier value, which is at most 0 after a failure, so a null ID
                            // still counts as unresolved.
                            if (_folderCreatedById != null)
                            {
                                result = Convert.ToInt32(_folderCreatedById);
                            }
                            if (result <= 0)
                            {
                                groupname = i.na() + StringFormat.Quotes(_mappingSettings.MetadataSettings.AlternateFolderCreatedBy);
                            }
                            // An empty groupname means the alternate user resolved to a positive
                            // ID. That outcome is only a warning, and the mapping steps are
                            // skipped.
                            if (string.IsNullOrEmpty(groupname))
                            {
                                errorMessage = i.nb() + _mappingSettings.MetadataSettings.AlternateFolderCreatedBy + i.nc();
                                _haswarning = true;
                            }
                            else
                            {
                                // If the alternate user also failed, the message becomes an error.
                                // This lets the user mapping template be tried next.
                                errorMessage = i.nd() + _mappingSettings.MetadataSettings.FolderCreatedBy + i.ne() + _mappingSettings.MetadataSettings.AlternateFolderCreatedBy + i.nf();
                            }
                        }
                        else
                        {
                            errorMessage = i.nb() + _userName + i.nc();
                            _haswarning = true;
                        }
                        if (!string.IsNullOrEmpty(errorMessage) && !_haswarning)
                        {
                            // The user mapping template is loaded fresh each time this path runs.
                            // Its entries are compared case-insensitively with the originally
                            // resolved name, and the first match wins.
                            _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                            List<MappingUsers> users = _permissionMappingSettings.PermissionsMapping.UsersList;
                            string localuser = string.Empty;
                            foreach (MappingUsers user in users)
                            {
                                if (string.Equals(user.Source, createdByValue, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    localuser = user.Destination;
                                    break;
                                }
                            }
                            // Without a mapped destination no lookup runs. result keeps its failed
                            // value, so the error message below is set and the domain mapping step
                            // follows.
                            if (!string.IsNullOrEmpty(localuser))
                            {
                                if (_haveMappeduser)
                                {
                                    var temparyProperties = new UserProperties();
                                    _userManager.GetUserPropertiesByLoginName(localuser.ToLower(), ref temparyProperties);
                                    _folderCreatedById = temparyProperties.Id.ToString();
                                    _folderCreatedBy = temparyProperties.Title;
                                }
                                else
                                {
                                    _folderCreatedById = _destinationList.GetUserID(localuser, UserIDQueryType.LoginName, ref _folderCreatedByLoginName);
                                }
                                if (_folderCreatedById != null)
                                {
                                    result = Convert.ToInt32(_folderCreatedById);
                                    if (result > 0)
                                    {
                                        errorMessage = string.Empty;
                                    }
                                }
                            }
                            if (result <= 0)
                            {
                                errorMessage = i.nd() + createdByValue + i.ng();
                            }
                        }
                        // The domain mapping step runs only if the user mapping left an error. It
                        // rebuilds the login from the original name's user part and a mapped
                        // domain.
                        if (!string.IsNullOrEmpty(errorMessage) && !_haswarning)
                        {
                            _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                            List<MappingDomains> domains = _permissionMappingSettings.PermissionsMapping.DomainsList;
                            string domainuser = string.Empty;
                            NTFSAttributeReader reader = new NTFSAttributeReader();
                            string userdomain = reader.GetUserDomain(createdByValue);
                            string username = reader.GetUserName(createdByValue);
                            foreach (MappingDomains domain in domains)
                            {
                                // A mapping's Source may list several domains separated by commas.
                                // Each entry is trimmed and compared case-insensitively, so "A, B"
                                // matches a user in domain "b". The break leaves only the inner
                                // loop, so if several mappings match, the last one wins.
                                string[] sourcedomains = domain.Source.Split(',');
                                foreach (string sourcedomain in sourcedomains)
                                {
                                    if (string.Equals(sourcedomain.Trim(), userdomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // The Destination's content decides the shape of the
                                        // login. Containing i.gn(), it is appended after the user
                                        // name with i.mj(). Otherwise it is placed before the user
                                        // name with i.ee().
                                        if (domain.Destination.Contains(i.gn()))
                                        {
                                            domainuser = username + i.mj() + domain.Destination;
                                        }
                                        else
                                        {
                                            domainuser = domain.Destination + i.ee() + username;
                                        }
                                        break;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(domainuser))
                            {
                                if (_haveMappeduser)
                                {
                                    var temparyProperties = new UserProperties();
                                    _userManager.GetUserPropertiesByLoginName(domainuser.ToLower(), ref temparyProperties);
                                    _folderCreatedById = temparyProperties.Id.ToString();
                                    _folderCreatedBy = temparyProperties.Title;
                                }
                                else
                                {
                                    _folderCreatedById = _destinationList.GetUserID(domainuser, UserIDQueryType.LoginName, ref _folderCreatedByLoginName);
                                }
                                if (_folderCreatedById != null)
                                {
                                    result = Convert.ToInt32(_folderCreatedById);
                                    if (result > 0)
                                    {
                                        errorMessage = string.Empty;
                                    }
                                }
                            }
                            if (result <= 0)
                            {
                                errorMessage = i.nd() + createdByValue + i.ng();
                            }
                        }
                    }
                    // Warnings keep the bare message and leave _isCreatedByError false. Errors get
                    // the action prefix from i.nh() and set the flag.
                    if (!string.IsNullOrEmpty(errorMessage))
                    {
                        if (_haswarning)
                        {
                            _createdByErrorDescription = errorMessage;
                        }
                        else
                        {
                            _createdByErrorDescription = AppendActionString(i.nh(), errorMessage);
                            _isCreatedByError = true;
                        }
                    }
                    // The created-by field is written only for a valid folder, and only when
                    // a lookup resolved a user id.
                    if (targetFolder.IsValid())
                    {
                        Field createdByField = _destinationList.Fields.Load(i.fc());
                        if (result > 0)
                        {
                            targetFolder.Properties.AddPropertyValue(createdByField, _folderCreatedById);
                        }
                    }
                }
                else
                {
                    _isCreatedByError = true;
                    _createdByErrorDescription = AppendActionString(i.nh(), errorMessage);
                }
            }

            // This block mirrors the created-by block for the modified-by user. It uses its own
            // error fields and message strings and also offers the folder's current editor as a
            // source.
            if (this._taskSettings.Metadata.ImportFolderModifiedBy)
            {
                string errorMessage = "";
                int result = 0;
                string groupname = string.Empty;
                _haswarning = false;
                string modifiedByValue = "";
                _isModifiedByError = false;
                _modifiedByErrorDescription = "";
                // The second argument is false here and true in the created-by block. It tells the
                // service check which system user is being set.
                errorMessage = CheckServiceStatusForSystemUser(false, false);
                if (string.IsNullOrEmpty(errorMessage))
                {
                    switch (_taskSettings.Metadata.FolderModifiedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.NotToUpdate:
                            _folderModifiedBy = string.Empty;
                            break;

                        case MetadataSystemUserUpdateOptions.FixedValue:
                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(_taskSettings.Metadata.FolderModifiedBy.ToLower(), ref temparyProperties);
                                _folderModifiedById = temparyProperties.Id.ToString();
                                _folderModifiedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderModifiedBy = _taskSettings.Metadata.FolderModifiedBy;
                                _folderModifiedById = _destinationList.GetUserID(_folderModifiedBy, UserIDQueryType.LoginName, ref _folderModifiedByLoginName);
                            }
                            result = Convert.ToInt32(_folderModifiedById);
                            if (result <= 0)
                            {
                                errorMessage = i.ni() + StringFormat.Quotes(_folderModifiedBy);
                            }
                            break;

                        case MetadataSystemUserUpdateOptions.LookupField:
                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FolderModifiedBy))
                                {
                                    _folderModifiedBy = _metadataRow[_taskSettings.Metadata.FolderModifiedBy].ToString();

                                    if (_haveMappeduser)
                                    {
                                        var temparyProperties = new UserProperties();
                                        _userManager.GetUserPropertiesByLoginName(_folderModifiedBy.ToLower(), ref temparyProperties);
                                        _folderModifiedById = temparyProperties.Id.ToString();
                                        _folderModifiedBy = temparyProperties.Title;
                                    }
                                    else
                                    {
                                        _folderModifiedById = _destinationList.GetUserID(_folderModifiedBy, UserIDQueryType.LoginName, ref _folderModifiedByLoginName);
                                    }
                                }
                                else
                                    errorMessage = i.mr() + _taskSettings.Metadata.FolderModifiedBy + i.ms();
                                result = Convert.ToInt32(_folderModifiedById);
                                if (result <= 0)
                                    errorMessage = i.ni() + StringFormat.Quotes(_folderModifiedBy);
                            }
                            break;

                        case MetadataSystemUserUpdateOptions.SystemDateTime:
                        // Both options take the folder's current modified-by value as the user
                        // instead of a configured or looked-up one.
                        case MetadataSystemUserUpdateOptions.UserOrGroupLookupField:
                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(targetFolder.GetModifiedBy().ToLower(), ref temparyProperties);
                                _folderModifiedById = temparyProperties.Id.ToString();
                                _folderModifiedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderModifiedById = targetFolder.GetModifiedBy().ToString();
                                // The folder's modified-by value is passed with IDorLoginName, so
                                // either a numeric ID or a login is accepted.
                                _folderModifiedById = _destinationList.GetUserID(_folderModifiedById, UserIDQueryType.IDorLoginName, ref _folderModifiedByLoginName);
                            }
                            result = Convert.ToInt32(_folderModifiedById);

                            if (result <= 0)
                            {
                                errorMessage = i.ni() + StringFormat.Quotes(_folderModifiedBy);
                            }
                            break;

                        default:
                            errorMessage = i.my() + _taskSettings.Metadata.FolderModifiedByOptions.ToString() + i.nj();
                            break;
                    }
                    // The name as first resolved is kept for the user and domain mapping
                    // templates, because the fallbacks below overwrite _folderModifiedBy.
                    modifiedByValue = _folderModifiedBy;
                    if (!string.IsNullOrEmpty(errorMessage) && (_mappingSettings != null) && _taskType == i.қ())
                    {
                        if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFolderModifiedBy, i.і(), StringComparison.InvariantCultureIgnoreCase))
                        {

                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(_mappingSettings.MetadataSettings.AlternateFolderModifiedBy.ToLower(), ref temparyProperties);
                                _folderModifiedById = temparyProperties.Id.ToString();
                                _folderModifiedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderModifiedById = _destinationList.GetUserID(_mappingSettings.MetadataSettings.AlternateFolderModifiedBy, UserIDQueryType.LoginName, ref _folderModifiedByLoginName);
                            }
                            if (_folderModifiedById != null)
                            {
                                result = Convert.ToInt32(_folderModifiedById);
                            }
                            if (result <= 0)
                            {
                                groupname = i.nk() + StringFormat.Quotes(_mappingSettings.MetadataSettings.AlternateFolderModifiedBy);
                            }
                            // An empty groupname means the alternate modified-by user resolved.
                            // That outcome is only a warning, and the mapping templates are
                            // skipped.
                            if (string.IsNullOrEmpty(groupname))
                            {
                                _haswarning = true;
                                errorMessage = i.nb() + _mappingSettings.MetadataSettings.AlternateFolderModifiedBy + i.nl();
                            }
                            else
                            {
                                errorMessage = i.nm() + _mappingSettings.MetadataSettings.FolderModifiedBy + i.ne() + _mappingSettings.MetadataSettings.AlternateFolderModifiedBy + i.nn();
                            }
                        }
                        else
                        {
                            _haswarning = true;
                            errorMessage = i.nb() + _userName + i.nl();
                        }
                        // The user mapping template is consulted only after a non-warning failure.
                        // Matching is case-insensitive, and the first Source equal to the original
                        // name is used.
                        if (!string.IsNullOrEmpty(errorMessage) && !_haswarning)
                        {
                            _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                            List<MappingUsers> users = _permissionMappingSettings.PermissionsMapping.UsersList;
                            string localuser = string.Empty;
                            foreach (MappingUsers user in users)
                            {
                                if (string.Equals(user.Source, modifiedByValue, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    localuser = user.Destination;
                                    break;
                                }
                            }
                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(localuser.ToLower(), ref temparyProperties);
                                _folderModifiedById = temparyProperties.Id.ToString();
                                _folderModifiedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderModifiedById = _destinationList.GetUserID(localuser, UserIDQueryType.LoginName, ref _folderModifiedByLoginName);
                            }
                            if (_folderModifiedById != null)
                            {
                                result = Convert.ToInt32(_folderModifiedById);
                                if (result > 0)
                                {
                                    errorMessage = string.Empty;
                                }
                            }
                            if (result <= 0)
                            {
                                errorMessage = i.nm() + modifiedByValue + i.ng();
                            }
                        }
                        // The domain fallback splits the original name into domain and user parts.
                        // It tries each comma-separated source domain, and the last matching
                        // mapping sets the login.
                        if (!string.IsNullOrEmpty(errorMessage) && !_haswarning)
                        {
                            _permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                            List<MappingDomains> domains = _permissionMappingSettings.PermissionsMapping.DomainsList;
                            string domainuser = string.Empty;
                            NTFSAttributeReader reader = new NTFSAttributeReader();
                            string userdomain = reader.GetUserDomain(modifiedByValue);
                            string username = reader.GetUserName(modifiedByValue);
                            foreach (MappingDomains domain in domains)
                            {
                                string[] sourcedomains = domain.Source.Split(',');
                                foreach (string sourcedomain in sourcedomains)
                                {
                                    if (string.Equals(sourcedomain.Trim(), userdomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (domain.Destination.Contains(i.gn()))
                                        {
                                            domainuser = username + i.mj() + domain.Destination;
                                        }
                                        else
                                        {
                                            domainuser = domain.Destination + i.ee() + username;
                                        }
                                        break;
                                    }
                                }
                            }
                            if (_haveMappeduser)
                            {
                                var temparyProperties = new UserProperties();
                                _userManager.GetUserPropertiesByLoginName(domainuser.ToLower(), ref temparyProperties);
                                _folderModifiedById = temparyProperties.Id.ToString();
                                _folderModifiedBy = temparyProperties.Title;
                            }
                            else
                            {
                                _folderModifiedById = _destinationList.GetUserID(domainuser, UserIDQueryType.LoginName, ref _folderModifiedByLoginName);
                            }

                            if (_folderModifiedById != null)
                            {
                                result = Convert.ToInt32(_folderModifiedById);
                                if (result > 0)
                                {
                                    errorMessage = string.Empty;
                                }
                            }
                            if (result <= 0)
                            {
                                errorMessage = i.nm() + modifiedByValue + i.ng();
                            }
                        }
                    }
                    // The modified-by field is written before the outcome is recorded. The
                    // recording steps below return early, so nothing may be placed after them.
                    if (targetFolder.IsValid())
                    {
                        Field modifiedByField = _destinationList.Fields.Load(i.fd());

                        if (result > 0)
                        {
                            targetFolder.Properties.AddPropertyValue(modifiedByField, _folderModifiedById);
                        }
                    }
                    // A warning stores the bare message and returns without setting
                    // _isModifiedByError. An error adds the action prefix from i.no() and sets the
                    // flag.
                    if (!string.IsNullOrEmpty(errorMessage))
                    {
                        if (_haswarning)
                        {
                            _modifiedByErrorDescription = errorMessage;
                            return;
                        }
                        else
                        {
                            _modifiedByErrorDescription = AppendActionString(i.no(), errorMessage);
                        }
                        _isModifiedByError = true;
                        return;
                    }
                }
                else
                {
                    // A failed service check is always an error for the modified-by user. No
                    // lookup was attempted.
                    _isModifiedByError = true;
                    _modifiedByErrorDescription = AppendActionString(i.no(), errorMessage);
                }
            }
        }

        /// <summary>
        /// Assign Content type based on mapped settings to target folder
        /// </summary>
        /// <param name="targetFolder">Target Folder</param>
        private void AssignContentType(Folder targetFolder)
        {
            // Each call resets the content-type error state, so a folder never inherits the
            // previous folder's error.
            string contentTypeName = "";
            _haswarning = false;
            _isContentTypeError = false;
            _contentTypeErrorDescription = "";
            try
            {
                switch (_taskSettings.Metadata.FolderContentTypeOption)
                {
                    case MetadataContentTypeOptions.NotToUpdate:
                        _destinationContentType = null;
                        break;

                    // Each chosen content type is recorded in the used list, tagged with its
                    // source, before it is applied. SetContentType returns the error text, which
                    // is empty on success.
                    case MetadataContentTypeOptions.FixedValue:
                        AddContentTypeInUsedList(_taskSettings.Metadata.FolderContentType, ContentTypeSource.Specific);
                        _contentTypeErrorDescription = SetContentType(targetFolder, _taskSettings.Metadata.FolderContentType);
                        break;

                    case MetadataContentTypeOptions.Function:
                        // The function is evaluated against the current metadata row. Its own
                        // error text goes to _FunctionerrorMessage and is merged into the
                        // description through the i.mq() format.
                        contentTypeName = Evaluate(_taskSettings.Metadata.FolderContentType, _metadataRow, out _FunctionerrorMessage);
                        AddContentTypeInUsedList(contentTypeName, ContentTypeSource.Function);
                        _contentTypeErrorDescription = SetContentType(targetFolder, contentTypeName);
                        if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                            _contentTypeErrorDescription = string.Format(i.mq(), _contentTypeErrorDescription, _FunctionerrorMessage);
                        break;

                    case MetadataContentTypeOptions.LookupField:

                        // If there is no metadata row, the content type is left unchanged and no
                        // error is recorded.
                        if (_metadataRow != null)
                        {
                            if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FolderContentType))
                            {
                                _folderContentType = _metadataRow[_taskSettings.Metadata.FolderContentType].ToString();
                                AddContentTypeInUsedList(_folderContentType, ContentTypeSource.LookupFile);
                                _contentTypeErrorDescription = SetContentType(targetFolder, _folderContentType);
                            }
                            else
                            {
                                _contentTypeErrorDescription = i.mr() + _taskSettings.Metadata.FolderContentType + i.ms();
                            }
                        }
                        else
                        {
                            _destinationContentType = null;
                        }
                        break;

                    default:

                        _contentTypeErrorDescription = i.mt() + _taskSettings.Metadata.FolderContentTypeOption.ToString() + i.mu();
                        break;
                }
                // _haswarning was cleared at the start of this method and is not set here. Any
                // non-empty description therefore becomes an error with the action prefix from
                // i.mv().
                if (!string.IsNullOrEmpty(_contentTypeErrorDescription) && !_haswarning)
                {
                    _contentTypeErrorDescription = AppendActionString(i.mv(), _contentTypeErrorDescription);
                    _isContentTypeError = true;
                }
            }
            catch (Exception exce)
            {
                // Exceptions are only logged. The error fields keep whatever values they had when
                // the exception was thrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.bx(), i.mw(), exce.Message);
            }
        }

        /// <summary>
        /// To check whether the reference field is to be skipped
        /// </summary>
        private bool HasReferenceFieldToBeSkipped(Folder folder, Field field)
        {
            // A return of true means the reference column must not be written for this folder.
            // Fields other than the configured reference column are never skipped.
            try
            {
                // Matching is by internal name, ignoring case, under the invariant culture.
                if (field != null && string.Compare(_taskSettings.Metadata.ReferenceColumn, field.InternalName, true, CultureInfo.InvariantCulture) == 0)
                {
                    switch (_action)
                    {
                        // A newly created folder always receives the reference value.
                        case ItemActionOptions.CreateNew:
                            return false;

                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateOrCreate:
                            // For Update and UpdateOrCreate, the reference value is skipped only
                            // when the folder already has a unique ID.
                            return folder.HasUniqueId();

                        case ItemActionOptions.UpdateAll:
                        // UpdateAll and any unrecognised action always skip the reference column.
                        default:
                            return true;
                    }
                }
            }
            catch (Exception exce)
            {
                // After a logged exception the method falls through and returns false, so the
                // field is not skipped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.bx(), i.mp(), exce.Message);
            }
            return false;
        }
    }
}

/*
 * Maps NTFS and share accounts from a source path to SharePoint principals, checks whether system
 * dates, users and content approval can be written, and grants SharePoint permission levels
 * derived from NTFS rights. GetSystemUserIDFromMapping resolves one account through the user
 * mapping list and, when that gives no usable ID, through the domain mapping list.
 * GetRightsAndAssignRoles reads either the share user list or the file system ACL, rewrites each
 * account through the same mappings, fills the shared _userSIDList and passes the accounts to
 * GetSharePermissionsAndAssign or GetNTFSPermissionsAndAssign. GetNTFSPermissionsAndAssign reads
 * _userSIDList, so it relies on GetRightsAndAssignRoles having rebuilt that dictionary for the
 * same source path just before. The three CheckServiceStatus methods only build warning text and
 * set no fields.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.AccessControl;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Methods

        /// <summary>
        /// Gets the User/Group System ID using mapping.
        /// </summary>
        /// <param name="list">List container.</param>
        /// <param name="errorMessage">Error message.</param>
        /// <param name="value">NTFS User/Group Name.</param>
        /// <param name="columnName">Task column name.</param>
        private string GetSystemUserIDFromMapping(ListDetails list, out string errorMessage, string value, string columnName, ref string loginName)
        {
            // Resolves a source account name to a system ID by trying the user mapping list first
            // and the domain mapping list second. The result starts as SystemNotFoundString, so it
            // stays that way when value is null or empty or no mapping matches, and errorMessage
            // then stays empty. On success errorMessage holds a note naming the column and the
            // mapping template rather than an error.
            string result = Resources.SystemNotFoundString;
            // Every resolve call below reads and updates this copy of loginName, so a later call
            // sees the login name left by an earlier one.
            string resolvedLoginName = loginName;
            errorMessage = string.Empty;

            if (_userMappingValues != null && _userMappingValues.Count > 0 && !string.IsNullOrEmpty(value))
            {
                #region Find Users from Mapping
                // Mappings are scanned in list order. The loop stops at the first mapping whose
                // source equals value, ignoring case, or whose source holds both curly-brace
                // markers, even when that mapping then fails to resolve.
                foreach (MappingUsers mapping in _userMappingValues.ToList())
                {
                    if (string.Equals(mapping.Source, value, StringComparison.InvariantCultureIgnoreCase))
                    {
                        #region Src=Dest

                        // An exact match resolves the mapping destination as a logon name. The
                        // three outcomes are not found, no rights, or a usable ID.
                        result = list.ConnectionDetails.ResolveUserIDByNameUsingProfile(mapping.Destination, UserIDQueryType.LogOnNames, ref resolvedLoginName);

                        if (result == Resources.SystemNotFoundString)
                        {
                            errorMessage = Resources.UserMappingNotFound + mapping.Destination + Resources.InSystemKeyword;
                        }
                        else if (result == Resources.NorightsString)
                        {
                            errorMessage = Resources.UserMappingNoRights + mapping.Destination + Resources.InSystemKeyword;
                        }
                        else
                        {
                            errorMessage = Resources.TagName + columnName + Resources.ColumnRefTo + _taskSettings.PermissionsMappingOptions.UserTemplateName + Resources.MappedValueString;
                        }

                        break;

                        #endregion Src=Dest
                    }
                    else if (mapping.Source.Contains(Resources.OpenCurly) && mapping.Source.Contains(Resources.CloseCurly))
                    {
                        #region Src={val}
                        // A source holding both curly-brace markers is treated as a pattern.
                        // GetFormattedValue builds the destination name from value and the mapping
                        // pair, and that name is then resolved the same way as an exact match.
                        string destinationValue = GetFormattedValue(value, mapping.Source, mapping.Destination);

                        result = list.ConnectionDetails.ResolveUserIDByNameUsingProfile(destinationValue, UserIDQueryType.LogOnNames, ref resolvedLoginName);

                        if (result == Resources.SystemNotFoundString)
                        {
                            errorMessage = Resources.UserMappingNotFound + mapping.Destination + Resources.InSystemKeyword;
                        }
                        else if (result == Resources.NorightsString)
                        {
                            errorMessage = Resources.UserMappingNoRights + mapping.Destination + Resources.InSystemKeyword;
                        }
                        else
                        {
                            errorMessage = Resources.TagName + columnName + Resources.ColumnRefTo + _taskSettings.PermissionsMappingOptions.UserTemplateName + Resources.MappedValueString;
                        }
                        break;
                        #endregion Src={val}
                    }
                }

                #endregion Find Users from Mapping
            }

            // The domain list is a fallback. It runs when no user mapping matched, or when the
            // user mapping gave not found or no rights. A domain result replaces that earlier
            // result and message.
            if (result == Resources.SystemNotFoundString || result == Resources.NorightsString)
            {
                if (_doaminMappingValues != null && _doaminMappingValues.Count > 0 && !string.IsNullOrEmpty(value))
                {
                    #region Find Users from Domain Mapping

                    foreach (var mapping in _doaminMappingValues.ToList())
                    {
                        string userName = string.Empty;

                        string destinationDomain = string.Empty;

                        // The NTFS reader splits value into a domain part and a user part. These
                        // parts do not depend on the mapping, so every domain mapping is compared
                        // against the same pair.
                        string domain = _ntfsAttributeReader.GetUserDomain(value);

                        string user = _ntfsAttributeReader.GetUserName(value);

                        // A mapping source may list several domains separated by commas. Each
                        // entry is trimmed and compared ignoring case.
                        string[] sourceDomains = mapping.Source.Split(',');

                        foreach (string sourceDomain in sourceDomains)
                        {
                            if (string.Equals(sourceDomain.Trim(), domain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // A destination containing a dot goes after the user, joined by
                                // AtTheRate. A destination without a dot goes before the user,
                                // joined by DoubleBackSlash. Example: user u and destination NEW
                                // give NEW, then DoubleBackSlash, then u.
                                if (mapping.Destination.Contains('.'))
                                {
                                    userName = user + Resources.AtTheRate + mapping.Destination;
                                }
                                else
                                {
                                    userName = mapping.Destination + Resources.DoubleBackSlash + user;
                                }

                                result = list.ConnectionDetails.ResolveUserIDByNameUsingProfile(userName, UserIDQueryType.LogOnNames, ref resolvedLoginName);

                                if (result == Resources.SystemNotFoundString)
                                {
                                    errorMessage = Resources.UserMappingDomainNotFound + userName + Resources.InSystemKeyword;
                                }
                                else if (result == Resources.NorightsString)
                                {
                                    errorMessage = Resources.UserMappingDomainNoRights + userName + Resources.InSystemKeyword;
                                }
                                else
                                {
                                    errorMessage = Resources.TagName + columnName + Resources.ColumnRefTo + _taskSettings.PermissionsMappingOptions.DomainTemplateName + Resources.MappedValueString;
                                }
                                // This break leaves only the loop over source domains. The outer
                                // loop moves on to the next domain mapping, which can resolve
                                // again and overwrite result and errorMessage.
                                break;
                            }
                        }
                    }

                    #endregion Find Users from Domain Mapping
                }
            }

            // Returns whatever the last resolve call gave, or SystemNotFoundString when no resolve
            // call ran.
            return result;
        }

        //System Date Service Check
        private string CheckServiceStatusForSystemDate(bool isFileitem, bool isCreateDateOption)
        {
            // Builds a warning when created or modified dates are to be imported but no updater
            // can write them. It returns an empty string when there is nothing to warn about or
            // _mappingSettings is null. An updater counts as able when either
            // CanUpdateSystemMetadata or CanUpdateSystemMetadataByCsom is true. The prefix is
            // chosen by isCreateDateOption and the suffix by _isTaskValidationRun.
            string errorMsg = string.Empty;
            bool isFileTask = false;
            bool isFileCreatedDate = false;
            try
            {
                isFileTask = isFileitem;
                isFileCreatedDate = isCreateDateOption;
                if (_mappingSettings != null)
                {
                    // Files check the file date options and folders the folder date options. The
                    // two branches otherwise differ only in the suffix used outside a validation
                    // run.
                    if (isFileTask)
                    {
                        //File Item
                        if ((_mappingSettings.MetadataSettings.ImportFileCreatedDate || _mappingSettings.MetadataSettings.ImportFileModifiedDate) && (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                        {
                            // Example: a file task with ImportFileModifiedDate on, and an updater
                            // whose CanUpdateSystemMetadata is false but
                            // CanUpdateSystemMetadataByCsom is true, gets no message. If both
                            // flags are false and isCreateDateOption is false, it gets
                            // FileModificationString plus a suffix.
                            if (isFileCreatedDate)
                            {
                                errorMsg = Resources.FileCreationString;
                            }
                            else
                            {
                                errorMsg = Resources.FileModificationString;
                            }

                            if (_isTaskValidationRun)
                            {
                                errorMsg += Resources.ServiceStoppedMessage;
                            }
                            else
                            {
                                errorMsg += Resources.ServiceDisabledMessage;
                            }
                        }
                    }
                    else
                    {
                        //Folder Item
                        if (_mappingSettings.MetadataSettings.ImportFolderCreatedDate || _mappingSettings.MetadataSettings.ImportFolderModifiedDate)
                        {
                            if (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                            {
                                if (isFileCreatedDate)
                                {
                                    errorMsg = Resources.FileCreationString;
                                }
                                else
                                {
                                    errorMsg = Resources.FileModificationString;
                                }

                                if (_isTaskValidationRun)
                                {
                                    errorMsg += Resources.ServiceStoppedMessage;
                                }
                                else
                                {
                                    errorMsg += Resources.ServiceDisabledFolderMessage;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, such as a null MetadataSettings, is logged and still appends a
                // suffix, so the caller gets non-empty text. The prefix is present only if it was
                // set before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.SystemDataCheckServiceErrorMessage, ex.Message);

                if (_isTaskValidationRun)
                {
                    errorMsg += Resources.ServiceStoppedMessage;
                }
                else
                {
                    errorMsg += Resources.ServiceDisabledFolderMessage;
                }
            }

            return errorMsg;
        }

        //System User Service Check
        private string CheckServiceStatusForSystemUser(bool isFileitem, bool isCretedByOption)
        {
            // Applies the same checks as the date method to the created-by and modified-by
            // options. A message is built only when those options are enabled and no updater can
            // write system metadata; isCretedByOption chooses the created-by or modified-by
            // prefix.
            string errorMsg = string.Empty;
            bool isFileTask = false;
            bool isFileCreatedByUser = false;
            try
            {
                isFileTask = isFileitem;
                isFileCreatedByUser = isCretedByOption;

                if (_mappingSettings != null)
                {
                    if (isFileTask)
                    {
                        //File Item
                        if ((_mappingSettings.MetadataSettings.ImportFileCreatedBy || _mappingSettings.MetadataSettings.ImportFileModifiedBy) && (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                        {
                            if (isFileCreatedByUser)
                            {
                                errorMsg = Resources.FileCreatedByString;
                            }
                            else
                            {
                                errorMsg = Resources.FileModifiedByString;
                            }

                            if (_isTaskValidationRun)
                            {
                                errorMsg += Resources.ServiceStoppedMessage;
                            }
                            else
                            {
                                errorMsg += Resources.ServiceDisabledFolderMessage;
                            }
                        }
                    }
                    else
                    {
                        //Folder Item
                        if (_mappingSettings.MetadataSettings.ImportFolderCreatedBy || _mappingSettings.MetadataSettings.ImportFolderModifiedBy)
                        {
                            if (_x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                            {
                                if (isFileCreatedByUser)
                                {
                                    errorMsg = Resources.FileCreatedByString;
                                }
                                else
                                {
                                    errorMsg = Resources.FileModifiedByString;
                                }

                                if (_isTaskValidationRun)
                                {
                                    errorMsg += Resources.ServiceStoppedMessage;
                                }
                                else
                                {
                                    errorMsg += Resources.ServiceDisabledFolderMessage;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure is logged and reported as in the date check, so the caller gets
                // non-empty text.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.SystemUserCheckServiceErrorMessage, ex.Message);

                if (_isTaskValidationRun)
                {
                    errorMsg += Resources.ServiceStoppedMessage;
                }
                else
                {
                    errorMsg += Resources.ServiceDisabledFolderMessage;
                }
            }

            return errorMsg;
        }

        //Content approval Service Check
        private string CheckServiceStatusForContentApproval(bool isFileItem, ListDetails listDetails)
        {
            // Returns a warning when a content approval status is to be imported but cannot be
            // applied. It returns an empty string when no status is requested or when
            // _mappingSettings is null.
            string errorMsg = string.Empty;
            bool isFileTask = false;
            ListDetails destinationListDetails = null;

            try
            {
                destinationListDetails = listDetails;
                isFileTask = isFileItem;

                if (isFileTask)
                {
                    //File Item
                    if (_mappingSettings != null && _mappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.None)
                    {
                        // Two causes are told apart. If the destination list has approval enabled,
                        // the updater must be the cause, which gives the Disabled or Disabling
                        // text. If approval is off on the list, the Stopped or Stopping text is
                        // used whatever the updater's state. _isTaskValidationRun selects the
                        // first text of each pair.
                        if (!destinationListDetails.IsContentApprovalEnabled || _x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                        {
                            if (destinationListDetails.IsContentApprovalEnabled)
                            {
                                if (_isTaskValidationRun)
                                {
                                    errorMsg = Resources.FileContentApprovalDisabledMessage;
                                }
                                else
                                {
                                    errorMsg = Resources.FileContentApprovalDisablingMessage;
                                }
                            }
                            else
                            {
                                if (_isTaskValidationRun)
                                {
                                    errorMsg = Resources.FileContentApprovalStoppedMessage;
                                }
                                else
                                {
                                    errorMsg = Resources.FileContentApprovalStoppingMessage;
                                }
                            }
                        }
                    }
                }
                else
                {
                    //Folder Item
                    if (_mappingSettings != null && _mappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.None)
                    {
                        // Folders read FolderContentApprovalStatus but use the same File-prefixed
                        // messages as files.
                        if (!destinationListDetails.IsContentApprovalEnabled || _x64updater == null || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                        {
                            if (destinationListDetails.IsContentApprovalEnabled)
                            {
                                if (_isTaskValidationRun)
                                {
                                    errorMsg = Resources.FileContentApprovalDisabledMessage;
                                }
                                else
                                {
                                    errorMsg = Resources.FileContentApprovalDisablingMessage;
                                }
                            }
                            else
                            {
                                if (_isTaskValidationRun)
                                {
                                    errorMsg = Resources.FileContentApprovalStoppedMessage;
                                }
                                else
                                {
                                    errorMsg = Resources.FileContentApprovalStoppingMessage;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A null listDetails or MetadataSettings lands here. The message is replaced, not
                // appended to, with the general content stopped or disabled text.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.ContentApprovalStatusCheckErrorMessage, ex.Message);

                if (_isTaskValidationRun)
                {
                    errorMsg = Resources.FileContentStoppedMessage;
                }
                else
                {
                    errorMsg = Resources.FileContentDisabledMessage;
                }
            }

            return errorMsg;
        }

        //Get/Assign(Based on the NTFS Options)
        private string GetRightsAndAssignRoles(RemoteObjectDetails remoteObject, string sourcepath, bool IsEntry = false)
        {
            // Returns the permission notes gathered for one item. It returns an empty string when
            // the NTFS mapping option is not AssignFromMapping or when the item is skipped. Every
            // exception is logged rather than thrown, so callers see only the returned text.
            string assignPermissions = string.Empty;
            try
            {
                //Process if assign from mapping
                if (_ntfsMappingOption == NTFSMappingOptions.AssignFromMapping)
                {
                    bool isFileTask = false;
                    string serverName = string.Empty;
                    List<MappingUsers> listOfUsers = null;
                    List<MappingUsers> listOfMappedPermissions = null;
                    List<MappingDomains> listOfDomains = null;
                    RemoteFile fileDetails = null;
                    RemoteFolder folderDetails = null;

                    listOfUsers = new List<MappingUsers>();
                    listOfDomains = new List<MappingDomains>();
                    listOfMappedPermissions = new List<MappingUsers>();
                    // _userSIDList is rebuilt on every call. Only the NTFS branch below fills it;
                    // the share branch leaves it empty. GetNTFSPermissionsAndAssign reads it
                    // afterwards to find each source account's SID.
                    _userSIDList = new Dictionary<string, string>();

                    // The type test is exact, so a subclass of RemoteFolder or RemoteFile sets
                    // neither local, and isFileTask stays false.
                    if (typeof(RemoteFolder).Equals(remoteObject.GetType()))
                    {
                        folderDetails = remoteObject as RemoteFolder;
                    }
                    else if (typeof(RemoteFile).Equals(remoteObject.GetType()))
                    {
                        fileDetails = remoteObject as RemoteFile;
                        isFileTask = true;
                    }

                    // When a mapping list is null or empty, the empty list created above is kept,
                    // so the lookup loops below find nothing.
                    if (_userMappingValues != null && _userMappingValues.Count > 0)
                    {
                        listOfUsers = _userMappingValues;
                    }

                    if (_doaminMappingValues != null && _doaminMappingValues.Count > 0)
                    {
                        listOfDomains = _doaminMappingValues;
                    }

                    #region Fetch Server Name and Users System IDs

                    // The server name comes from the source path. It is used both for the share
                    // lookup and for turning rule SIDs into account names.
                    serverName = _ntfsAttributeReader.GetserverName(sourcepath);

                    string relativePath = string.Empty;

                    string profileName = string.Empty;

                    string shareErrorMessage = string.Empty;

                    NetworkCredential networkCredential = null;

                    Dictionary<string, string> remoteShareUsersList = null;

                    profileName = _taskSettings.PermissionsMappingOptions.Profile;

                    // Without a stored profile the credential stays null, and the share calls
                    // below receive null.
                    if (ProfileManagerBase.IsProfileExists(profileName))
                    {
                        networkCredential = (NetworkCredential)ProfileManagerBase.GetNetworkCredential(profileName);
                    }

                    #region Share

                    // The share path is taken only for files with AssignShare set whose source is
                    // under a share. IsFolderShared also returns the path relative to that share.
                    // Every other case falls through to the NTFS branch, including a file whose
                    // source is not shared.
                    if (isFileTask && _taskSettings.PermissionsMappingOptions.SharePermissionsOptions == SharePermissionsOptions.AssignShare && _ntfsAttributeReader.IsFolderShared(sourcepath, serverName, networkCredential, out relativePath))
                    {
                        remoteShareUsersList = _ntfsAttributeReader.GetSharesUsersList(serverName, relativePath, networkCredential, out shareErrorMessage);

                        // A non-empty shareErrorMessage means the share user list could not be
                        // read. It is logged, and nothing is assigned for this item.
                        if (string.IsNullOrEmpty(shareErrorMessage))
                        {
                            foreach (var user in remoteShareUsersList)
                            {
                                try
                                {
                                    bool isUsermapped = false;

                                    bool isDomainMapped = false;

                                    MappingUsers mappedUser = null;

                                    mappedUser = new MappingUsers();

                                    // Each share account starts mapped to itself, so an account
                                    // with no user or domain mapping passes through under its own
                                    // name.
                                    mappedUser.Source = user.Key.Trim();

                                    mappedUser.Destination = user.Key.Trim();

                                    // An exact user mapping takes precedence. Domain mapping is
                                    // tried only when no user mapping matched.
                                    foreach (MappingUsers mappedValue in listOfUsers.ToList())
                                    {
                                        if (string.Equals(mappedValue.Source, user.Key.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            mappedUser.Destination = mappedValue.Destination;

                                            isUsermapped = true;

                                            break;
                                        }
                                    }

                                    if (!isUsermapped)
                                    {
                                        // The domain part is compared against every
                                        // comma-separated entry of each domain mapping. A match
                                        // swaps in the mapping destination and keeps the user
                                        // part.
                                        string serverDomain = _ntfsAttributeReader.GetUserDomain(mappedUser.Source);

                                        string serverUser = _ntfsAttributeReader.GetUserName(mappedUser.Source);

                                        foreach (MappingDomains mappedValue in listOfDomains.ToList())
                                        {
                                            foreach (string domainName in mappedValue.Source.Split(','))
                                            {
                                                if (string.Equals(domainName.Trim(), serverDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    serverDomain = mappedValue.Destination;

                                                    isDomainMapped = true;

                                                    break;
                                                }
                                            }
                                        }

                                        // The name is rebuilt with the same dot rule as in
                                        // GetSystemUserIDFromMapping: a dotted domain follows
                                        // AtTheRate, and any other domain precedes
                                        // DoubleBackSlash.
                                        if (isDomainMapped && !string.IsNullOrEmpty(serverDomain))
                                        {
                                            if (serverDomain.Contains('.'))
                                            {
                                                serverUser = serverUser + Resources.AtTheRate + serverDomain;
                                            }
                                            else
                                            {
                                                serverUser = serverDomain + Resources.DoubleBackSlash + serverUser;
                                            }

                                            mappedUser.Destination = serverUser;
                                        }
                                    }

                                    listOfMappedPermissions.Add(mappedUser);
                                }
                                catch (Exception ex)
                                {
                                    // A failing share entry is logged and skipped; the remaining
                                    // entries are still mapped.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.AssignPermissionsErrorMessage, Resources.SharedFolderString, ex.Message);
                                }
                            }

                            // The mapped accounts are passed on together with the raw share user
                            // list, and the share method adds its notes to assignPermissions.
                            GetSharePermissionsAndAssign(fileDetails, sourcepath, listOfMappedPermissions, remoteShareUsersList, ref assignPermissions);
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.AssignPermissionsErrorMessage, Resources.FolderAccessDeniedErrorMessage, shareErrorMessage);
                        }
                    }
                    #endregion Share

                    #region NTFS

                    else
                    {
                        // With Break chosen, an item that only inherits its permissions is skipped
                        // because it has nothing of its own to copy. Protected items and entry
                        // items are always processed.
                        if (_taskSettings.PermissionsMappingOptions.BreakInheritanceOptions == BreakInheritanceOptions.Break)
                        {
                            try
                            {
                                bool isIgnore = false;

                                bool isAccessRulesProtected = false;

                                // A file reads the file ACL and a folder the directory ACL
                                // (isFileTask is set for a RemoteFile above). A read that fails
                                // is logged in the catch without skipping the item.
                                if (isFileTask)
                                {
                                    isAccessRulesProtected = File.GetAccessControl(sourcepath, AccessControlSections.Access).AreAccessRulesProtected;
                                }
                                else
                                {
                                    isAccessRulesProtected = Directory.GetAccessControl(sourcepath, AccessControlSections.Access).AreAccessRulesProtected;
                                }

                                // A protected ACL means inheritance is already broken at the
                                // source, so isIgnore stays false and the item is processed.
                                if (isAccessRulesProtected)
                                {
                                    isIgnore = false;
                                }
                                else if (!IsEntry)
                                {
                                    isIgnore = true;
                                    // Example: a folder with inheritance on whose rules are all
                                    // inherited is logged and skipped. A single explicit rule
                                    // among them is enough to process it.
                                    foreach (FileSystemAccessRule rules in _ntfsAttributeReader.GetAuthorizationRuleCollection(sourcepath))
                                    {
                                        if (!rules.IsInherited)
                                        {
                                            isIgnore = false;
                                            break;
                                        }
                                    }
                                }

                                if (isIgnore)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.AssignPermissionsErrorMessage, Resources.SkipFolderMessage, sourcepath);
                                    // This return skips both the ACL mapping and the assignment
                                    // for the item.
                                    return "";
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.AssignPermissionsErrorMessage, Resources.NoFullAccessToFileErrorMessage, sourcepath, ex.Message);
                            }
                        }

                        // Each access rule on the source becomes one MappingUsers entry, so an
                        // account with several rules on the path is added more than once.
                        foreach (FileSystemAccessRule rule in _ntfsAttributeReader.GetAuthorizationRuleCollection(sourcepath))
                        {
                            try
                            {
                                bool isUsermapped = false;

                                bool isDomainMapped = false;

                                string validatedSid = string.Empty;

                                string serverUserName = string.Empty;

                                string serverMail = string.Empty;

                                string serverDispay = string.Empty;

                                string serverDomain = string.Empty;

                                MappingUsers mappedUser = null;

                                mappedUser = new MappingUsers();

                                // The identity is cast to SecurityIdentifier. A rule whose
                                // identity is of another type throws here, and the catch at the
                                // end of this loop body logs and skips it.
                                serverDomain = _ntfsAttributeReader.ConvertSIDtoUserAccount(serverName, (System.Security.Principal.SecurityIdentifier)rule.IdentityReference);

                                mappedUser.Source = serverDomain;

                                mappedUser.Destination = serverDomain;

                                if (serverDomain != null)
                                {
                                    // The lowercase account name is the _userSIDList key that
                                    // GetNTFSPermissionsAndAssign looks up after lowercasing the
                                    // mapping source the same way.
                                    validatedSid = serverDomain.ToLower(System.Globalization.CultureInfo.CurrentCulture);

                                    if (serverDomain.Contains('\\'))
                                    {
                                        serverUserName = serverDomain.Substring(serverDomain.IndexOf('\\'));
                                    }
                                }

                                serverDispay = _ntfsAttributeReader.GetDisplayName(serverUserName);

                                serverMail = _ntfsAttributeReader.GetEmailAddress(serverUserName);

                                // Up to three keys point to the same SID string: the lowercase
                                // account name, the display name and the email address. An
                                // existing key keeps its first SID, so when two rules share a
                                // name, the rule read first wins.
                                if (!_userSIDList.ContainsKey(validatedSid))
                                {
                                    _userSIDList.Add(validatedSid, rule.IdentityReference.Value.ToString());
                                }

                                if (!string.IsNullOrEmpty(serverDispay) && !_userSIDList.ContainsKey(serverDispay))
                                {
                                    _userSIDList.Add(serverDispay, rule.IdentityReference.Value.ToString());
                                }

                                if (!string.IsNullOrEmpty(serverMail) && !_userSIDList.ContainsKey(serverMail))
                                {
                                    _userSIDList.Add(serverMail, rule.IdentityReference.Value.ToString());
                                }

                                // Mapping works as in the share branch: exact user mapping first,
                                // then domain mapping; otherwise the account keeps its own name.
                                foreach (MappingUsers mappedValue in listOfUsers.ToList())
                                {
                                    if (string.Equals(mappedValue.Source, serverDomain, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser.Destination = mappedValue.Destination;

                                        isUsermapped = true;

                                        break;
                                    }
                                }

                                if (!isUsermapped)
                                {
                                    string serverDomain1 = _ntfsAttributeReader.GetUserDomain(mappedUser.Source);

                                    string serverUser = _ntfsAttributeReader.GetUserName(mappedUser.Source);

                                    foreach (MappingDomains mappedValue in listOfDomains.ToList())
                                    {
                                        foreach (string domainName in mappedValue.Source.Split(','))
                                        {
                                            if (string.Equals(domainName.Trim(), serverDomain1.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                serverDomain1 = mappedValue.Destination;

                                                isDomainMapped = true;

                                                break;
                                            }
                                        }
                                    }

                                    if (isDomainMapped && !string.IsNullOrEmpty(serverDomain1))
                                    {
                                        if (serverDomain1.Contains('.'))
                                        {
                                            serverUser = serverUser + Resources.AtTheRate + serverDomain1;
                                        }
                                        else
                                        {
                                            serverUser = serverDomain1 + Resources.DoubleBackSlash + serverUser;
                                        }

                                        mappedUser.Destination = serverUser;
                                    }
                                }

                                listOfMappedPermissions.Add(mappedUser);
                            }
                            catch (Exception ex)
                            {
                                // A rule that fails to convert or map is logged by its text and
                                // left out of the list.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.AssignPermissionsErrorMessage, rule.ToString(), ex.Message);
                            }
                        }

                        // New files are always assigned. An existing file is assigned only when
                        // Merge (retain the existing permissions) is chosen.
                        if (isFileTask)
                        {
                            // For files, whether the item is new is read from _isNewFolderCreated.
                            if (_isNewFolderCreated)
                            {
                                GetNTFSPermissionsAndAssign(fileDetails, sourcepath, listOfMappedPermissions, ref assignPermissions);
                            }
                            else
                            {
                                #region Existing behaviour
                                if (_taskSettings.PermissionsMappingOptions.PermissionsExistingOptions == PermissionsExistingOptions.Merge)
                                {
                                    GetNTFSPermissionsAndAssign(fileDetails, sourcepath, listOfMappedPermissions, ref assignPermissions);
                                }
                                #endregion Existing behaviour
                            }
                        }
                        else
                        {
                            // Folders are assigned in every case except when _isFileAlreadyExist
                            // is set together with CreateNewVersion. In that case, as for existing
                            // files, only Merge assigns.
                            if (_isFileAlreadyExist && _fileOption == ExistingFileSettingsOptions.CreateNewVersion)
                            {
                                #region Existing behaviour
                                if (_taskSettings.PermissionsMappingOptions.PermissionsExistingOptions == PermissionsExistingOptions.Merge)
                                {
                                    GetNTFSPermissionsAndAssign(folderDetails, sourcepath, listOfMappedPermissions, ref assignPermissions);
                                }
                                #endregion Existing behaviour
                            }
                            else
                            {
                                GetNTFSPermissionsAndAssign(folderDetails, sourcepath, listOfMappedPermissions, ref assignPermissions);
                            }
                        }

                    }
                    #endregion NTFS

                    #endregion Fetch Server Name and Users System IDs
                }
            }
            catch (Exception ex1)
            {
                // A failure outside the per-rule and per-entry handlers ends the work for this
                // item, but the text gathered so far is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.AssignPermissionsErrorMessage, ex1.Message);
            }

            return assignPermissions;
        }

        private void GetNTFSPermissionsAndAssign(RemoteObjectDetails remoteObject, string sourcepath, List<MappingUsers> usersList, ref string errorMessage)
        {
            // Turns the mapped accounts into SharePoint role bindings on the item's list item. For
            // each account that exists as a principal, it reads the NTFS effective rights, picks
            // every permission mapping those rights satisfy, and collects the named levels.
            // Problems with single users or levels are added to errorMessage; other failures are
            // only logged.
            Microsoft.SharePoint.Client.List versionedList = null;
            try
            {
                bool isNewFile = false;
                BaseFS oConnectionDetails = null;
                string fullPath = string.Empty;
                Microsoft.SharePoint.Client.ClientContext clientContext = null;
                List<MappingPermissions> listOfPermissions = null;
                Dictionary<Microsoft.SharePoint.Client.Principal, Microsoft.SharePoint.Client.RoleDefinitionBindingCollection> dicRoles = null;
                Microsoft.SharePoint.Client.ListItem item = null;

                listOfPermissions = new List<MappingPermissions>();
                dicRoles = new Dictionary<Microsoft.SharePoint.Client.Principal, Microsoft.SharePoint.Client.RoleDefinitionBindingCollection>();

                // Folders use FolderPath and files use RelativeUrl as the server-relative URL.
                // Only files set isNewFile, which is passed on to AssignRolesAndPermissions. The
                // type test is exact, so any other runtime type leaves oConnectionDetails null,
                // and the access below throws into the outer catch.
                if (typeof(RemoteFolder).Equals(remoteObject.GetType()))
                {
                    RemoteFolder folderDetails = remoteObject as RemoteFolder;
                    fullPath = folderDetails.FolderPath;
                    oConnectionDetails = folderDetails.ConnectionDetails;
                }
                else if (typeof(RemoteFile).Equals(remoteObject.GetType()))
                {
                    RemoteFile fileDetails = remoteObject as RemoteFile;
                    fullPath = fileDetails.RelativeUrl;
                    isNewFile = true;
                    oConnectionDetails = fileDetails.ConnectionDetails;
                }

                clientContext = oConnectionDetails.ClientContext;

                // Get the file from the server relative URL
                item = clientContext.Web.GetFileByServerRelativeUrl(fullPath).ListItemAllFields;

                Microsoft.SharePoint.Client.List spList = item.ParentList;

                // Loading the item and updating the list go to the server together in the single
                // ExecuteQuery below.
                clientContext.Load(item);

                // Disable versioning while adding permissions
                spList.EnableVersioning = false;

                spList.Update();

                clientContext.ExecuteQuery();
                // versionedList is set only after that query succeeds, so a failure before this
                // point passes null to RestoreVersioning in the finally block.
                versionedList = spList;

                // Without permission mappings the list stays empty, so no user gets a level and
                // AssignRolesAndPermissions is not called.
                if (_permissionMappingValues != null && _permissionMappingValues.Count > 0)
                {
                    listOfPermissions = _permissionMappingValues;
                }

                foreach (MappingUsers user in usersList)
                {
                    try
                    {
                        string mappingDisplay = string.Empty;

                        string serverValue = string.Empty;

                        string destValue = string.Empty;

                        List<string> destPermissionValue = null;

                        destPermissionValue = new List<string>();

                        // The source is lowercased with the current culture, matching how
                        // GetRightsAndAssignRoles built the _userSIDList keys.
                        serverValue = user.Source.ToLower(System.Globalization.CultureInfo.CurrentCulture);

                        destValue = user.Destination.Trim();

                        Microsoft.SharePoint.Client.Principal principalObject;

                        Microsoft.SharePoint.Client.RoleDefinitionBindingCollection roleBindings = new Microsoft.SharePoint.Client.RoleDefinitionBindingCollection(clientContext);

                        // A user is processed only when both existence checks pass.
                        // HasUserOrGroupExists also supplies the principal the bindings attach to.
                        // Otherwise a note naming the destination is added to errorMessage.
                        if (IsUserOrGroupExist(oConnectionDetails, destValue) && HasUserOrGroupExists(oConnectionDetails, destValue, out principalObject))
                        {
                            // Example: a source of DOM followed by a backslash and user1 is
                            // lowercased, and if the NTFS branch stored that key, rights are read
                            // by SID with the flag true. An unknown account falls back to its name
                            // with the flag false.
                            _userSIDList.TryGetValue(serverValue, out mappingDisplay);

                            FileSystemRights effectiveRights;

                            if (string.IsNullOrEmpty(mappingDisplay))
                            {
                                effectiveRights = _ntfsAttributeReader.GetEffectiveRights(serverValue, sourcepath, false);
                            }
                            else
                            {
                                effectiveRights = _ntfsAttributeReader.GetEffectiveRights(mappingDisplay, sourcepath, true);
                            }

                            foreach (MappingPermissions destinationPermissions in listOfPermissions)
                            {
                                string peritems = string.Empty;
                                try
                                {
                                    // Mapping sources are FileSystemRights names parsed ignoring
                                    // case, with the Approve keyword first replaced by
                                    // FileSystemRightsApprove. A name that does not parse throws,
                                    // and only that mapping is logged and skipped.
                                    peritems = destinationPermissions.Source.Trim();

                                    if (string.Equals(peritems, Resources.ApproveString, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        peritems = Resources.FileSystemRightsApprove;
                                    }

                                    FileSystemRights srcPermissionValue = (FileSystemRights)Enum.Parse(typeof(FileSystemRights), peritems, true);

                                    if (_isMapDependents)
                                    {
                                        // With dependents on, every mapping whose flags are all
                                        // contained in the effective rights is granted, so
                                        // higher rights also pick up lower levels. This compares
                                        // enum values as subsets of flags, not as numbers. With
                                        // dependents off, only an exact match counts.
                                        if ((effectiveRights & srcPermissionValue) == srcPermissionValue)
                                        {
                                            // One NTFS right can map to several SharePoint levels,
                                            // separated by commas.
                                            destPermissionValue.AddRange(destinationPermissions.Destination.Split(','));
                                        }
                                    }
                                    else
                                    {
                                        // Example: ReadAndExecute contains every flag of Read, so
                                        // effective rights of ReadAndExecute match a Read mapping
                                        // when dependents are on. Here only a mapping of exactly
                                        // ReadAndExecute matches.
                                        if (effectiveRights == srcPermissionValue)
                                        {
                                            destPermissionValue.AddRange(destinationPermissions.Destination.Split(','));
                                        }
                                    }
                                }
                                catch (Exception ex1)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.PermissionsMappingErrorMessage, destValue, destinationPermissions, ex1.Message);
                                }
                            }

                            // An account whose rights match no mapping gets no entry in dicRoles
                            // and no message.
                            if (destPermissionValue.Count > 0)
                            {
                                // Level names are trimmed, and duplicates from overlapping
                                // mappings are added only once.
                                foreach (string roleDef in destPermissionValue.Select(r => r.Trim()).Distinct().ToList())
                                {
                                    Microsoft.SharePoint.Client.RoleDefinition roleDefinition = null;

                                    // Each level name is checked against the site. A missing level
                                    // is reported in errorMessage, and the other levels are still
                                    // bound.
                                    if (oConnectionDetails.CheckRoleDefinition(roleDef, ref roleDefinition))
                                    {
                                        roleBindings.Add(roleDefinition);
                                    }
                                    else
                                    {
                                        errorMessage += Resources.PermissionLevelString + roleDef + Resources.DoesNotExistFor + destValue + Resources.ObjectString;
                                    }
                                }

                                // The principal is added even when every level was missing and its
                                // bindings are empty. Add throws if an equal principal is already
                                // a key, and the per-user catch then logs the failure.
                                dicRoles.Add(principalObject, roleBindings);

                            }
                        }
                        else
                        {
                            errorMessage += Resources.AccessDeniedString + destValue + Resources.ServerNotContainString;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.NTFSAsVersionErrorMessage, Resources.PermissionsString, user, ex.Message);
                    }
                }

                // Roles are written in one pass after all users are mapped, and only when at least
                // one principal has an entry.
                if (dicRoles.Count > 0)
                {
                    AssignRolesAndPermissions(oConnectionDetails, item, dicRoles, isNewFile, ref errorMessage);
                }
            }
            catch (Exception ex)
            {
                // A failure here, such as in the item lookup, is logged, and errorMessage is left
                // as built so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.LogFolderName, Resources.NTFSAsVersionErrorMessage, ex.Message);
            }
            finally
            {
                // Versioning is restored from the list settings even when no user got a level.
                RestoreVersioning(versionedList, Resources.LogFolderName, Resources.NTFSAsVersionErrorMessage);
            }
        }

        #endregion Methods
    }
}

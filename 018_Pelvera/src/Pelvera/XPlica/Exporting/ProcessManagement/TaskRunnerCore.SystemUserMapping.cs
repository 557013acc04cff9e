/*
 * Resolves the user who created and the user who last modified a copied folder into destination
 * user ids, and records a description text and an error flag for each. SetSystemUsers picks the
 * source of each user from the column-mapping options, resolves it through GetSystemUserMapping
 * and, when a message results, tries an alternate user before setting the flags.
 * GetSystemUserMapping tries explicit user mappings, a default entry, domain mappings, direct
 * lookups and then the running user or a fixed mapped user. QueryMappedUser, QueryMappedDomain and
 * QueryEmailMapping each run one strategy and return the destination name and id through ref
 * parameters.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Web.Services.Protocols;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.RequestHandling.DataReading;
using Pelvera.SharePoint.Remoting.RequestHandling.DataWriting;
using Pelvera.SharePoint.Remoting.RequestHandling.Queries;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.UnifiedConnector;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.SiteManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Provides the common core methods for copying and moving content
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// To process the SystemUser Lookup
        /// </summary>
        /// <param name="targetFolder">Target folder</param>
        /// <param name="sourceFolder">Source folder</param>
        private void SetSystemUsers(RpcFolder targetFolder, RpcFolder sourceFolder)
        {
            // True means the alternate-user step found a usable user, so the message is stored as
            // information rather than as an error.
            bool mapped = false;
            string spErrorMessage = "";
            string sFolderCreatedBy = "";
            SystemUserUpdateOptions sUserOption;

            // An empty string means the check passed; any other text skips the creator lookup and
            // becomes the creator error below. The second argument is true here and false in the
            // modifier check further down.
            spErrorMessage = CheckServiceStatusForSystemUser(false, true);
            if (spErrorMessage == "")
            {
                // When creator import is off, none of the creator fields or error flags are
                // touched.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy)
                {
                    // Collects column-not-found text in the external-column case; the other cases
                    // leave it empty.
                    sFolderCreatedBy = "";
                    sUserOption = _columnMappingSettings.MetadataSettings.FolderCreatedByOptions;
                    switch (sUserOption)
                    {
                        // Clears only the name; _folderCreatedById keeps whatever it held, and the
                        // message step below still runs.
                        case SystemUserUpdateOptions.NotApplicable:
                            _folderCreatedBy = "";
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            {
                                RpcColumn sActualCreatedByCol = null;
                                // If the list cache maps the creator system field, the value is
                                // read from that column of _propertiesTable, which is looked up by
                                // the column's internal name. When the column or its cell is null,
                                // nothing is resolved and the id keeps its previous value.
                                if (_listCache.MappedSystemFields.TryGetValue(sActualCreatedBy, out sActualCreatedByCol))
                                {
                                    if (sActualCreatedByCol != null && _propertiesTable[RpcText.GetRpcInternalName(sActualCreatedByCol.FieldName)] != null)
                                    {
                                        // The cell value is the lookup value, and the current
                                        // _folderCreatedBy is passed only as an extra name to
                                        // match against.
                                        _folderCreatedById = GetSystemUserMapping(_propertiesTable[RpcText.GetRpcInternalName(sActualCreatedByCol.FieldName)].ToString(), false, _folderCreatedBy);
                                    }
                                }
                                else
                                {
                                    // Without a mapped column, the source folder's creator id is
                                    // passed with isFromSource true, so GetSystemUserMapping reads
                                    // that user's account details from the source web. The current
                                    // name is trimmed first because it serves as the fallback name
                                    // for matching.
                                    _folderCreatedBy = _folderCreatedBy.Trim();
                                    _folderCreatedById = GetSystemUserMapping(_sourceFolderCreatedByID, true, _folderCreatedBy);
                                }
                                break;
                            }
                        case SystemUserUpdateOptions.Specified:
                            // A fixed user name from the settings is both the lookup value and the
                            // name used for matching.
                            _folderCreatedBy = _columnMappingSettings.MetadataSettings.FolderCreatedBy;
                            _folderCreatedById = GetSystemUserMapping(_folderCreatedBy, false, _folderCreatedBy);
                            break;
                        case SystemUserUpdateOptions.ExternalColumn:
                            {
                                // The FolderCreatedBy setting names a column of the external
                                // metadata row. If the row or that column is missing, only a
                                // not-found text is recorded and no lookup happens.
                                if (_metadataRow != null)
                                {
                                    if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FolderCreatedBy))
                                    {
                                        // The cell text becomes the creator name and is resolved
                                        // through the full mapping chain.
                                        _folderCreatedBy = _metadataRow[_columnMappingSettings.MetadataSettings.FolderCreatedBy].ToString();
                                        _folderCreatedById = GetSystemUserMapping(_folderCreatedBy, false, _folderCreatedBy);
                                    }
                                    else
                                    {
                                        sFolderCreatedBy = EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST1 + _columnMappingSettings.MetadataSettings.FolderCreatedBy + EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST2;
                                    }
                                }
                                else
                                {
                                    sFolderCreatedBy = EXPORT_PROCESS_METADATA_COLUMN_NOT_FOUND_CONST;
                                }
                                break;
                            }
                    }
                    // Whatever GetSystemUserMessage returns for the resulting name and id is
                    // appended to any not-found text. A non-empty result triggers the fallback
                    // below; an empty one leaves the creator error fields unchanged.
                    sFolderCreatedBy = sFolderCreatedBy + GetSystemUserMessage(CONSTSystemUserUpdateOptions.CreatedByOption, _folderCreatedBy, _folderCreatedById);

                    if (!string.IsNullOrEmpty(sFolderCreatedBy))
                    {
                        // The alternate-user step runs only when a column-mapping template is set;
                        // otherwise mapped keeps its current value, which is false at this point.
                        if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                        {
                            // Any AlternateFolderCreatedBy other than the none constant, compared
                            // case-insensitively, is resolved through the full mapping chain and
                            // replaces the creator id.
                            if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFolderCreatedBy, EXPORT_PROCESS_NONE_CONST, StringComparison.InvariantCultureIgnoreCase))
                            {
                                _folderCreatedById = GetSystemUserMapping(_columnMappingSettings.MetadataSettings.AlternateFolderCreatedBy, false, _columnMappingSettings.MetadataSettings.AlternateFolderCreatedBy);
                                // If the alternate does not resolve either, the original text is
                                // kept and later reported as an error.
                                if (_folderCreatedById == EXPORT_PROCESS_NOTMAPPED_CONST || _folderCreatedById == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                                {
                                    mapped = false;
                                }
                                else
                                {
                                    // The alternate resolved, so the text becomes an informational
                                    // note naming it rather than an error.
                                    sFolderCreatedBy = EXPORT_PROCESS_SYSTEM_USER_ERROR_INFO + _columnMappingSettings.MetadataSettings.AlternateFolderCreatedBy + EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_INFO;
                                    mapped = true;
                                }
                            }
                            else
                            {
                                // With no alternate configured, the text names
                                // _destinationDomainUserName and counts as handled, while
                                // _folderCreatedById keeps the value returned earlier.
                                mapped = true;
                                sFolderCreatedBy = EXPORT_PROCESS_SYSTEM_USER_ERROR_INFO + _destinationDomainUserName + EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_INFO;
                            }
                        }
                        // mapped decides the outcome. If true, the text is stored as-is and the
                        // error flag is cleared; otherwise the text is prefixed with
                        // INFO_ACTION_STRING and the error flag is set.
                        if (sFolderCreatedBy != string.Empty)
                        {
                            if (mapped)
                            {
                                _isCreatedByError = false;
                                _createdByErrorDescription = sFolderCreatedBy;
                            }
                            else
                            {
                                _isCreatedByError = true;
                                _createdByErrorDescription = AppendActionString(INFO_ACTION_STRING, sFolderCreatedBy);
                            }
                        }
                    }
                }
            }
            else
            {
                // A failed service check marks the creator as an error that carries the service
                // message, and no lookup is made.
                _isCreatedByError = true;
                _createdByErrorDescription = AppendActionString(EXPORT_PROCESS_COLUMNNAME_INFO, spErrorMessage);
            }
            // The modifier half repeats the creator steps with the modifier settings and fields,
            // and its notes use the MODIFIEDBY variant of the site-admin text.
            spErrorMessage = CheckServiceStatusForSystemUser(false, false);
            if (spErrorMessage == "")
            {
                // Skipped entirely when modifier import is off, which leaves the modifier fields
                // untouched.
                if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                {
                    string sFolderModifiedBy = "";
                    sUserOption = _columnMappingSettings.MetadataSettings.FolderModifiedByOptions;
                    switch (sUserOption)
                    {
                        case SystemUserUpdateOptions.NotApplicable:
                            _folderModifiedBy = "";
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            {
                                RpcColumn sActualModifiedByCol = null;
                                // Uses the same rule as for the creator. A mapped modifier column
                                // is read from _propertiesTable; otherwise the source folder's
                                // modifier id is resolved from the source web.
                                if (_listCache.MappedSystemFields.TryGetValue(sActualModifiedBy, out sActualModifiedByCol))
                                {
                                    if (sActualModifiedByCol != null && _propertiesTable[RpcText.GetRpcInternalName(sActualModifiedByCol.FieldName)] != null)
                                    {
                                        _folderModifiedById = GetSystemUserMapping(_propertiesTable[RpcText.GetRpcInternalName(sActualModifiedByCol.FieldName)].ToString(), false, _folderModifiedBy);
                                    }
                                }
                                else
                                {
                                    // The trimmed current name is passed as the fallback match
                                    // name, and the source modifier id is resolved with
                                    // isFromSource true.
                                    _folderModifiedBy = _folderModifiedBy.Trim();
                                    _folderModifiedById = GetSystemUserMapping(_sourceFolderModifiedByID, true, _folderModifiedBy);
                                }
                                break;
                            }
                        case SystemUserUpdateOptions.Specified:
                            // The configured fixed modifier name is resolved directly through the
                            // mapping chain.
                            _folderModifiedBy = _columnMappingSettings.MetadataSettings.FolderModifiedBy;
                            _folderModifiedById = GetSystemUserMapping(_folderModifiedBy, false, _folderModifiedBy);
                            break;
                        case SystemUserUpdateOptions.ExternalColumn:
                            {
                                // A missing metadata row or column records only not-found text for
                                // the modifier, with no lookup.
                                if (_metadataRow != null)
                                {
                                    if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FolderModifiedBy))
                                    {
                                        _folderModifiedBy = _metadataRow[_columnMappingSettings.MetadataSettings.FolderModifiedBy].ToString();
                                        _folderModifiedById = GetSystemUserMapping(_folderModifiedBy, false, _folderModifiedBy);
                                    }
                                    else
                                    {
                                        sFolderModifiedBy = EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST1 + _columnMappingSettings.MetadataSettings.FolderModifiedBy + EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST2;
                                    }
                                }
                                else
                                {
                                    sFolderModifiedBy = EXPORT_PROCESS_METADATA_COLUMN_NOT_FOUND_CONST;
                                }
                                break;
                            }
                    }
                    // Non-empty text here means the modifier goes through the alternate-user step.
                    sFolderModifiedBy = sFolderModifiedBy + GetSystemUserMessage(CONSTSystemUserUpdateOptions.ModifiedByOption, _folderModifiedBy, _folderModifiedById);
                    if (sFolderModifiedBy != string.Empty)
                    {
                        if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                        {
                            if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFolderModifiedBy, EXPORT_PROCESS_NONE_CONST, StringComparison.InvariantCultureIgnoreCase))
                            {
                                // The alternate modifier replaces the id; if it stays unresolved,
                                // mapped becomes false and the text is reported as an error.
                                _folderModifiedById = GetSystemUserMapping(_columnMappingSettings.MetadataSettings.AlternateFolderModifiedBy, false, _columnMappingSettings.MetadataSettings.AlternateFolderModifiedBy);
                                if (_folderModifiedById == EXPORT_PROCESS_NOTMAPPED_CONST || _folderModifiedById == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                                {
                                    mapped = false;
                                }
                                else
                                {
                                    // The alternate resolved, so the note names it and no error is
                                    // flagged.
                                    sFolderModifiedBy = EXPORT_PROCESS_SYSTEM_USER_ERROR_INFO + _columnMappingSettings.MetadataSettings.AlternateFolderModifiedBy + EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_MODIFIEDBY_INFO;
                                    mapped = true;
                                }
                            }
                            else
                            {
                                // No alternate is configured, so the text names
                                // _destinationDomainUserName and is treated as information, not as
                                // an error.
                                sFolderModifiedBy = EXPORT_PROCESS_SYSTEM_USER_ERROR_INFO + _destinationDomainUserName + EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_MODIFIEDBY_INFO;
                                mapped = true;
                            }
                        }
                        if (sFolderModifiedBy != string.Empty)
                        {
                            if (mapped)
                            {
                                _isModifiedByError = false;
                                _modifiedByErrorDescription = sFolderModifiedBy;
                                return;
                            }
                            _isModifiedByError = true;
                            _modifiedByErrorDescription = AppendActionString(INFO_ACTION_STRING, sFolderModifiedBy);
                            return;
                        }
                    }
                }
            }
            else
            {
                // A failed service check for the modifier stores the service message as an error,
                // prefixed with EXPORT_PROCESS_USERNAME_INFO; the creator uses
                // EXPORT_PROCESS_COLUMNNAME_INFO instead.
                _isModifiedByError = true;
                _modifiedByErrorDescription = AppendActionString(EXPORT_PROCESS_USERNAME_INFO, spErrorMessage);
            }            
        }

        /// <summary>
        /// Returns SystemUserMapping Value
        /// </summary>
        /// <param name="userName">user name or source user id to resolve.</param>
        /// <param name="isFromSource">true if the user details are read from the source site.</param>
        /// <param name="name">user name used when no source details are read.</param>
        /// <returns>destination user id.</returns>
        private string GetSystemUserMapping(string userName, bool isFromSource, string name)
        {
            // name seeds both the display name and the login. id starts as not mapped, so it stays
            // that way unless one of the stages below resolves it.
            string _userName = name;
            string _userLogin = name;
            string sourceId = string.Empty;
            string id = EXPORT_PROCESS_NOTMAPPED_CONST;
            string destinationUser = string.Empty;
            string dName = string.Empty;
            string mname = string.Empty;
            // Each stage logs its input under CONSTSystemUserMapping, starting with the value
            // being resolved.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_UTILITY_ADMIN, userName);
            if (isFromSource)
            {
                // With isFromSource, userName is a source user id. Its properties supply the
                // login, the mname value, the display name and the source id used for matching.
                // When no properties come back, the login and the display name stay equal to name.
                var sourceUserAttributes = _sourceList.GetParentWeb().GetUserProperties(userName, UserIDQueryType.UserIDInfo, false);
                if (sourceUserAttributes != null && sourceUserAttributes.Count > 0)
                {
                    _userLogin = sourceUserAttributes[EXPORT_PROCESS_INFO_ACCOUNTNAME].ToString();
                    mname = sourceUserAttributes[EXPORT_PROCESS_INFO_USERNAME].ToString();
                    _userName = sourceUserAttributes[EXPORT_PROCESS_INFO_DISPLAYNAME].ToString();
                    sourceId = sourceUserAttributes[EXPORT_PROCESS_INFO_ID].ToString();
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, EXPORT_PROCESS_UTILITY_ACCOUNTDETAILS, _userLogin, mname, _userName, sourceId);
                }
            }
            else
            {
                // Otherwise userName itself is the login, and name is used only as an extra match
                // candidate.
                _userLogin = userName;
            }
            // For a login such as DOMAIN\jdoe the display name becomes jdoe, the text after the
            // last backslash; a login without a backslash keeps the name set above.
            if (_userLogin.Contains("\\"))
            {
                _userName = _userLogin.Substring(_userLogin.LastIndexOf("\\") + 1);
            }
            ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_UTILITY_LOCALPART, _userLogin);
            // dName, the GetUserName result for the login, is another match candidate.
            dName = GetUserName(_userLogin);
            ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_UTILITY_NAME, dName);
            try
            {
                // The explicit user-mapping list is tried first, but only when user mapping
                // settings exist and contain entries.
                if (_userMappingSettings != null && _userMappingSettings.PermissionsMapping.UsersList.Count > 0)
                {
                    // A direct lookup runs before the list, with mname first and the login second;
                    // a matching list entry below overwrites this id.
                    if (!string.IsNullOrEmpty(mname))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_UTILITY_MAIL, mname);
                        id = GetUserId(mname, _taskSettings.Metadata.SystemUserIDQueryType);
                    }
                    if (id == EXPORT_PROCESS_NOTMAPPED_CONST || id == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_UTILITY_ACCOUNTLOGIN, _userLogin);
                        id = GetUserId(_userLogin, _taskSettings.Metadata.SystemUserIDQueryType);
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_UTILITY_ID, id);
                    }
                    List<MappingUsers> temp = _userMappingSettings.PermissionsMapping.UsersList;
                    // The first entry whose Source equals any of six candidates, ignoring case,
                    // wins and ends the loop even if its Destination does not resolve. The
                    // candidates are the login, mname, dName, the name argument, the display name
                    // and the source id.
                    foreach (MappingUsers temp1 in temp)
                    {
                        if (string.Equals(temp1.Source, _userLogin, StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(temp1.Source, mname, StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(temp1.Source, dName, StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(temp1.Source, name, StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(temp1.Source, _userName, StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(temp1.Source, sourceId, StringComparison.InvariantCultureIgnoreCase))
                        {
                            destinationUser = temp1.Destination;
                            id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                            break;
                        }
                    }
                    if (id == EXPORT_PROCESS_NOTMAPPED_CONST || id == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                    {
                        // If nothing has resolved so far, the first entry whose trimmed Source
                        // equals EXPORT_PROCESS_DEFAULT_CONST supplies a catch-all destination.
                        var rowCount1 = from MappingUsers user in temp where string.Equals(user.Source.Trim(), EXPORT_PROCESS_DEFAULT_CONST, StringComparison.InvariantCultureIgnoreCase) select user;
                        if ((rowCount1 != null) && (rowCount1.Count() > 0))
                        {
                            MappingUsers rowUserMapping;
                            rowUserMapping = rowCount1.FirstOrDefault();
                            destinationUser = rowUserMapping.Destination;
                            id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                        }
                    }
                    // Any resolved id ends the method here and is recorded against the login.
                    // destinationUser is still empty when the id came from the direct lookups
                    // rather than from a list entry.
                    if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                    {
                        AddUserMappingRow(_userLogin, destinationUser);
                        return id;
                    }
                }
            }
            catch (Exception exc)
            {
                // Exceptions from this stage are logged, and the domain-mapping stage still runs.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(EXP_PRCS_LOG_USRMAPVLD, CONSTSystemUserMapping, exc.Message);
            }
            try
            {
                // Domain mapping builds a destination account from the user's domain and account
                // name, as GetUserDomain and GetUserName return them for the login.
                if (_domainMappingSettings != null && _domainMappingSettings.PermissionsMapping.DomainsList.Count > 0)
                {
                    List<MappingDomains> temp2 = _domainMappingSettings.PermissionsMapping.DomainsList;
                    string userDomain = GetUserDomain(_userLogin);
                    string userAccountName = GetUserName(_userLogin);
                    foreach (MappingDomains destinationDomain in temp2)
                    {
                        // Source may list several domains separated by commas; each one is trimmed
                        // and compared case-insensitively with the user's domain.
                        string[] sourceDomains = destinationDomain.Source.Split(new char[] { ',' });
                        foreach (string sourceDomain in sourceDomains)
                        {
                            if (string.Equals(sourceDomain.Trim(), userDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (destinationDomain.Destination.Contains("@"))
                                {
                                    destinationUser = userAccountName + "@" + destinationDomain.Destination;
                                }
                                else
                                {
                                    destinationUser = destinationDomain.Destination + "\\" + userAccountName;
                                }

                                id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                                // The break leaves only the inner loop, so later domain entries
                                // are still checked, and a later match overwrites destinationUser
                                // and id.
                                break;
                            }
                        }
                    }
                    // A resolved domain result is recorded against the login and returned.
                    if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                    {
                        AddUserMappingRow(_userLogin, destinationUser);
                        return id;
                    }
                }
            }
            catch (Exception exc)
            {
                // Exceptions here are also only logged, and the direct lookups follow.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(EXP_PRCS_LOG_USRMAPVLD, CONSTSystemUserMapping, exc.Message);
            }
            // The login itself is looked up at the destination, where an empty id also counts as
            // unresolved. mname is tried next, and its result is returned without recording a
            // mapping row.
            id = GetUserId(_userLogin, _taskSettings.Metadata.SystemUserIDQueryType);
            if (id == EXPORT_PROCESS_NOTMAPPED_CONST || id == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED || id == "")
            {
                if (!string.IsNullOrEmpty(mname))
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(INFO, CONSTSystemUserMapping, EXPORT_PROCESS_RESOLVING_PERSONALMAIL, mname);
                    id = GetUserId(mname, _taskSettings.Metadata.SystemUserIDQueryType);
                    if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                    {
                        return id;
                    }
                }
            }
            // This is the last resort while id is still a NOTMAPPED constant. It uses the running
            // user if MapToRunningUser is set, and otherwise a configured MappedUserName.
            if (id == EXPORT_PROCESS_NOTMAPPED_CONST || id == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
            {
                if (_taskSettings.Lookup.MapToRunningUser)
                {
                    string userName1 = string.Empty;
                    if (_taskSettings.DestinationSite.Provider == StsProvider.SPOnline)
                    {
                        // For SharePoint Online the running user comes from the destination web's
                        // request manager; for other providers it is _destinationDomainUserName.
                        userName1 = _destinationList.GetParentWeb().RequestManager.GetCurrentLoggedInUser();
                    }
                    else
                    {
                        userName1 = _destinationDomainUserName;
                    }
                    id = GetUserId(userName1, _taskSettings.Metadata.SystemUserIDQueryType);
                }
                else if (!string.IsNullOrEmpty(_taskSettings.Lookup.MappedUserName))
                {
                    id = GetUserId(_taskSettings.Lookup.MappedUserName, _taskSettings.Metadata.SystemUserIDQueryType);
                }
            }
            // The id can still be a NOTMAPPED constant when no stage and no fallback resolved it,
            // which is why SetSystemUsers compares the result with both constants.
            return id;
        }

        /// <summary>
        /// Returns the destination user Id and name mapped in mapping settings.
        /// </summary>
        /// <param name="mValue">source user name.</param>
        /// <param name="destinationUser">destination user name.</param>
        /// <param name="id">destination user id.</param>
        /// <returns>true if mapped, false if not mapped.</returns>
        private bool QueryMappedDomain(string mValue, ref string destinationUser, ref string id)
        {
            // Returns true whenever id ends up resolved, including through the running-user or
            // MappedUserName fallback and not only through a domain entry. id is reset to not
            // mapped on every call.
            bool isMapped = false;
            id = EXPORT_PROCESS_NOTMAPPED_CONST;
            try
            {
                // Domain mapping applies only when a domain template is named and the domain list
                // has entries; otherwise only the fallback below can resolve the user.
                if (!string.IsNullOrEmpty(_taskSettings.Lookup.DomainTemplateName) && _domainMappingSettings != null && _domainMappingSettings.PermissionsMapping.DomainsList.Count > 0)
                {
                    List<MappingDomains> temp = _domainMappingSettings.PermissionsMapping.DomainsList;
                    // destinationUser defaults to the input, so the caller sees the input
                    // unchanged when no entry matches.
                    destinationUser = mValue;
                    string userDomain = GetUserDomain(mValue);
                    string userAccountName = GetUserName(mValue);
                    // A value with no domain is looked up by full name on the source web, which is
                    // the source list's parent web or _sourceWeb when no list is set. The returned
                    // value then supplies the domain and the account name.
                    if (string.IsNullOrEmpty(userDomain))
                    {
                        string sourceName = string.Empty;
                        if (_sourceList != null)
                        {
                            _sourceList.GetParentWeb().GetUserValueAndID(mValue, UserIDQueryType.FullName, ref sourceName);
                        }
                        else
                        {
                            _sourceWeb.GetUserValueAndID(mValue, UserIDQueryType.FullName, ref sourceName);
                        }
                        if (!string.IsNullOrEmpty(sourceName))
                        {
                            userDomain = GetUserDomain(sourceName);
                            userAccountName = GetUserName(sourceName);
                        }
                    }
                    foreach (MappingDomains destinationDomain in temp)
                    {
                        string[] sourceDomains = destinationDomain.Source.Split(new char[] { ',' });
                        foreach (string sourceDomain in sourceDomains)
                        {
                            // A matching entry whose destination does not resolve does not stop
                            // the search; the first destination that resolves is recorded and
                            // returned.
                            if (string.Equals(sourceDomain.Trim(), userDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (destinationDomain.Destination.Contains("@"))
                                {
                                    destinationUser = userAccountName + "@" + destinationDomain.Destination;
                                }
                                else
                                {
                                    destinationUser = destinationDomain.Destination + "\\" + userAccountName;
                                }
                                id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                                if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                                {
                                    isMapped = true;
                                    AddUserMappingRow(mValue, destinationUser);
                                    return isMapped;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // Errors are logged, and the fallback below still runs with whatever id was last
                // assigned.
                isMapped = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(EXP_PRCS_LOG_USRMAPVLD, EXP_PRCS_LOG_USRMAPVLD_CATDEBUG, exc.Message);
            }
            // Here an empty id also counts as unresolved and triggers the fallback, and
            // destinationUser is set to the name that the fallback looks up.
            if (id == EXPORT_PROCESS_NOTMAPPED_CONST || id == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED || id == "")
            {
                if (_taskSettings.Lookup.MapToRunningUser)
                {
                    string userName = string.Empty;
                    if (_taskSettings.DestinationSite.Provider == StsProvider.SPOnline)
                    {
                        userName = _destinationList.GetParentWeb().RequestManager.GetCurrentLoggedInUser();
                    }
                    else
                    {
                        userName = _destinationDomainUserName;
                    }
                    destinationUser = userName;
                    id = GetUserId(userName, _taskSettings.Metadata.SystemUserIDQueryType);
                }
                else if (!string.IsNullOrEmpty(_taskSettings.Lookup.MappedUserName))
                {
                    destinationUser = _taskSettings.Lookup.MappedUserName;
                    id = GetUserId(_taskSettings.Lookup.MappedUserName, _taskSettings.Metadata.SystemUserIDQueryType);
                }
            }
            // A resolved id from the fallback returns true as well, even though isMapped stays
            // false.
            if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED && id != "")
            {
                return true;
            }
            return isMapped;
        }

        /// <summary>
        /// Returns the destination user Id and name mapped in mapping settings.
        /// </summary>
        /// <param name="mValue">source user name.</param>
        /// <param name="isFetchingInfoFromSourceRequired">true if fetching is require from the source user information source, false if not.</param>
        /// <param name="destinationUser">destination user name.</param>
        /// <param name="id">destination user id.</param>
        /// <param name="userEmail">source user Email.</param>
        /// <returns>true if source user mapped in mapping settings, false if not mapped.</returns>
        private bool QueryMappedUser(string mValue, bool isFetchingInfoFromSourceRequired, ref string destinationUser, ref string id, ref string userEmail)
        {
            string _userName = string.Empty;
            string _userLogin = string.Empty;
            string dName = string.Empty;
            string sourceUserId = string.Empty;
            // sourceId holds the source web's id for mValue; id starts as not mapped on every
            // call.
            string sourceId = EXPORT_PROCESS_NOTMAPPED_CONST;
            bool isMapped = false;
            id = EXPORT_PROCESS_NOTMAPPED_CONST;
            try
            {
                string value = string.Empty;
                RpcWeb web;
                // The source web is the source list's parent web when a list is set, and
                // _sourceWeb otherwise.
                if (_sourceList != null)
                {
                    web = _sourceList.GetParentWeb();
                }
                else
                {
                    web = _sourceWeb;
                }
                value = string.Empty;
                // mValue is looked up by full name. A resolved source id allows its account
                // properties to be read, and userEmail is filled from them for the caller even if
                // no mapping follows.
                sourceId = web.GetUserValueAndID(mValue, UserIDQueryType.FullName, ref value);
                if (sourceId != EXPORT_PROCESS_NOTMAPPED_CONST && sourceId != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                {
                    var sourceUserProperties = web.GetUserProperties(sourceId, UserIDQueryType.UserIDInfo, false);
                    if (sourceUserProperties != null)
                    {
                        _userLogin = sourceUserProperties[EXPORT_PROCESS_INFO_ACCOUNTNAME].ToString();
                        userEmail = sourceUserProperties[EXPORT_PROCESS_INFO_USERNAME].ToString();
                        _userName = sourceUserProperties[EXPORT_PROCESS_INFO_DISPLAYNAME].ToString();
                        sourceUserId = sourceUserProperties[EXPORT_PROCESS_INFO_ID].ToString();
                    }
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(EXP_PRCS_LOG_USRMAPVLD, INPUT, _userLogin, userEmail, _userName, sourceUserId);
                }
                else
                {
                    // When mValue is not resolved as a source user, it is taken as the login
                    // itself.
                    _userLogin = mValue;
                    if (_userLogin.Contains("\\"))
                    {
                        _userName = _userLogin.Substring(_userLogin.LastIndexOf("\\") + 1);
                    }
                }
                if (_userLogin.Contains("\\"))
                {
                    _userName = _userLogin.Substring(_userLogin.LastIndexOf("\\") + 1);
                }
                dName = GetUserName(_userLogin);
                // With a user template named, mapping runs only if the list has entries. Without a
                // template, the login is looked up directly and becomes the destination name.
                if (!string.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName))
                {
                    if (_userMappingSettings != null && _userMappingSettings.PermissionsMapping.UsersList.Count > 0)
                    {
                        // mValue itself is looked up first as a baseline, so a user with no list
                        // entry can still resolve under the same name at the destination.
                        destinationUser = mValue;
                        id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                        List<MappingUsers> temp = _userMappingSettings.PermissionsMapping.UsersList;
                        foreach (MappingUsers temp1 in temp)
                        {
                            // Six candidates are compared case-insensitively with each Source. A
                            // match returns only if its Destination resolves; otherwise the loop
                            // continues, with id holding that failed result.
                            if (string.Equals(mValue, temp1.Source, StringComparison.InvariantCultureIgnoreCase)
                                || string.Equals(_userLogin, temp1.Source, StringComparison.InvariantCultureIgnoreCase)
                                || string.Equals(userEmail, temp1.Source, StringComparison.InvariantCultureIgnoreCase)
                                || string.Equals(dName, temp1.Source, StringComparison.InvariantCultureIgnoreCase)
                                || string.Equals(_userName, temp1.Source, StringComparison.InvariantCultureIgnoreCase)
                                || string.Equals(sourceUserId, temp1.Source, StringComparison.InvariantCultureIgnoreCase))
                            {
                                destinationUser = temp1.Destination;
                                id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                                if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                                {
                                    isMapped = true;
                                    AddUserMappingRow(mValue, destinationUser);
                                    return isMapped;
                                }
                            }
                        }
                        // The default entry is consulted only when the last lookup left id
                        // unresolved. For example, a resolved baseline with no matching entry
                        // skips it and later returns true, with destinationUser equal to mValue.
                        if ((id == EXPORT_PROCESS_NOTMAPPED_CONST) || (id == EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED))
                        {
                            var rowCount1 = from MappingUsers user in temp where string.Equals(user.Source.Trim(), EXPORT_PROCESS_DEFAULT_CONST, StringComparison.InvariantCultureIgnoreCase) select user;
                            if ((rowCount1 != null) && (rowCount1.Count() > 0))
                            {
                                MappingUsers rowUserMapping;
                                rowUserMapping = rowCount1.FirstOrDefault();
                                destinationUser = rowUserMapping.Destination;
                                id = GetUserId(destinationUser, _taskSettings.Metadata.SystemUserIDQueryType);
                                if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
                                {
                                    isMapped = true;
                                    AddUserMappingRow(mValue, destinationUser);
                                    return isMapped;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Without a user template, the login derived above is looked up directly and
                    // used as the destination name.
                    id = GetUserId(_userLogin, _taskSettings.Metadata.SystemUserIDQueryType);
                    destinationUser = _userLogin;
                }
            }
            catch (Exception exc)
            {
                // Errors are logged, and the method falls through to the final check with the last
                // assigned id.
                isMapped = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(EXP_PRCS_LOG_USRMAPVLD, EXP_PRCS_LOG_USRMAPVLD_CATDEBUG, exc.Message);
            }
            // Any resolved, non-empty id counts as mapped here, so a baseline or direct lookup
            // also yields true.
            if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED && id != "")
            {
                return true;
            }
            return isMapped;
        }

        /// <summary>
        /// Returns the destination user id and name mapped in the email id mapping
        /// </summary>
        /// <param name="userEmail">user e-mail to resolve first.</param>
        /// <param name="mValue">user name to resolve when the e-mail is not found.</param>
        /// <param name="destinationUser">destination user name.</param>
        /// <param name="id">destination user id.</param>
        /// <returns>true if the user was resolved, false if not.</returns>
        private bool QueryEmailMapping(string userEmail, string mValue, ref string destinationUser, ref string id)
        {
            bool isMapped = false;
            id = EXPORT_PROCESS_NOTMAPPED_CONST;
            // The e-mail is tried first at the destination, and if it resolves it becomes
            // destinationUser.
            id = GetUserId(userEmail, _taskSettings.Metadata.SystemUserIDQueryType);
            if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
            {
                destinationUser = userEmail;
                return true;
            }
            // Otherwise mValue is tried the same way.
            id = GetUserId(mValue, _taskSettings.Metadata.SystemUserIDQueryType);
            if (id != EXPORT_PROCESS_NOTMAPPED_CONST && id != EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED)
            {
                destinationUser = mValue;
                return true;
            }
            // When neither resolved, the method returns false, leaves destinationUser unchanged,
            // and id holds the result of the mValue lookup.
            return isMapped;
        }
    }
}

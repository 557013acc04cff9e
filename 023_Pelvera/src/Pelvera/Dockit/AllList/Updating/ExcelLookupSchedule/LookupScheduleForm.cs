/*
 * Checks and resolves per-item metadata for an update run against a destination list: the Created
 * By and Modified By users and the folder or file content type. Each check takes its value from
 * the import settings, the current lookup row, or a function result. If that fails, it tries the
 * batch alternates and then the user and domain mapping templates. Results are left in shared
 * fields such as strCreatedBy, strModifiedBy, strFCTValue, contentType and the error flags, and
 * resolved values are written onto the ListItemUpdate. ResetItemValues sets _lookupFileData to
 * null, and the checks read lookup columns only while that row is non-null. GetLookupRows and
 * LoadFolderProperties supply the lookup rows and folder metadata these checks work from.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using System.Web.Services.Protocols;
using System.Linq;

using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.AllList.Updating.DataManagement;
using Pelvera.DocKIT.AllList.Updating.ProcessManagement;
using Pelvera.SharePoint.Remoting.SiteManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.DocKIT.Controls;

namespace Pelvera.DocKIT.AllList.Updating.ExcelLookupSchedule
{
    public partial class LookupScheduleForm : ScheduleFormBase, IScheduleLauncher
    {
        /// <summary>
        /// Runs the Created By section and then the Modified By section, each only when its import
        /// flag is set. A section resets its own flag and message and validates the user settings.
        /// It then picks the user by option and, on failure, falls back to the batch alternate, the
        /// user mapping template and the domain mapping template, in that order. The outcome goes
        /// into strCreatedBy or strModifiedBy and the matching ownership error flag. In batch
        /// execution, a resolved user ID is written onto e.
        /// </summary>
        private void VerifyOwnership(ListItemUpdate e)
        {
            string strErrorMessage = string.Empty;
            #region "created by"
            if (_importSettings.Metadata.ImportFileCreatedBy)
            {
                int intUserID = 0;
                string strTemp = string.Empty;
                #region "verify created by"
                // These are reset at the start of the section, so a previous item's flags and text
                // never carry over. _isAlternateValueUsed is shared with the Modified By section
                // and VerifyContentType, which reset it again when they run.
                _isAlternateValueUsed = false;
                string strDestinationUser = "";
                _isOwnershipErrorInCreatedBy = false;
                strCreatedBy = "";
                // A non-empty result here skips every lookup and goes straight to the else branch
                // at the end, which flags the error with the settings message.
                strErrorMessage = ValidateUserSettings(true, true);
                if (string.IsNullOrEmpty(strErrorMessage))
                {

                    // Only Blank makes no user query; it leaves intUserID at 0 and the message
                    // empty, so nothing is flagged and nothing is written in batch mode.
                    switch (_importSettings.Metadata.FileCreatedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.Blank:
                            _createdByObj = "";
                            break;
                        case MetadataSystemUserUpdateOptions.Specific:
                            _createdByObj = _importSettings.Metadata.FileCreatedBy;
                            // GetUserID returns the ID as a string. Convert.ToInt32 turns it into
                            // a number, and zero or less counts as not found. A non-numeric string
                            // would make Convert.ToInt32 throw, and this method has no catch.
                            strResult = _destinationList.GetUserManager().GetUserID(_createdByObj, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _createdByErrorCode);
                            intUserID = Convert.ToInt32(strResult);
                            if (intUserID <= 0)
                            {
                                strErrorMessage = StringResources.Current.CreatedByUserNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(_createdByObj);
                            }
                            break;
                        case MetadataSystemUserUpdateOptions.Import:
                            // With no lookup row, the Import option sets no message and makes no
                            // query, so intUserID stays 0 and the item passes without a user.
                            if (_lookupFileData != null)
                            {
                                if (_dataTable.Columns.Contains(_importSettings.Metadata.FileCreatedBy))
                                {
                                    _createdByObj = _lookupFileData[_importSettings.Metadata.FileCreatedBy].ToString();
                                }
                                else
                                {
                                    // The user lookup below still runs with the current
                                    // _createdByObj after this message is set. If that lookup
                                    // fails, its not-found text replaces this column message.
                                    strErrorMessage = StringResources.Current.LookupColumnPrefix() + _importSettings.Metadata.FileCreatedBy + StringResources.Current.LookupColumnNotFoundSuffix();
                                }

                                strResult = _destinationList.GetUserManager().GetUserID(_createdByObj, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _createdByErrorCode);
                                intUserID = Convert.ToInt32(strResult);
                                if (intUserID <= 0)
                                {
                                    strErrorMessage = StringResources.Current.LookupCreatedByUserNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(_createdByObj);
                                }
                            }
                            break;
                        default:
                            strErrorMessage = StringResources.Current.InvalidOptionPrefix() + _importSettings.Metadata.FileCreatedByOptions.ToString() + StringResources.Current.InvalidCreatedByOptionSuffix();
                            break;
                    }
                    // strDestinationUser keeps the source user name for the mapping steps, because
                    // the fallbacks overwrite strResult and intUserID but look up mappings by this
                    // name.
                    strDestinationUser = _createdByObj;
                    if (!string.IsNullOrEmpty(strErrorMessage))
                    {
                        #region "validation for alterDisabled user"
                        // Fallbacks apply only when a batch source exists and its format equals
                        // the alternate batch format. Otherwise the first failure message stands
                        // and is flagged below.
                        if (objBatchSource != null && batchFileFormat == StringResources.Current.AlternateBatchFormat())
                        {
                            // Example: if the alternate setting is anything other than the
                            // no-alternate marker, that alternate user is queried. On success,
                            // intUserID is above 0 and strResult holds the alternate's ID.
                            if (string.Equals(objBatchSource.MetadataSettings.AlternateFileCreatedBy, StringResources.Current.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase) == false)
                            {
                                // verify created by
                                strResult = _destinationList.GetUserManager().GetUserID(objBatchSource.MetadataSettings.AlternateFileCreatedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _createdByErrorCode);
                                intUserID = Convert.ToInt32(strResult);
                                if (intUserID <= 0)
                                {
                                    strTemp = StringResources.Current.AlternateCreatedByNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(objBatchSource.MetadataSettings.AlternateFileCreatedBy);
                                }
                                // strTemp starts empty in this section and is filled only when the
                                // alternate query fails, so empty here means the alternate
                                // resolved.
                                if (string.IsNullOrEmpty(strTemp))
                                {
                                    // On success the message becomes an informational note naming
                                    // the alternate, and the flag set below stops both mapping
                                    // steps from running.
                                    strErrorMessage = StringResources.Current.AlternateValuePrefix() + objBatchSource.MetadataSettings.AlternateFileCreatedBy + StringResources.Current.AlternateCreatedBySuffix();
                                    _isAlternateValueUsed = true;
                                }
                                else
                                {
                                    // When the alternate also fails, the message names both the
                                    // original and the alternate user, and the mapping steps below
                                    // still get a chance to resolve the user.
                                    strErrorMessage = StringResources.Current.CreatedByUserPrefix() + objBatchSource.MetadataSettings.FileCreatedBy + StringResources.Current.AlternateUserSeparator() + objBatchSource.MetadataSettings.AlternateFileCreatedBy + StringResources.Current.AlternateCreatedByInvalidSuffix();
                                }

                            }
                            else
                            {
                                // With no alternate configured, the item is marked as using the
                                // alternate and the note names _targetName. intUserID keeps its
                                // failed value, so no user is written in batch mode.
                                _isAlternateValueUsed = true;
                                strErrorMessage = StringResources.Current.AlternateValuePrefix() + _targetName + StringResources.Current.AlternateCreatedBySuffix();
                            }

                            // The user mapping runs only when an alternate was configured but did
                            // not resolve, since both other outcomes set _isAlternateValueUsed.
                            if (string.IsNullOrEmpty(strErrorMessage) == false && _isAlternateValueUsed == false)
                            {
                                // The user template maps source names to destination names. The
                                // first entry whose Source equals the destination user, ignoring
                                // case, gives the name to query.
                                permissionsMappingSettings = PermissionsMappingSettings.Load(_importSettings.Lookup.UserTemplateName, true, false);
                                List<MappingUsers> userList = permissionsMappingSettings.PermissionsMapping.UsersList;

                                string userMappingValue = string.Empty;
                                foreach (MappingUsers user in userList)
                                {
                                    if (string.Equals(user.Source, strDestinationUser, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        userMappingValue = user.Destination;
                                        break;
                                    }
                                }

                                // If no entry matches, intUserID still holds the failed alternate
                                // result, so the check below replaces the message with the
                                // not-mapped text.
                                if (string.IsNullOrEmpty(userMappingValue) == false)
                                {
                                    strResult = _destinationList.GetUserManager().GetUserID(userMappingValue, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _createdByErrorCode);
                                    intUserID = Convert.ToInt32(strResult);
                                    if (intUserID > 0)
                                    {
                                        strErrorMessage = string.Empty;
                                    }
                                }

                                // Example: with no matching entry, or a mapped name whose query
                                // returns 0, the message becomes the not-mapped text naming
                                // strDestinationUser. That message is what triggers the domain
                                // mapping next.
                                if (intUserID <= 0)
                                {
                                    strErrorMessage = StringResources.Current.CreatedByUserPrefix() + strDestinationUser + StringResources.Current.UserNotMappedSuffix();
                                }
                            }
                            // The domain mapping runs whenever a message is still set and no
                            // alternate was used. The user mapping clears strErrorMessage when it
                            // resolves a user, and this step then does not run.
                            if (string.IsNullOrEmpty(strErrorMessage) == false && _isAlternateValueUsed == false)
                            {
                                permissionsMappingSettings = PermissionsMappingSettings.Load(_importSettings.Lookup.DomainTemplateName, false, true);
                                List<MappingDomains> userList = permissionsMappingSettings.PermissionsMapping.DomainsList;
                                string userMappingValue = string.Empty;
                                // The parser splits strDestinationUser into a domain part and a
                                // logon name. Only the domain is compared against the template,
                                // and the logon name is reused to build the new account name.
                                UserNameParser sa_userName = new UserNameParser();
                                string strTemp1 = sa_userName.GetDomain(strDestinationUser);
                                string strLogonUserName = sa_userName.GetLogonName(strDestinationUser);

                                foreach (MappingDomains user in userList)
                                {
                                    // One template entry may list several source domains separated
                                    // by commas. Each one is trimmed before the case-insensitive
                                    // comparison, so "A, B" matches domain "b".
                                    string[] strVal = user.Source.Split(',');

                                    foreach (string strValue in strVal)
                                    {

                                        if (string.Equals(strValue.Trim(), strTemp1.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // Example: for domain D and logon L, a Destination X
                                            // that contains the UPN marker gives L + UpnSeparator
                                            // + X. Any other X gives X + DomainSeparator + L.
                                            if (user.Destination.Contains(StringResources.Current.UpnMarker()))
                                            {
                                                userMappingValue = strLogonUserName + StringResources.Current.UpnSeparator() + user.Destination;
                                            }
                                            else
                                            {
                                                userMappingValue = user.Destination + StringResources.Current.DomainSeparator() + strLogonUserName;
                                            }
                                            // This break leaves only the inner loop. The outer
                                            // loop keeps going, so when several entries match the
                                            // domain, the last one in the list sets
                                            // userMappingValue.
                                            break;
                                        }
                                    }
                                }
                                if (string.IsNullOrEmpty(userMappingValue) == false)
                                {
                                    strResult = _destinationList.GetUserManager().GetUserID(userMappingValue, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _createdByErrorCode);
                                    intUserID = Convert.ToInt32(strResult);
                                    if (intUserID > 0)
                                    {
                                        strErrorMessage = string.Empty;
                                    }
                                }

                                if (intUserID <= 0)
                                {
                                    strErrorMessage = StringResources.Current.CreatedByUserPrefix() + strDestinationUser + StringResources.Current.UserNotMappedSuffix();
                                }
                            }
                        }
                        #endregion
                    }
                    // A note about a used alternate is kept as plain text without an error flag.
                    // Any other remaining message is formatted with the Created By label and
                    // flagged as an ownership error.
                    if (string.IsNullOrEmpty(strErrorMessage) == false)
                    {
                        if (_isAlternateValueUsed)
                        {
                            strCreatedBy = strErrorMessage;
                        }
                        else
                        {
                            strCreatedBy = FormatError(StringResources.Current.CreatedByLabel(), strErrorMessage);
                            _isOwnershipErrorInCreatedBy = true;
                        }
                    }

                    // In batch execution the Created By field is written with strResult whenever
                    // intUserID is above 0, whichever step resolved it. The condition reduces to
                    // intUserID > 0.
                    if (e.GetContext().IsBatchExecution())
                    {
                        ListFieldInfo property = _destinationList.GetFields().GetItem(StringResources.Current.CreatedByFieldName());
                        if (string.IsNullOrEmpty(strErrorMessage) && intUserID > 0 || intUserID > 0)
                        {
                            e.SetFieldValue(property, strResult);
                        }
                    }
                }
                else
                {
                    // A failed settings validation flags the item without any user query, using
                    // the text returned by ValidateUserSettings.
                    _isOwnershipErrorInCreatedBy = true;
                    strCreatedBy = FormatError(StringResources.Current.CreatedByLabel(), strErrorMessage);
                }
                #endregion
            }
            #endregion
            #region "modified by"
            // Mirrors the Created By section, with its own result, error code and flag fields, and
            // adds the CreatedBy and Administrator options.
            if (_importSettings.Metadata.ImportFileModifiedBy)
            {
                int intUserID = 0;
                string strTemp = string.Empty;
                #region "verify modified by"
                // Resetting the shared flag here means that, after this method,
                // _isAlternateValueUsed reflects the Modified By outcome whenever this section
                // runs.
                _isAlternateValueUsed = false;
                string strDestinationUser = "";
                _isOwnershipErrorInModifiedBy = false;
                strModifiedBy = "";
                // The second argument differs from the Created By call; a non-empty result skips
                // to the else branch at the end of the section.
                strErrorMessage = ValidateUserSettings(true, false);
                if (string.IsNullOrEmpty(strErrorMessage))
                {
                    switch (_importSettings.Metadata.FileModifiedByOptions)
                    {
                        case MetadataSystemUserUpdateOptions.Blank:
                            _modifiedByObj = "";
                            break;
                        case MetadataSystemUserUpdateOptions.Specific:
                            _modifiedByObj = _importSettings.Metadata.FileModifiedBy;
                            strModifiedByResult = _destinationList.GetUserManager().GetUserID(_modifiedByObj, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _modifiedByErrorCode);
                            intUserID = Convert.ToInt32(strModifiedByResult);
                            if (intUserID <= 0)
                            {
                                strErrorMessage = StringResources.Current.ModifiedByUserNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(_modifiedByObj);
                            }
                            break;
                        case MetadataSystemUserUpdateOptions.Import:
                            if (_lookupFileData != null)
                            {
                                if (_dataTable.Columns.Contains(_importSettings.Metadata.FileModifiedBy))
                                {
                                    _modifiedByObj = _lookupFileData[_importSettings.Metadata.FileModifiedBy].ToString();
                                }
                                else
                                {
                                    strErrorMessage = StringResources.Current.LookupColumnPrefix() + _importSettings.Metadata.FileModifiedBy + StringResources.Current.LookupColumnNotFoundSuffix();
                                }

                                // As with Created By, a missing column leaves its message in place
                                // only if this query succeeds; a failed query replaces it with the
                                // not-found text.
                                strModifiedByResult = _destinationList.GetUserManager().GetUserID(_modifiedByObj, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _modifiedByErrorCode);
                                intUserID = Convert.ToInt32(strModifiedByResult);
                                if (intUserID <= 0)
                                {
                                    strErrorMessage = StringResources.Current.ModifiedByUserNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(_modifiedByObj);
                                }
                            }
                            break;
                        case MetadataSystemUserUpdateOptions.CreatedBy:
                        case MetadataSystemUserUpdateOptions.Administrator:
                            // Both the CreatedBy and Administrator options take the author ID
                            // already held by e instead of querying the user manager. Example: an
                            // author ID of 7 becomes "7", converts to 7 and passes the check.
                            strModifiedByResult = e.GetAuthorID().ToString();
                            intUserID = Convert.ToInt32(strModifiedByResult);
                            if (intUserID <= 0)
                            {
                                strErrorMessage = StringResources.Current.ModifiedByUserNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(_modifiedByObj);
                            }
                            break;

                        default:
                            strErrorMessage = StringResources.Current.InvalidOptionPrefix() + _importSettings.Metadata.FileModifiedByOptions.ToString() + StringResources.Current.InvalidModifiedByOptionSuffix();
                            break;
                    }
                    // The CreatedBy and Administrator options do not assign _modifiedByObj, so the
                    // mapping steps use whatever name that field already holds.
                    strDestinationUser = _modifiedByObj;
                    if (!string.IsNullOrEmpty(strErrorMessage))
                    {
                        #region "validation for alterDisabled user"
                        // Same fallback chain as Created By: first the batch alternate, then the
                        // user template, then the domain template, each only while a message
                        // remains and no alternate was used.
                        if (objBatchSource != null && batchFileFormat == StringResources.Current.AlternateBatchFormat())
                        {
                            if (string.Equals(objBatchSource.MetadataSettings.AlternateFileModifiedBy, StringResources.Current.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase) == false)
                            {
                                // verify modified by
                                strModifiedByResult = _destinationList.GetUserManager().GetUserID(objBatchSource.MetadataSettings.AlternateFileModifiedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _modifiedByErrorCode);
                                intUserID = Convert.ToInt32(strModifiedByResult);
                                if (intUserID <= 0)
                                {
                                    strTemp = StringResources.Current.AlternateModifiedByNotFound() + Pelvera.Windows.Application.Text.StringFormat.Quotes(objBatchSource.MetadataSettings.AlternateFileModifiedBy);
                                }
                                if (string.IsNullOrEmpty(strTemp))
                                {
                                    strErrorMessage = StringResources.Current.AlternateValuePrefix() + objBatchSource.MetadataSettings.AlternateFileModifiedBy + StringResources.Current.AlternateModifiedBySuffix();
                                    _isAlternateValueUsed = true;
                                }
                                else
                                {
                                    strErrorMessage = StringResources.Current.ModifiedByUserPrefix() + objBatchSource.MetadataSettings.FileModifiedBy + StringResources.Current.AlternateUserSeparator() + objBatchSource.MetadataSettings.AlternateFileModifiedBy + StringResources.Current.AlternateModifiedByInvalidSuffix();
                                }

                            }
                            else
                            {
                                _isAlternateValueUsed = true;
                                strErrorMessage = StringResources.Current.AlternateValuePrefix() + _targetName + StringResources.Current.AlternateModifiedBySuffix();
                            }

                            if (string.IsNullOrEmpty(strErrorMessage) == false && _isAlternateValueUsed == false)
                            {
                                permissionsMappingSettings = PermissionsMappingSettings.Load(_importSettings.Lookup.UserTemplateName, true, false);
                                List<MappingUsers> userList = permissionsMappingSettings.PermissionsMapping.UsersList;

                                string userMappingValue = string.Empty;
                                foreach (MappingUsers user in userList)
                                {
                                    if (string.Equals(user.Source, strDestinationUser, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        userMappingValue = user.Destination;
                                        break;
                                    }
                                }

                                if (string.IsNullOrEmpty(userMappingValue) == false)
                                {
                                    strModifiedByResult = _destinationList.GetUserManager().GetUserID(userMappingValue, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _modifiedByErrorCode);
                                    intUserID = Convert.ToInt32(strModifiedByResult);
                                    if (intUserID > 0)
                                    {
                                        strErrorMessage = string.Empty;
                                    }
                                }

                                if (intUserID <= 0)
                                {
                                    strErrorMessage = StringResources.Current.ModifiedByUserPrefix() + strDestinationUser + StringResources.Current.UserNotMappedSuffix();
                                }
                            }
                            // The domain mapping runs only while a message remains and no
                            // alternate was used, so a user resolved by the user mapping skips it.
                            if (string.IsNullOrEmpty(strErrorMessage) == false && _isAlternateValueUsed == false)
                            {
                                permissionsMappingSettings = PermissionsMappingSettings.Load(_importSettings.Lookup.DomainTemplateName, false, true);
                                List<MappingDomains> userList = permissionsMappingSettings.PermissionsMapping.DomainsList;
                                string userMappingValue = string.Empty;
                                UserNameParser sa_userName = new UserNameParser();
                                string strTemp1 = sa_userName.GetDomain(strDestinationUser);
                                string strLogonUserName = sa_userName.GetLogonName(strDestinationUser);

                                foreach (MappingDomains user in userList)
                                {
                                    string[] strVal = user.Source.Split(',');

                                    foreach (string strValue in strVal)
                                    {

                                        // Source domains are split on commas and trimmed, and the
                                        // last matching template entry decides the mapped account
                                        // name.
                                        if (string.Equals(strValue.Trim(), strTemp1.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (user.Destination.Contains(StringResources.Current.UpnMarker()))
                                            {
                                                userMappingValue = strLogonUserName + StringResources.Current.UpnSeparator() + user.Destination;
                                            }
                                            else
                                            {
                                                userMappingValue = user.Destination + StringResources.Current.DomainSeparator() + strLogonUserName;
                                            }
                                            break;
                                        }
                                    }
                                }
                                if (string.IsNullOrEmpty(userMappingValue) == false)
                                {
                                    strModifiedByResult = _destinationList.GetUserManager().GetUserID(userMappingValue, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.ID, ref _modifiedByErrorCode);
                                    intUserID = Convert.ToInt32(strModifiedByResult);
                                    if (intUserID > 0)
                                    {
                                        strErrorMessage = string.Empty;
                                    }
                                }

                                if (intUserID <= 0)
                                {
                                    strErrorMessage = StringResources.Current.ModifiedByUserPrefix() + strDestinationUser + StringResources.Current.UserNotMappedSuffix();
                                }
                            }
                        }

                        #endregion
                    }

                    // An alternate note stays unformatted and unflagged; other messages get the
                    // Modified By label and set _isOwnershipErrorInModifiedBy.
                    if (string.IsNullOrEmpty(strErrorMessage) == false)
                    {
                        if (_isAlternateValueUsed)
                        {
                            strModifiedBy = strErrorMessage;
                        }
                        else
                        {
                            strModifiedBy = FormatError(StringResources.Current.ModifiedByLabel(), strErrorMessage);
                            _isOwnershipErrorInModifiedBy = true;
                        }
                    }

                    // In batch execution the Modified By field receives strModifiedByResult
                    // whenever intUserID is above 0.
                    if (e.GetContext().IsBatchExecution())
                    {
                        ListFieldInfo property = _destinationList.GetFields().GetItem(StringResources.Current.ModifiedByFieldName());
                        if (string.IsNullOrEmpty(strErrorMessage) && intUserID > 0 || intUserID > 0)
                        {
                            e.SetFieldValue(property, strModifiedByResult);
                            return;
                        }
                    }
                }
                else
                {
                    // The settings validation failed, so the item is flagged with that message and
                    // no user query is made.
                    _isOwnershipErrorInModifiedBy = true;
                    strModifiedBy = FormatError(StringResources.Current.ModifiedByLabel(), strErrorMessage);
                }
                #endregion
            }
            #endregion
        }

        /// <summary>
        /// Finds the content type for a folder or a file from the matching option and leaves it in
        /// the contentType field. Problems go into strFCTValue, where empty means no problem.
        /// Alternate notes stay unflagged; real errors are formatted and set
        /// _isValidationErrorInCT. Any exception is logged and becomes a content type error for the
        /// item.
        /// </summary>
        private void VerifyContentType(ListItemUpdate e, bool isFolder)
        {
            string strContentTypeVal = "";
            // Resetting the shared flag and strFCTValue here keeps the results of the ownership
            // check and of earlier items out of this check.
            _isAlternateValueUsed = false;
            _isValidationErrorInCT = false;
            strFCTValue = "";
            try
            {
                if (isFolder == true)
                {
                    switch (_importSettings.Metadata.FolderContentTypeOption)
                    {
                        // HeaderDefault takes the first content type in the list without calling
                        // FindContentType. The Name and Id fields are therefore not written onto e
                        // here, and with an empty list contentType keeps its earlier value.
                        case MetadataContentTypeOptions.HeaderDefault:
                            if (_destinationList.GetContentTypes() != null && _destinationList.GetContentTypes().Count > 0)
                            {
                                contentType = _destinationList.GetContentTypes().GetItem(0);
                            }
                            break;
                        case MetadataContentTypeOptions.Specific:
                            // SetContentTypeSource records the value and its kind before the
                            // search. FindContentType returns an empty string on a match and a
                            // message otherwise.
                            SetContentTypeSource(_importSettings.Metadata.FolderContentType, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.Specific);
                            strFCTValue = FindContentType(e, _importSettings.Metadata.FolderContentType, isFolder);
                            break;
                        case MetadataContentTypeOptions.Function:
                            // The function expression is evaluated against the current lookup row.
                            // The resulting name is then searched like a specific value, and
                            // errorMessage receives any evaluation error text.
                            strContentTypeVal = EvaluateFunction(_importSettings.Metadata.FolderContentType, _lookupFileData, out errorMessage);

                            SetContentTypeSource(strContentTypeVal, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.Function);
                            strFCTValue = FindContentType(e, strContentTypeVal, isFolder);
                            // A failure message is formatted together with errorMessage before it
                            // enters the alternate and error handling below.
                            if (!string.IsNullOrEmpty(strFCTValue))
                                strFCTValue =
                                    string.Format(StringResources.Current.FunctionResultFormat(),
                                   strFCTValue, errorMessage);
                            break;
                        case MetadataContentTypeOptions.Import:
                            if (_lookupFileData != null)
                            {
                                // The folder path checks that the column exists before reading it,
                                // so a missing column becomes a message instead of an exception.
                                if (_dataTable.Columns.Contains(_importSettings.Metadata.FolderContentType))
                                {
                                    strFCTLookupVal = _lookupFileData[_importSettings.Metadata.FolderContentType].ToString();
                                    SetContentTypeSource(strFCTLookupVal, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.LookupFile);
                                    strFCTValue = FindContentType(e, strFCTLookupVal, isFolder);
                                }
                                else
                                {
                                    strFCTValue = StringResources.Current.LookupColumnPrefix() + _importSettings.Metadata.FolderContentType + StringResources.Current.LookupColumnNotFoundSuffix();
                                }
                            }
                            else
                            {
                                // With no lookup row, contentType is cleared and no message is
                                // set, so neither the alternate nor an error applies.
                                contentType = null;
                            }
                            break;

                        default:
                            strFCTValue = StringResources.Current.InvalidContentTypeOptionPrefix() + _importSettings.Metadata.FolderContentTypeOption.ToString() + StringResources.Current.InvalidFolderContentTypeOptionSuffix();
                            break;
                    }

                    if (!string.IsNullOrEmpty(strFCTValue))
                    {
                        #region "validation for alterDisabled FCT"
                        // Alternates apply only to a batch source whose format equals the
                        // alternate batch format; otherwise the message is flagged as an error
                        // below.
                        if (objBatchSource != null && batchFileFormat == StringResources.Current.AlternateBatchFormat())
                        {
                            if (string.Equals(objBatchSource.MetadataSettings.AlternateFolderContentType, StringResources.Current.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase) == false)
                            {
                                string strDestAlterFCT = objBatchSource.MetadataSettings.AlternateFolderContentType;
                                SetContentTypeSource(strDestAlterFCT, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.LookupFile);
                                // A successful alternate search returns empty. That case is turned
                                // into a note and marked as an alternate. A failed search leaves
                                // its own message, which is then flagged.
                                strFCTValue = FindContentType(e, strDestAlterFCT, isFolder);
                                if (string.IsNullOrEmpty(strFCTValue))
                                {
                                    _isAlternateValueUsed = true;
                                    strFCTValue = StringResources.Current.AlternateValuePrefix() + objBatchSource.MetadataSettings.AlternateFolderContentType + StringResources.Current.AlternateContentTypeSuffix();
                                }
                            }
                            else
                            {
                                // With no alternate folder content type configured, the item gets
                                // a fixed note and is treated as using the alternate, so it is not
                                // flagged.
                                _isAlternateValueUsed = true;
                                strFCTValue = StringResources.Current.NoAlternateFolderContentType();
                            }
                        }
                        #endregion
                    }
                    if (!string.IsNullOrEmpty(strFCTValue))
                    {
                        if (_isAlternateValueUsed == false)
                        {
                            strFCTValue = FormatError(StringResources.Current.ContentTypeLabel(), strFCTValue);
                            _isValidationErrorInCT = true;
                        }
                    }

                }
                else
                {
                    // The file switch has no default branch, so any other option leaves
                    // strFCTValue empty and raises no error.
                    switch (_importSettings.Metadata.FileContentTypeOption)
                    {
                        case MetadataContentTypeOptions.HeaderDefault:
                            if (_destinationList.GetContentTypes() != null && _destinationList.GetContentTypes().Count > 0)
                            {
                                contentType = _destinationList.GetContentTypes().GetItem(0);
                            }
                            break;
                        case MetadataContentTypeOptions.Specific:
                            strFCTValue = FindContentType(e, _importSettings.Metadata.FileContentType, isFolder);
                            break;
                        case MetadataContentTypeOptions.Function:
                            strContentTypeVal = EvaluateFunction(_importSettings.Metadata.FileContentType, _lookupFileData, out errorMessage);
                            strFCTValue = FindContentType(e, strContentTypeVal, isFolder);
                            if (!string.IsNullOrEmpty(strFCTValue))
                                strFCTValue =
                                    string.Format(StringResources.Current.FunctionResultFormat(),
                                   strFCTValue, errorMessage);
                            break;
                        case MetadataContentTypeOptions.Import:
                            if (_lookupFileData != null)
                            {
                                // Unlike the folder path, there is no column check here. A missing
                                // column makes the DataRow indexer throw an ArgumentException,
                                // which the catch below turns into a content type error.
                                string strFileContentTypeLookupVal = _lookupFileData[_importSettings.Metadata.FileContentType].ToString();
                                strFCTValue = FindContentType(e, strFileContentTypeLookupVal, isFolder);
                            }
                            else if (_destinationList.GetContentTypes() != null && _destinationList.GetContentTypes().Count > 0)
                            {
                                contentType = _destinationList.GetContentTypes().GetItem(0);
                            }
                            else 
                            {
                                contentType = null;
                            }
                            break;
                    }

                    if (!string.IsNullOrEmpty(strFCTValue))
                    {
                        #region "validation for alterDisabled ContentType"
                        if (objBatchSource != null && batchFileFormat == StringResources.Current.AlternateBatchFormat())
                        {
                            // An alternate that resolves becomes an unflagged note. One that fails
                            // leaves FindContentType's message, which is flagged below.
                            if (string.Equals(objBatchSource.MetadataSettings.AlternateFileContentType, StringResources.Current.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase) == false)
                            {
                                string strDestAlterCT = objBatchSource.MetadataSettings.AlternateFileContentType;
                                SetContentTypeSource(strDestAlterCT, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource.LookupFile);
                                strFCTValue = FindContentType(e, strDestAlterCT, isFolder);
                                if (string.IsNullOrEmpty(strFCTValue))
                                {
                                    _isAlternateValueUsed = true;
                                    strFCTValue = StringResources.Current.AlternateValuePrefix() + objBatchSource.MetadataSettings.AlternateFileContentType + StringResources.Current.AlternateContentTypeSuffix();
                                }
                            }
                            else
                            {
                                _isAlternateValueUsed = true;
                                // With no alternate configured, the note names the list's first
                                // content type, and the item is treated as using the alternate.
                                strFCTValue = StringResources.Current.AlternateValuePrefix() + _destinationList.GetContentTypes().GetItem(0).Name + StringResources.Current.AlternateContentTypeSuffix();
                            }
                        }
                        #endregion
                    }
                    if (!string.IsNullOrEmpty(strFCTValue))
                    {
                        if (_isAlternateValueUsed == false)
                        {
                            strFCTValue = FormatError(StringResources.Current.ContentTypeLabel(), strFCTValue);
                            _isValidationErrorInCT = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged, and the item is flagged with the exception message as a
                // content type error.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.Current.LogSourceForm(), StringResources.Current.VerifyContentTypeError(), ex.Message);
                // The exception text is labelled as a content type error, so the item is flagged
                // even though the check did not finish.
                strFCTValue = FormatError(StringResources.Current.ContentTypeLabel(), ex.Message);
                _isValidationErrorInCT = true;
            }
        }
        /// <summary>
        /// Searches the destination list's content types for a name and, on a match of the right
        /// kind, writes the Name and Id fields onto e. It returns an empty string on success or
        /// when value is null, and a message otherwise. contentType is left as the matched type, or
        /// null when no name matched.
        /// </summary>
        private string FindContentType(ListItemUpdate e, string value, bool isFolder)
        {
            string strTypeSource = "";
            string IDOrTypeSource = "";
            string tempValue = "";
            try
            {
                // Clearing contentType first means null after the search means that no name
                // matched.
                contentType = null;
                if (value != null)
                {
                    if (isFolder == true)
                    {
                        foreach (ListContentType cType in _destinationList.GetContentTypes())
                        {
                            // Names are compared case-insensitively against the trimmed value, so
                            // "  invoice " matches a content type named "Invoice".
                            if (string.Compare(cType.Name, value.Trim(), true, CultureInfo.InvariantCulture) == 0)
                            {
                                contentType = cType;
                                // A folder needs a content type whose ID starts with the folder
                                // prefix, and a file needs one whose ID does not. A name match of
                                // the wrong kind sets a message and stops the search.
                                if (contentType.ID.StartsWith(StringResources.Current.FolderContentTypeIdPrefix(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // Resolve fills both ref outputs. The folder path writes the
                                    // IDOrTypeSource output for both the Name and Id fields.
                                    _contentTypeFields.NameField.Resolve(cType.Name, ref strTypeSource, ref IDOrTypeSource, false);
                                    e.SetFieldValue(_contentTypeFields.NameField.GetField(), IDOrTypeSource);

                                    _contentTypeFields.IdField.Resolve(cType.ID, ref strTypeSource, ref IDOrTypeSource, false);
                                    e.SetFieldValue(_contentTypeFields.IdField.GetField(), IDOrTypeSource);
                                    break;
                                }
                                else
                                {
                                    tempValue = string.Format(StringResources.Current.NotFolderContentTypeFormat(), value);
                                    break;
                                }

                            }
                        }
                    }
                    else
                    {
                        foreach (ListContentType cType in _destinationList.GetContentTypes())
                        {
                            if (string.Compare(cType.Name, value.Trim(), true, CultureInfo.InvariantCulture) == 0)
                            {
                                contentType = cType;
                                if (contentType.ID.StartsWith(StringResources.Current.FolderContentTypeIdPrefix(), StringComparison.InvariantCultureIgnoreCase) == false)
                                {
                                    _contentTypeFields.NameField.Resolve(cType.Name, ref strTypeSource, ref IDOrTypeSource, false);
                                    // The file path writes the strTypeSource output of Resolve for
                                    // both the Name and Id fields.
                                    e.SetFieldValue(_contentTypeFields.NameField.GetField(), strTypeSource);

                                    _contentTypeFields.IdField.Resolve(cType.ID, ref strTypeSource, ref IDOrTypeSource, false);
                                    e.SetFieldValue(_contentTypeFields.IdField.GetField(), strTypeSource);
                                    break;
                                }
                                else
                                {
                                    tempValue = string.Format(StringResources.Current.FolderContentTypeForFileFormat(), value);
                                    break;
                                }

                            }
                        }
                    }
                    // After a wrong-kind match contentType is not null, so the wrong-kind message
                    // is kept rather than replaced by the not-found message.
                    if (contentType == null)
                    {
                        tempValue = string.Format(StringResources.Current.ContentTypeNotFoundFormat(), value);
                    }
                }
                return tempValue;
            }
            catch (Exception ex)
            {
                // After logging, the method falls through and returns an empty string, the same
                // value it returns on a match.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.Current.LogSourceContentType(), StringResources.Current.FindContentTypeError(), ex.Message);
            }
            return "";
        }

        /// <summary>
        /// Reports whether a content type name exists for the source item. It also sets
        /// strContentType to an exists or missing note, and appends any error text to ErrorMessage.
        /// isExist starts as true, so the method returns false only when the item reports the type
        /// missing or an exception occurs.
        /// </summary>
        private bool CheckContentTypeExists(SourceItem error, string contentType)
        {
            bool isExist = true;
            string strErrorMessage = string.Empty;
            try
            {
                // A null or empty name skips every check and returns true.
                if (string.IsNullOrEmpty(contentType) == false)
                {
                    // A name with the invalid character wraps ErrorMessage in an invalid-name
                    // message but leaves isExist true. The method therefore returns true, and the
                    // finally block adds nothing.
                    if (contentType.Contains(StringResources.Current.InvalidContentTypeCharacter()))
                    {
                        ErrorMessage = FormatError(string.Concat(StringResources.Current.InvalidContentTypeNamePrefix(), Pelvera.Windows.Application.Text.StringFormat.Quotes(contentType), StringResources.Current.InvalidContentTypeNameSuffix()), ErrorMessage);
                    }
                    else
                    {
                        isExist = error.ContentTypeExists(contentType);
                        if (isExist)
                        {
                            strContentType = StringResources.Current.ContentTypeExistsPrefix() + Pelvera.Windows.Application.Text.StringFormat.Quotes(contentType);
                        }
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException ex)
            {
                // For a SOAP fault the detail node's inner text is used when present, since it
                // usually carries the server's own message. Otherwise the exception message is
                // used.
                strErrorMessage = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                isExist = false;
            }
            catch (System.Exception ex)
            {
                strErrorMessage = ex.Message;
                isExist = false;
            }
            finally
            {
                // The finally block runs on every path. When the type is missing or a call failed,
                // it sets _errorCode to -705 and records the missing note. It appends error text
                // only when a catch captured some.
                if (isExist == false)
                {
                    _errorCode = -705;
                    strContentType = StringResources.Current.ContentTypeMissingPrefix() + Pelvera.Windows.Application.Text.StringFormat.Quotes(contentType);
                    if (strErrorMessage != string.Empty)
                    {
                        ErrorMessage = FormatError(ErrorMessage, strErrorMessage);
                    }
                }
            }
            return isExist;
        }
        /// <summary>
        /// Clears the per-item state before the next item, so flags, comments, dates and content
        /// type messages from one item never leak into the next. Both created and modified defaults
        /// are set to the current UTC time, and the destination dates are set to DateTime.MinValue.
        /// </summary>
        private void ResetItemValues()
        {
            _isAltFileContentType = false;
            _isAltFldrContentType = false;
            _isValidationErrorInFCT = false;
            _isCreatedBy = false;
            _isModifiedBy = false;
            _isValidationErrorInCT = false;
            validationErrorMessageKey = "";
            dtDefaultModifiedDate = DateTime.UtcNow;
            dtDestinationLastModified = DateTime.MinValue;
            dtDefaultCreatedDate = DateTime.UtcNow;
            dtDestinationCreatedDate = DateTime.MinValue;
            exportApproveStatusSourceValue = StringResources.Current.DefaultApproveStatus();
            exportApproveStatusAlt = string.Empty;
            exportApproveStatusDefault = StringResources.Current.DefaultApproveStatus();
            strApprovalComment = string.Empty;
            strCheckInComment = "";
            strFCTValue = "";
            // Clearing the lookup row makes the Import options in the checks above skip lookup
            // columns until a new row is assigned.
            _lookupFileData = null;
            // A fresh list for each item keeps the fields updated for one item separate from the
            // next.
            _updatedFields = new List<ListFieldInfo>();
            spDocStatus = SPContentApprovalStatusType.Pending;
            strFolderCreatedBy = "";
            strFolderModifiedBy = "";
        }
        /// <summary>
        /// Reads a folder's created and modified dates, user names, logon names and network path
        /// into fields. It first sets defaults, so that a folder without properties, or a read that
        /// throws partway, leaves defaults or partly filled values instead of the previous folder's
        /// data.
        /// </summary>
        private void LoadFolderProperties(SourceItem error)
        {
            // The default created date is the local current time, while the default edited date is
            // DateTime.MinValue.
            _folderCreatedDate = System.DateTime.Now;
            _folderEditedDate = DateTime.MinValue;
            strFolderCreatedByLogon = string.Empty;
            strFldrCreatedBy = string.Empty;
            strFolderModifiedByLogon = string.Empty;
            strFldrEditedBy = string.Empty;
            strFldrNetPath = string.Empty;


            try
            {
                if (error.HasProperties())
                {
                    _folderCreatedDate = error.GetCreatedDate();
                    _folderEditedDate = error.GetModifiedDate();
                    strFldrCreatedBy = error.GetCreatedBy();
                    strFldrEditedBy = error.GetModifiedBy();
                    strFldrNetPath = error.GetNetworkPath();

                    // Logon names are parsed from the account values, which are separate from the
                    // display values read above.
                    strFolderCreatedByLogon = UserNameHelper.Parser.GetLogonName(error.GetCreatedByAccount());
                    strFolderModifiedByLogon = UserNameHelper.Parser.GetLogonName(error.GetModifiedByAccount());
                }
            }
            catch (Exception ex)
            {
                // Errors are only logged. The method returns normally with whatever fields were
                // set before the failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.Current.LogSourceFolder(), StringResources.Current.LoadFolderPropertiesError(), ex.Message);
            }
        }
        /// <summary>
        /// Returns the lookup rows for a file name, or null. With a lookup table, the batch file
        /// used as lookup gives its first row and otherwise the table is filtered by the quoted
        /// file name. Without a table, a single-row batch format gives the batch file's first row.
        /// Callers must handle both null and an empty array.
        /// </summary>
        private DataRow[] GetLookupRows(string strFileName)
        {
            DataRow[] drColl = null;
            try
            {
                if (_dataTable != null)
                {
                    if (_importSettings.IsBatchFileUsedAsLookupFile)
                    {
                        // When the batch file serves as the lookup file, every item uses the first
                        // row of the lookup data regardless of its file name. If that table has no
                        // rows, the indexer throws, and the catch logs the error and returns null.
                        drColl = new DataRow[] { _importSettings.Lookup.LookupData.Rows[0] };
                    }
                    else
                    {
                        // DataTable.Select returns an empty array when no row matches the filter,
                        // so "no match" is an empty array here, not null.
                        drColl = _dataTable.Select(string.Format(StringResources.Current.FileNameFilterFormat(), Pelvera.Windows.Application.Text.StringFormat.Quotes(strFileName)));
                    }
                }
                else if (batchFileFormat == StringResources.Current.SingleRowBatchFormat() && batchFileDataTable != null && batchFileDataTable.Rows != null && batchFileDataTable.Rows.Count > 0)
                {
                    drColl = new DataRow[] { batchFileDataTable.Rows[0] };
                }
            }
            catch (Exception ex)
            {
                // The log entry carries both the exception message and the file name. The method
                // then returns whatever drColl held, which is null here since the failing
                // assignment never completed.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.Current.LogSourceForm(), StringResources.Current.GetLookupRowsError(), new object[] { ex.Message, strFileName });
            }
            return drColl;
        }
    }
}

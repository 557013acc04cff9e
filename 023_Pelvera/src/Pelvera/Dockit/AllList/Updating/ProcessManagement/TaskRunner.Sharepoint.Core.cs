/*
 * Turns the task's metadata settings into SharePoint system-field updates (content approval
 * status, created and modified dates, author and editor) for files and folders. The builders read
 * values stored in instance fields: SetContentApprovalStatus writes _contentApprovalStatus, and
 * the date and user-id fields are read as they stand. The resulting SPMetadataUpdateDetails is
 * either handed to _x64updater or, for folders whose updater is unavailable, replaced by
 * UpdateSystemData. The CheckServiceStatus methods run the same settings against the updater's
 * abilities and return warning text, empty when nothing blocks. GetApproverComments fills
 * placeholder tokens in an approver comment template.
 */
using System;
using System.Globalization;

using Microsoft.SharePoint.Client;

using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.Dmt.AllList.Updating.Model;

using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.XPlica.Exporting.SOM;

using Pelvera.Windows.Application.Logging;

using Pelvera.Dockit.AllList.Updating.ListManagement;
using _ApplicationConstants = Pelvera.Dockit.AllList.Updating.ApplicationConstant;

using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlica;


namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>
    /// Task Runner Core related class.
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Private Methods

        /// <summary>
        /// Stores the parsed status in _contentApprovalStatus instead of returning it, so the
        /// Persist and Prepare methods that read that field see the last value set here. The return
        /// value is an error text, and an empty string means the input was accepted or absent.
        /// </summary>
        private string SetContentApprovalStatus(string contentApprovalStatus, bool isFolder)
        {
            string errorMessage = "";

            try
            {
                // Folders, and items in lists without content approval, start as Approved.
                _contentApprovalStatus = SPContentApprovalStatusType.Approved;

                // Files in a list with content approval enabled default to Pending when no
                // explicit status is given.
                if (!isFolder && _destinationList.IsContentApprovalEnabled)
                {
                    _contentApprovalStatus = SPContentApprovalStatusType.Pending;
                }

                // A null status keeps the default chosen above and returns no error.
                if (null != contentApprovalStatus)
                {
                    // Every branch compares the trimmed input ignoring case under the invariant
                    // culture, so a value with surrounding spaces or different casing still
                    // matches its constant.
                    if (0 == String.Compare(ListManagementConstant.DraftContentApprovalStatus, contentApprovalStatus.Trim(), true, CultureInfo.InvariantCulture))
                    {
                        _contentApprovalStatus = SPContentApprovalStatusType.Draft;
                    }
                    else if (0 == String.Compare(ListManagementConstant.DeniedContentApprovalStatus, contentApprovalStatus.Trim(), true, CultureInfo.InvariantCulture))
                    {
                        _contentApprovalStatus = SPContentApprovalStatusType.Rejected;
                    }
                    else if (0 == String.Compare(ListManagementConstant.ApprovedContentApprovalStatus, contentApprovalStatus.Trim(), true, CultureInfo.InvariantCulture))
                    {
                        _contentApprovalStatus = SPContentApprovalStatusType.Approved;
                    }
                    else if (0 == String.Compare(ListManagementConstant.PendingContentApprovalStatus, contentApprovalStatus.Trim(), true, CultureInfo.InvariantCulture))
                    {
                        _contentApprovalStatus = SPContentApprovalStatusType.Pending;
                    }
                    else if (0 == String.Compare(ListManagementConstant.ScheduledContentApprovalStatus, contentApprovalStatus.Trim(), true, CultureInfo.InvariantCulture))
                    {
                        _contentApprovalStatus = SPContentApprovalStatusType.Scheduled;
                    }
                    else
                    {
                        // Unrecognised text is reported through the formatted message and leaves
                        // _contentApprovalStatus at the default set above, so processing can go on
                        // with that default.
                        errorMessage = String.Format(ListManagementConstant.ContentApprovalStatusErrorMessage, contentApprovalStatus);
                    }
                }
            }
            catch (Exception exception)
            {
                // Exceptions are only logged here, and the method still returns whatever
                // errorMessage already held, normally the empty string.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApplicationName, ListManagementConstant.ErrorMessageForSetContentApprovalStatus, exception.Message);
            }

            return errorMessage;
        }

        /// <summary>
        /// True only when the task is set not to continue with warnings and a metadata error has
        /// been recorded in _isMetadataError.
        /// </summary>
        private bool CanAllowToUpdate
        {
            get
            {
                return !_taskSettings.Metadata.DoesContinueWithWarnings && _isMetadataError;
            }
        }

        /// <summary>
        /// Builds the same system-field request as PersistSystemData(SPFileItemProperties) but
        /// returns it without sending it. The caller can tell that nothing needs applying from
        /// UpdateType still being None, which is also the result when _x64updater is null or cannot
        /// update system metadata.
        /// </summary>
        private SPMetadataUpdateDetails PrepareSystemFieldsUpdateDetails(SPFileItemProperties item)
        {
            SPMetadataUpdateDetails systemMetadataUpdateDetails = null;

            try
            {
                systemMetadataUpdateDetails = new SPMetadataUpdateDetails();
                // UpdateType starts at None and each section ORs in its flag, so None at the end
                // means no system field was selected.
                systemMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.None;
                // Unlike PersistSystemData, version suppression follows the task's file option
                // here instead of being forced on.
                systemMetadataUpdateDetails.SuppressVersion = _taskSettings.FileOptions.VersionSuppressRequired;
                systemMetadataUpdateDetails.AllowUnsafeUpdates = _taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Every field below is filled only when the updater exists and reports direct
                // system-metadata support. The CSOM capability checked by the CheckServiceStatus
                // methods is not consulted.
                if (null != _x64updater && _x64updater.CanUpdateSystemMetadata)
                {
                    // Approval status is sent only when the destination list uses content approval
                    // and the file option is not DoNotImport. The value comes from the field that
                    // SetContentApprovalStatus wrote.
                    if (_destinationList.IsContentApprovalEnabled && _taskSettings.Metadata.FileContentApprovalStatus != MetadataContentApprovalStatusOptions.DoNotImport)
                    {
                        systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.ApprovalStatus;

                        systemMetadataUpdateDetails.ApprovalStatusType = _contentApprovalStatus;
                        systemMetadataUpdateDetails.Comment = _contentApprovalStatusComment;
                    }

                    // One Date flag covers both dates, and SystemDateUpdateType records which of
                    // the two is set.
                    if (_taskSettings.Metadata.ImportFileCreatedDate || _taskSettings.Metadata.ImportFileModifiedDate)
                    {
                        systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.Date;

                        if (_taskSettings.Metadata.ImportFileCreatedDate)
                        {
                            systemMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.Created;

                            // DateTime.MinValue marks a UTC time that was never filled. For
                            // example, if _fileTimeCreatedUtc is MinValue, the local
                            // _fileTimeCreated is sent with kind Local. Otherwise the UTC value is
                            // sent with kind Utc.
                            if (_fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                systemMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Local;
                                systemMetadataUpdateDetails.Created = _fileTimeCreated;
                            }
                            else
                            {
                                systemMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                                systemMetadataUpdateDetails.Created = _fileTimeCreatedUtc;
                            }
                        }

                        if (_taskSettings.Metadata.ImportFileModifiedDate)
                        {
                            systemMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.Modified;

                            // The modified date uses the same MinValue fallback, independently of
                            // the created date, so the two dates may be sent with different kinds.
                            if (_fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                systemMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                                systemMetadataUpdateDetails.Modified = _fileTimeLastModified;
                            }
                            else
                            {
                                systemMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                                systemMetadataUpdateDetails.Modified = _fileTimeLastModifiedUtc;
                            }
                        }
                    }

                    // Author and editor are requested when either user id differs from the
                    // empty-string constant, regardless of the ImportFileCreatedBy and
                    // ImportFileModifiedBy settings.
                    if (_fileCreatedById != _ApplicationConstants.String_Empty || _fileModifiedById != _ApplicationConstants.String_Empty)
                    {
                        systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.AuthorAndEditor;

                        // Both settings on gives CreatedAndModified, and only created-by gives
                        // Created. Every other combination, including modified-by only and
                        // neither, falls to Modified.
                        if (_taskSettings.Metadata.ImportFileCreatedBy && _taskSettings.Metadata.ImportFileModifiedBy)
                        {
                            systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.CreatedAndModified;
                        }
                        else if (_taskSettings.Metadata.ImportFileCreatedBy)
                        {
                            systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.Created;
                        }
                        else
                        {
                            systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.Modified;
                        }

                        // Both ids are copied whatever user update type was chosen, so the updater
                        // receives an empty id for a side that was not read.
                        systemMetadataUpdateDetails.CreatedBy = _fileCreatedById;
                        systemMetadataUpdateDetails.ModifiedBy = _fileModifiedById;
                    }
                }
            }
            catch (Exception exception)
            {
                // On failure the request is downgraded to None so that the caller applies nothing
                // from a half-built object.
                systemMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.None;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApplicationName, ListManagementConstant.ErrorMessageForPersistSystemDataForFile, new object[] { ListManagementConstant.UpdateException, exception.Message });
            }

            return systemMetadataUpdateDetails;
        }

        /// <summary>
        /// Sends the file's system fields through _x64updater, using the same selection rules as
        /// PrepareSystemFieldsUpdateDetails. Returns true when nothing needed sending or the
        /// updater is unavailable, the updater's own result when it was called, and false after an
        /// exception.
        /// </summary>
        private bool PersistSystemData(SPFileItemProperties item)
        {
            bool result = true;
            SPMetadataUpdateDetails systemMetadataUpdateDetails = null;
            try
            {
                systemMetadataUpdateDetails = new SPMetadataUpdateDetails();
                systemMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.None;
                // Version suppression is always on here, whatever the task's file option says.
                systemMetadataUpdateDetails.SuppressVersion = true;
                systemMetadataUpdateDetails.AllowUnsafeUpdates = _taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                if (null != _x64updater && _x64updater.CanUpdateSystemMetadata)
                {
                    if (_destinationList.IsContentApprovalEnabled && _taskSettings.Metadata.FileContentApprovalStatus != MetadataContentApprovalStatusOptions.DoNotImport)
                    {
                        systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.ApprovalStatus;

                        systemMetadataUpdateDetails.ApprovalStatusType = _contentApprovalStatus;
                        systemMetadataUpdateDetails.Comment = _contentApprovalStatusComment;
                    }

                    if (_taskSettings.Metadata.ImportFileCreatedDate || _taskSettings.Metadata.ImportFileModifiedDate)
                    {
                        systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.Date;

                        if (_taskSettings.Metadata.ImportFileCreatedDate)
                        {
                            systemMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.Created;

                            if (_fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                systemMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Local;
                                systemMetadataUpdateDetails.Created = _fileTimeCreated;
                            }
                            else
                            {
                                systemMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                                systemMetadataUpdateDetails.Created = _fileTimeCreatedUtc;
                            }
                        }

                        if (_taskSettings.Metadata.ImportFileModifiedDate)
                        {
                            systemMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.Modified;

                            if (_fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                systemMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                                systemMetadataUpdateDetails.Modified = _fileTimeLastModified;
                            }
                            else
                            {
                                systemMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                                systemMetadataUpdateDetails.Modified = _fileTimeLastModifiedUtc;
                            }
                        }
                    }

                    if (_fileCreatedById != _ApplicationConstants.String_Empty || _fileModifiedById != _ApplicationConstants.String_Empty)
                    {
                        systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.AuthorAndEditor;

                        if (_taskSettings.Metadata.ImportFileCreatedBy && _taskSettings.Metadata.ImportFileModifiedBy)
                        {
                            systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.CreatedAndModified;
                        }
                        else if (_taskSettings.Metadata.ImportFileCreatedBy)
                        {
                            systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.Created;
                        }
                        else
                        {
                            systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.Modified;
                        }

                        systemMetadataUpdateDetails.CreatedBy = _fileCreatedById;
                        systemMetadataUpdateDetails.ModifiedBy = _fileModifiedById;
                    }

                    // The updater is called only when at least one flag was set, so an empty
                    // request makes no call and leaves result true.
                    if (systemMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.None)
                    {
                        // The third argument is passed as true on every call made from this
                        // method.
                        result = _x64updater.UpdateSystemMetadataForListItem(item, systemMetadataUpdateDetails, true);
                    }
                }
            }
            catch (Exception exception)
            {
                // Any exception, including one thrown by the updater, turns into false plus a log
                // entry instead of propagating.
                result = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApplicationName, ListManagementConstant.ErrorMessageForPersistSystemDataForFile, new object[] { ListManagementConstant.UpdateException, exception.Message });
            }
            return result;
        }

        /// <summary>
        /// Folder counterpart of the file overload. It reads the folder settings and the _folder*
        /// fields, and marks the request with IsFolder. When the updater is missing or lacks direct
        /// support, it falls back to UpdateSystemData, but only for folders flagged
        /// IsImportRequired.
        /// </summary>
        private bool PersistSystemData(SPTargetFolder targetFolder)
        {
            bool result = true;

            if (null != _x64updater && _x64updater.CanUpdateSystemMetadata)
            {
                SPMetadataUpdateDetails systemMetadataUpdateDetails = new SPMetadataUpdateDetails();
                systemMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.None;
                systemMetadataUpdateDetails.IsFolder = true;
                // No SuppressVersion is set for folders, so the request keeps that property's
                // default.
                systemMetadataUpdateDetails.AllowUnsafeUpdates = _taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // The folder option decides whether approval is sent. The status itself still
                // comes from the shared _contentApprovalStatus field, so SetContentApprovalStatus
                // must have run with isFolder true for a folder-specific default.
                if (_destinationList.IsContentApprovalEnabled && _taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.DoNotImport)
                {
                    systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.ApprovalStatus;

                    systemMetadataUpdateDetails.ApprovalStatusType = _contentApprovalStatus;
                    systemMetadataUpdateDetails.Comment = _contentApprovalStatusComment;
                }

                if (_taskSettings.Metadata.ImportFolderCreatedDate || _taskSettings.Metadata.ImportFolderModifiedDate)
                {
                    systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.Date;

                    if (_taskSettings.Metadata.ImportFolderCreatedDate)
                    {
                        systemMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.Created;

                        // Same MinValue fallback as for files. An unset UTC creation time sends
                        // _folderTimeCreated as Local.
                        if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            systemMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Local;
                            systemMetadataUpdateDetails.Created = _folderTimeCreated;
                        }
                        else
                        {
                            systemMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                            systemMetadataUpdateDetails.Created = _folderTimeCreatedUtc;
                        }
                    }

                    if (_taskSettings.Metadata.ImportFolderModifiedDate)
                    {
                        systemMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.Modified;

                        if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            systemMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                            systemMetadataUpdateDetails.Modified = _folderTimeLastModified;
                        }
                        else
                        {
                            systemMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                            systemMetadataUpdateDetails.Modified = _folderTimeLastModifiedUtc;
                        }
                    }
                }

                // Any non-empty folder user id triggers the author and editor update. The type is
                // chosen as for files, with Modified as the catch-all.
                if (_folderCreatedById != _ApplicationConstants.String_Empty || _folderModifiedById != _ApplicationConstants.String_Empty)
                {
                    systemMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.AuthorAndEditor;

                    if (_taskSettings.Metadata.ImportFolderCreatedBy && _taskSettings.Metadata.ImportFolderModifiedBy)
                    {
                        systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.CreatedAndModified;
                    }
                    else if (_taskSettings.Metadata.ImportFolderCreatedBy)
                    {
                        systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.Created;
                    }
                    else
                    {
                        systemMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.Modified;
                    }

                    systemMetadataUpdateDetails.CreatedBy = _folderCreatedById;
                    systemMetadataUpdateDetails.ModifiedBy = _folderModifiedById;
                }

                if (systemMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.None)
                {
                    // After a non-empty folder request is sent, the method returns at once, so the
                    // UpdateSystemData fallback below never runs for this folder.
                    _x64updater.UpdateSystemMetadataForFolder(targetFolder.SharePointFolder, systemMetadataUpdateDetails);

                    return result;
                }
            }
            else if (targetFolder.IsImportRequired)
            {
                UpdateSystemData(targetFolder);
            }

            // This overload has no try/catch, so failures from the updater or from
            // UpdateSystemData reach the caller.
            return result;
        }

        /// <summary> 
        /// This method will return status based on the selection for system date
        /// options found in Metadata tab.
        /// </summary>
        private string CheckServiceStatusForSystemDate(bool isFileitem, bool isCreateDateOption)
        {
            // An empty return means the selected date options can be applied, and any text is a
            // warning for the user.
            string message = string.Empty;

            bool fileItem = false;
            bool isCreated = false;

            try
            {
                fileItem = isFileitem;
                isCreated = isCreateDateOption;

                if (null != _taskSettings.Metadata)
                {
                    if (fileItem)
                    {
                        // A file warning appears only when a file date option is chosen and no
                        // updater offers either direct or CSOM system-metadata updates. Having
                        // either ability suppresses the message.
                        if ((_taskSettings.Metadata.ImportFileCreatedDate || _taskSettings.Metadata.ImportFileModifiedDate) && (null == _x64updater || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                        {
                            // The label follows the caller's isCreateDateOption flag, not which
                            // setting is on. With only the modified-date option set and
                            // isCreateDateOption true, the message still names the created date.
                            if (isCreated)
                            {
                                message = ListManagementConstant.CreatedDateMetadata;
                            }
                            else
                            {
                                message = ListManagementConstant.ModifiedDateMetadata;
                            }

                            message += ListManagementConstant.FileErrorMessageForSystemMetadata;
                        }
                    }
                    else if (_taskSettings.Metadata.ImportFolderCreatedDate || _taskSettings.Metadata.ImportFolderModifiedDate)
                    {
                        // The folder branch applies the same capability test to the folder date
                        // settings. It runs only when isFileitem is false.
                        if (null == _x64updater || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                        {
                            if (isCreated)
                            {
                                message = ListManagementConstant.CreatedDateMetadata;
                            }
                            else
                            {
                                message = ListManagementConstant.ModifiedDateMetadata;
                            }

                            message += ListManagementConstant.FolderErrorMessageForSystemMetadata;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Failures are logged, and the folder suffix is appended to whatever message was
                // built so far, so the caller still receives non-empty warning text.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApplicationVersion, ListManagementConstant.ErrorMessageForCheckServiceStatusForSystemDate, exception.Message);
                message += ListManagementConstant.FolderErrorMessageForSystemMetadata;
            }

            return message;
        }

        /// <summary> 
        /// This method will return status based on the selection for system user
        /// options found in Metadata tab.
        /// </summary>
        private string CheckServiceStatusForSystemUser(bool isFileitem, bool isCretedByOption)
        {
            // Mirrors CheckServiceStatusForSystemDate for the created-by and modified-by options.
            // An empty result again means no warning.
            string message = string.Empty;
            bool fileItem = false;
            bool isCreated = false;

            try
            {
                fileItem = isFileitem;
                isCreated = isCretedByOption;

                if (null != _taskSettings.Metadata)
                {
                    if (fileItem)
                    {
                        // Either user option, combined with an updater that is missing or has
                        // neither direct nor CSOM capability, produces the warning.
                        if ((_taskSettings.Metadata.ImportFileCreatedBy || _taskSettings.Metadata.ImportFileModifiedBy) && (null == _x64updater || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                        {
                            // The caller's isCretedByOption flag picks the label, independently of
                            // which setting is enabled.
                            if (isCreated)
                            {
                                message = ListManagementConstant.CreatedByMetadata;
                            }
                            else
                            {
                                message = ListManagementConstant.ModifiedByMetadata;
                            }

                            // This branch appends the same suffix constant that the folder branch
                            // below uses.
                            message += ListManagementConstant.FolderErrorMessageForSystemMetadata;
                        }
                    }
                    else if (_taskSettings.Metadata.ImportFolderCreatedBy || _taskSettings.Metadata.ImportFolderModifiedBy)
                    {
                        // The folder branch checks the folder user settings and runs only for
                        // non-file items.
                        if (null == _x64updater || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                        {
                            if (isCreated)
                            {
                                message = ListManagementConstant.CreatedByMetadata;
                            }
                            else
                            {
                                message = ListManagementConstant.ModifiedByMetadata;
                            }

                            message += ListManagementConstant.FolderErrorMessageForSystemMetadata;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // As in the date check, an exception is logged and the folder suffix is appended,
                // so the result is never empty after a failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApplicationVersion, ListManagementConstant.ErrorMessageForCheckServiceStatusForSystemUser, exception.Message);

                message += ListManagementConstant.FolderErrorMessageForSystemMetadata;
            }

            return message;
        }

        /// <summary> 
        /// This method will return status based on the selection for content approval status option.
        /// </summary>
        private string CheckServiceStatusForContentApproval(bool isFileItem, SPListDetails listDetails)
        {
            // Returns the approval warning or info text, or empty when approval status is not
            // imported or the updater can apply it.
            string message = string.Empty;
            SPListDetails listDetailsInfo = null;

            try
            {
                listDetailsInfo = listDetails;

                if (isFileItem)
                {
                    // For files, the check requires Metadata to be present and
                    // FileContentApprovalStatus not to be DoNotImport, combined with missing
                    // direct and CSOM capability.
                    if (null != _taskSettings.Metadata && _taskSettings.Metadata.FileContentApprovalStatus != MetadataContentApprovalStatusOptions.DoNotImport && (null == _x64updater || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom)))
                    {
                        // The list's own setting picks the wording. An approval-enabled list gets
                        // the status message, and any other list gets the info variant.
                        if (listDetailsInfo.IsContentApprovalEnabled)
                        {
                            message = ListManagementConstant.ContentApprovalStatusMessageMetadata;
                        }
                        else
                        {
                            message = ListManagementConstant.ContentApprovalStatusMessageInfoMetadata;
                        }
                    }
                }
                else if (null != _taskSettings.Metadata && _taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.DoNotImport)
                {
                    // For folders, the FolderContentApprovalStatus option is tested first, and
                    // then the same capability check is applied.
                    if (null == _x64updater || (!_x64updater.CanUpdateSystemMetadata && !_x64updater.CanUpdateSystemMetadataByCsom))
                    {
                        if (listDetailsInfo.IsContentApprovalEnabled)
                        {
                            message = ListManagementConstant.ContentApprovalStatusMessageMetadata;
                        }
                        else
                        {
                            message = ListManagementConstant.ContentApprovalStatusMessageInfoMetadata;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // A null listDetails or any other failure ends here. Unlike the other checks, the
                // message is replaced rather than appended.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApplicationVersion, ListManagementConstant.ErrorMessageForCheckServiceStatusForSystemDate, exception.Message);
                message = ListManagementConstant.FolderErrorMessageForSystemMetadata;
            }

            return message;
        }

        /// <summary>
        /// Expands the placeholder tokens in an approver comment template with the file's approval
        /// status, the current time, the source user and the task name. When isReplaceSlash is set,
        /// double quotes in the template and in the user name are encoded first.
        /// </summary>
        private string GetApproverComments(string ApproverComments, bool isReplaceSlash)
        {
            string value = string.Empty;
            string sourceDomainUserName = _sourceDomainUserName;

            try
            {
                value = ApproverComments;

                if (isReplaceSlash)
                {
                    // Quotes are encoded before any token is replaced, so only quotes written in
                    // the template are encoded. Quotes inside the inserted status, date or task
                    // name stay as they are.
                    value = value.Replace(ListManagementConstant.DoubleQuotes, ListManagementConstant.DoubleQuotesCodec);
                    value = value.Replace(ListManagementConstant.FileApprovalStatus, _fileApprovalStatus);
                    // DateTime.Now.ToString() gives the local machine time in the current
                    // culture's default format, so the text differs between machines with
                    // different regional settings.
                    value = value.Replace(ListManagementConstant.DateCreated, DateTime.Now.ToString());
                    value = value.Replace(ListManagementConstant.TaskName, _taskName);

                    // A user name that already contains the encoded form is inserted unchanged, so
                    // its quotes are not encoded a second time.
                    if (sourceDomainUserName.Contains(ListManagementConstant.DoubleQuotesCodec))
                    {
                        value = value.Replace(ListManagementConstant.SourceUser, sourceDomainUserName);
                    }
                    else
                    {
                        // Otherwise the user name's raw quotes are encoded before insertion, to
                        // match the template encoded above.
                        value = value.Replace(ListManagementConstant.SourceUser, sourceDomainUserName.Replace(ListManagementConstant.DoubleQuotes, ListManagementConstant.DoubleQuotesCodec));
                    }
                }
                else
                {
                    // Without isReplaceSlash the same four tokens are replaced with raw values and
                    // no quote encoding is applied.
                    value = value.Replace(ListManagementConstant.FileApprovalStatus, _fileApprovalStatus);
                    value = value.Replace(ListManagementConstant.DateCreated, DateTime.Now.ToString());
                    value = value.Replace(ListManagementConstant.SourceUser, sourceDomainUserName);
                    value = value.Replace(ListManagementConstant.TaskName, _taskName);
                }
            }
            catch (Exception exception)
            {
                // A null template or any other failure yields an empty comment plus a log entry
                // rather than an exception.
                value = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ListManagementConstant.ApproverCommentsLogSource, ListManagementConstant.ErrorMessageForApproverCommentsReplace, exception.Message);
            }

            return value;
        }
        #endregion Private Methods
    }
}

/*
 * Writes system metadata for migrated items to the destination SharePoint list: created/modified
 * dates, created-by/modified-by users and content approval status. It takes one of two routes.
 * When the _x64updater helper is present and reports CanUpdateSystemMetadata, the wanted changes
 * go into an SPMetadataUpdateDetails object and are handed to it. Otherwise UpdateSystemData
 * patches the item through a CSOM client context, changing list settings for the update and
 * restoring them afterwards. The CheckServiceStatus methods build the messages for settings that
 * cannot be applied, and the DetectFile methods pick a free name and store it in the shared
 * _alternateFileName field.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows.Forms;
    using Pelvera.DMS;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting.Objects;
    using Pelvera.XPlica.Exporting.SOM;
    using Pelvera.XPlica.Exporting.XPlicaListManagement12;
    using Microsoft.SharePoint.Client;
    using File = Microsoft.SharePoint.Client.File;
    using List = Microsoft.SharePoint.Client.List;
    using ListItem = Microsoft.SharePoint.Client.ListItem;
    using User = Microsoft.SharePoint.Client.User;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;
    using XPlicaListItem = Pelvera.SharePoint.Remoting.SPListItem;

    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Pushes the file's created-by and modified-by users through _x64updater. It returns true
        /// only when an update was actually sent and the call returned without throwing; every
        /// skipped case returns false.
        /// </summary>
        private bool PersistSystemUser(XPlicaFileBase file)
        {
            bool state = false;

            // Without an updater that can write system metadata there is nothing to do here, so
            // the method reports false.
            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata == true)
            {
                // The update is sent only if at least one of the two stored user ids differs from
                // SharepointStrings.aka(); when both equal it, no update is sent.
                if (_fileCreatedById != SharepointStrings.aka() || _fileModifiedById != SharepointStrings.aka())
                {
                    SPMetadataUpdateDetails updateDetails = new SPMetadataUpdateDetails();
                    updateDetails.UpdateType = SPMetadataUpdateType.UpdateSystemUsers;

                    // Both flags on updates both users, and only created-by on updates created-by.
                    // Every other combination, including both flags off, falls to the last branch
                    // and requests a last-modified-by update.
                    if (_columnMappingSettings.MetadataSettings.ImportFileCreatedBy == true && _columnMappingSettings.MetadataSettings.ImportFileModifiedBy == true)
                    {
                        updateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (_columnMappingSettings.MetadataSettings.ImportFileCreatedBy == true)
                    {
                        updateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        updateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }

                    // An id equal to SharepointStrings.bbd() is sent as SharepointStrings.aka()
                    // instead. Any other id is passed through unchanged, and the created and
                    // modified ids are mapped separately.
                    if (_fileCreatedById == SharepointStrings.bbd())
                    {
                        updateDetails.CreatedBy = SharepointStrings.aka();
                    }
                    else
                    {
                        updateDetails.CreatedBy = _fileCreatedById;
                    }

                    if (_fileModifiedById == SharepointStrings.bbd())
                    {
                        updateDetails.ModifiedBy = SharepointStrings.aka();
                    }
                    else
                    {
                        updateDetails.ModifiedBy = _fileModifiedById;
                    }

                    // The updater is addressed by the file's SharePoint document path rather than
                    // by a list item id.
                    _x64updater.UpdateSystemMetadata(file.GetSharepointDocumentFilePath(), updateDetails);
                    state = true;
                }
            }
            return state;
        }

        /// <summary>
        /// Applies approval status, system dates and system users to a migrated folder. It builds
        /// one combined update and sends it through _x64updater, or through UpdateSystemData when
        /// the updater is unavailable or when the approval case below requires CSOM.
        /// </summary>
        private bool PersistSystemData(XPlicaFolder targetFolder)
        {
            // The result is never changed, so the method always returns true; failures are not
            // reported through it.
            bool state = true;

            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata == true)
            {
                SPMetadataUpdateDetails updateDetails = new SPMetadataUpdateDetails();
                // The update starts as UpdateNone, and each section below ORs in its own flag. The
                // check further down relies on this to skip sending anything when no section
                // applied.
                updateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                updateDetails.IsFolder = true;

                // The item won't get a new version when you use the SystemUpdate method to update a document or list item.
                updateDetails.SuppressVersion = true;

                // The unsafe-updates switch comes straight from a task setting rather than being
                // decided per folder.
                updateDetails.AllowUnsafeUpdates = _taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Approval status is sent only when the destination list has the approval feature
                // and the folder mapping does not say DoNotImport. The status and comment come
                // from _contentApprovalStatus and _contentApprovalStatusComment.
                if (_destinationList.HasApprovalFeature() == true && _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport)
                {
                    updateDetails.UpdateType = updateDetails.UpdateType | SPMetadataUpdateType.UpdateApprovalStatus;
                    updateDetails.ApprovalStatusType = _contentApprovalStatus;
                    updateDetails.Comment = _contentApprovalStatusComment;
                }

                // Any one of the three date flags sets UpdateSystemDates. The per-date flags
                // inside then say which dates are written, so a date whose import flag is off
                // keeps its current value.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate == true ||
                    _columnMappingSettings.MetadataSettings.ImportFolderModifiedDate == true ||
                    _columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate == true)
                {
                    updateDetails.UpdateType = updateDetails.UpdateType | SPMetadataUpdateType.UpdateSystemDates;

                    if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate == true)
                    {
                        updateDetails.SystemDateUpdateType = updateDetails.SystemDateUpdateType | SPSystemDateUpdateType.UpdateCreated;
                        // The UTC field wins unless it equals DateTime.MinValue, which marks it as
                        // unset. Example: a zero UTC created time with a local time of 10:00 sends
                        // 10:00 tagged Local; otherwise the UTC value is sent tagged Utc.
                        if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            updateDetails.CreatedKind = SPSystemDateTimeKind.Local;
                            updateDetails.Created = _folderTimeCreated;
                        }
                        else
                        {
                            updateDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                            updateDetails.Created = _folderTimeCreatedUtc;
                        }
                    }

                    if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedDate == true)
                    {
                        updateDetails.SystemDateUpdateType = updateDetails.SystemDateUpdateType | SPSystemDateUpdateType.UpdateLastModified;

                        // Same rule as for the created date: the UTC modified time is used unless
                        // it equals DateTime.MinValue, in which case the local value is sent
                        // tagged Local.
                        if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            updateDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                            updateDetails.Modified = _folderTimeLastModified;
                        }
                        else
                        {
                            updateDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                            updateDetails.Modified = _folderTimeLastModifiedUtc;
                        }
                    }

                    if (_columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate == true)
                    {
                        updateDetails.SystemDateUpdateType = updateDetails.SystemDateUpdateType | SPSystemDateUpdateType.DiscussionLastUpdated;

                        // The discussion-board last-updated date follows the same
                        // UTC-unless-MinValue rule as the two folder dates.
                        if (_discussionLastUpdatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            updateDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Local;
                            updateDetails.DiscussionLastUpdated = _discussionLastUpdatedTime;
                        }
                        else
                        {
                            updateDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
                            updateDetails.DiscussionLastUpdated = _discussionLastUpdatedUtc;
                        }
                    }
                }

                // Unlike the file path, folder user ids are passed through as stored, with no
                // replacement of SharepointStrings.bbd(). Both ids are always filled in, and
                // SystemUserUpdateType decides which of them is applied.
                if (_folderCreatedById != SharepointStrings.aka() || _folderModifiedById != SharepointStrings.aka())
                {
                    updateDetails.UpdateType = updateDetails.UpdateType | SPMetadataUpdateType.UpdateSystemUsers;

                    // As for files, any combination other than both flags or created-by only,
                    // including both off, selects last-modified-by only.
                    if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy == true && _columnMappingSettings.MetadataSettings.ImportFolderModifiedBy == true)
                    {
                        updateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy == true)
                    {
                        updateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        updateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    updateDetails.CreatedBy = _folderCreatedById;
                    updateDetails.ModifiedBy = _folderModifiedById;
                }

                // If no section added a flag, nothing is sent to the server for this folder.
                if (updateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    // When the destination has approval, the prepared status is NoStatus and the
                    // server family is at or below SharepointServer2016 in SPVersionFamily
                    // ordering, the folder goes through the CSOM path instead of the updater.
                    if (_destinationList.HasApprovalFeature() == true && updateDetails.ApprovalStatusType == SPContentApprovalStatusType.NoStatus && _destinationList.GetSite().GetServerInfo().GetVersionFamily() <= SPVersionFamily.SharepointServer2016)
                    {
                        // The current inactive-CSOM-rules flag is saved so it can be put back
                        // after the CSOM update. It is switched on only if it was off.
                        bool currentCSOMRuleStatus = _destinationList.GetSite().RequestManager.GetInactiveCsomRules();
                        if (!currentCSOMRuleStatus)
                        {
                            _destinationList.GetSite().RequestManager.SetInactiveCsomRules(true);
                        }
                        // UpdateSystemData catches and logs all exceptions itself, so control
                        // comes back here and the saved rule state is restored on the next line.
                        UpdateSystemData(targetFolder);
                        _destinationList.GetSite().RequestManager.SetInactiveCsomRules(currentCSOMRuleStatus);
                    }
                    else
                    {
                        // The folder-specific updater call receives the whole combined update
                        // built above in one request.
                        _x64updater.UpdateSystemMetadataForFolder(targetFolder.GetSharepointDocumentFilePath(), updateDetails);
                    }
                }
            }
            else
            {
                // With no capable updater, every folder goes to the CSOM path, which checks
                // CanUseCsom itself before doing anything.
                UpdateSystemData(targetFolder);
            }

            return state;
        }

        /// <summary>
        /// Builds a warning about dates that cannot be written, for a file or a folder and for the
        /// created or modified date. It returns an empty string when no warning applies.
        /// </summary>
        private string CheckServiceStatusForSystemDate(bool isFile, bool isCreatedDate)
        {
            string details = string.Empty;
            if (isFile == true)
            {
                // A warning is produced only when a file date import is on, the server family is
                // SharepointServer2010, and there is either no updater or one that can update
                // neither directly nor by CSOM.
                if ((_columnMappingSettings.MetadataSettings.ImportFileCreatedDate == true ||
                     _columnMappingSettings.MetadataSettings.ImportFileModifiedDate == true) &&
                    _destinationList.GetSite().GetServerInfo().GetVersionFamily() == SPVersionFamily.SharepointServer2010 &&
                    (_x64updater == null || (_x64updater.CanUpdateSystemMetadata == false && _x64updater.CanUpdateSystemMetadataByCsom == false)))
                {
                    // The message begins with the created-date or modified-date text chosen by
                    // isCreatedDate. The common suffix bje() is appended to either.
                    if (isCreatedDate == true)
                    {
                        details = SharepointStrings.bjf();
                    }
                    else
                    {
                        details = SharepointStrings.bjg();
                    }

                    details = details + SharepointStrings.bje();
                }
            }
            else
            {
                // Folders use the folder date flags. The server and updater test is the same as
                // for files, only nested, so the result for matching settings is identical.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate == true ||
                    _columnMappingSettings.MetadataSettings.ImportFolderModifiedDate == true)
                {
                    if (_destinationList.GetSite().GetServerInfo().GetVersionFamily() == SPVersionFamily.SharepointServer2010 &&
                        (_x64updater == null || (_x64updater.CanUpdateSystemMetadata == false && _x64updater.CanUpdateSystemMetadataByCsom == false)))
                    {
                        if (isCreatedDate == true)
                        {
                            details = SharepointStrings.bjf();
                        }
                        else
                        {
                            details = SharepointStrings.bjg();
                        }
                        details = details + SharepointStrings.bje();
                    }
                }
            }

            return details;
        }

        /// <summary>
        /// Same structure as CheckServiceStatusForSystemDate, but for the created-by and
        /// modified-by import flags. It chooses between bjc() and bjd() before appending bje().
        /// </summary>
        private string CheckServiceStatusForSystemUser(bool isFile, bool isCreatedBy)
        {
            string details = string.Empty;
            if (isFile == true)
            {
                if ((_columnMappingSettings.MetadataSettings.ImportFileCreatedBy == true || _columnMappingSettings.MetadataSettings.ImportFileModifiedBy == true) &&
                    _destinationList.GetSite().GetServerInfo().GetVersionFamily() == SPVersionFamily.SharepointServer2010 &&
                    (_x64updater == null || (_x64updater.CanUpdateSystemMetadata == false && _x64updater.CanUpdateSystemMetadataByCsom == false)))
                {
                    if (isCreatedBy == true)
                    {
                        details = SharepointStrings.bjc();
                    }
                    else
                    {
                        details = SharepointStrings.bjd();
                    }

                    details = details + SharepointStrings.bje();
                }
            }
            else
            {
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy == true ||
                    _columnMappingSettings.MetadataSettings.ImportFolderModifiedBy == true)
                {
                    if (_destinationList.GetSite().GetServerInfo().GetVersionFamily() == SPVersionFamily.SharepointServer2010 &&
                        (_x64updater == null || (_x64updater.CanUpdateSystemMetadata == false && _x64updater.CanUpdateSystemMetadataByCsom == false)))
                    {
                        if (isCreatedBy == true)
                        {
                            details = SharepointStrings.bjc();
                        }
                        else
                        {
                            details = SharepointStrings.bjd();
                        }

                        details = details + SharepointStrings.bje();
                    }
                }
            }
            return details;
        }

        /// <summary>
        /// Builds a warning when an approval status should be imported but the destination cannot
        /// receive it. It returns an empty string otherwise.
        /// </summary>
        private string CheckServiceStatusForContentApproval(bool isFile)
        {
            string details = string.Empty;
            if (isFile == true)
            {
                // Since the last clause requires the destination to lack the approval feature, the
                // middle clause is already satisfied. The warning therefore appears exactly when
                // the mapping is not DoNotImport, the source has approval and the destination does
                // not.
                if (_columnMappingSettings.MetadataSettings.FileContentApprovalStatus != Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport &&
                    (_destinationList.HasApprovalFeature() == false || _x64updater == null || (_x64updater.CanUpdateSystemMetadata == false && _x64updater.CanUpdateSystemMetadataByCsom == false)) &&
                    (_sourceList.HasApprovalFeature() == true && _destinationList.HasApprovalFeature() == false))
                {
                    // In that case the inner check also holds, so the message returned is bja()
                    // followed by bjb().
                    details = SharepointStrings.bja();

                    if (_destinationList.HasApprovalFeature() == false)
                    {
                        details = details + SharepointStrings.bjb();
                    }
                }
            }
            else
            {
                // The folder branch checks the same three conditions as the file branch, nested,
                // using the folder approval mapping. It produces the same message.
                if (_columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport)
                {
                    if (_destinationList.HasApprovalFeature() == false || _x64updater == null || (_x64updater.CanUpdateSystemMetadata == false && _x64updater.CanUpdateSystemMetadataByCsom == false))
                    {
                        if (_sourceList.HasApprovalFeature() == true && _destinationList.HasApprovalFeature() == false)
                        {
                            details = SharepointStrings.bja();

                            if (_destinationList.HasApprovalFeature() == false)
                            {
                                details = details + SharepointStrings.bjb();
                            }
                        }
                    }
                }
            }
            return details;
        }

        /// <summary>
        /// Finds a name for the file that does not yet exist in folderUrl. The chosen name is
        /// stored in the shared _alternateFileName field and also returned.
        /// </summary>
        private string DetectFileExistenceAndGetAlternateFileName(string fileName, string folderUrl)
        {
            int counter = 1;
            bool fileExists = false;
            try
            {
                _alternateFileName = fileName;
                // Tries the original name, then the names built with counters 1 to 8. Example: if
                // the original and counter 1 exist but counter 2 is free, the loop stops with the
                // counter-2 name.
                for (; counter < 10; counter++)
                {
                    fileExists = IsFileAlreadyExists(_alternateFileName, folderUrl);

                    if (fileExists == false)
                    {
                        break;
                    }
                    else
                    {
                        _alternateFileName = GetAlternateFileName(fileName, counter);
                    }
                }

                // If all nine checks found a clash, the loop has left counter at 10, and the name
                // built with 10 is used without a further check.
                if (fileExists == true)
                {
                    _alternateFileName = GetAlternateFileName(fileName, counter);
                }
            }
            catch (Exception exception)
            {
                // On an exception the error is logged and whatever name was last assigned is
                // returned; at worst that is the original fileName.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharepointStrings.ayp(), SharepointStrings.biz(), exception.Message);
            }
            return _alternateFileName;
        }

        /// <summary>
        /// Picks a free attachment name on the given item and reports through
        /// isFileAttachmentExists whether the last name checked was taken. The chosen name is
        /// shared through _alternateFileName.
        /// </summary>
        private string DetectFileAttachmentExistenceAndGetAlternateFileName(XPlicaListItem item, string attachmentFileName, ref bool isFileAttachmentExists)
        {
            int counter = 1;

            try
            {
                _alternateFileName = attachmentFileName;
                // The meaning of site type 1 is not shown here. For that source, the loop checks
                // the original and counters 1 to 8, as in
                // DetectFileExistenceAndGetAlternateFileName.
                if (_sourceList.GetSiteType() == 1)
                {
                    while (counter < 10)
                    {
                        isFileAttachmentExists = CheckAttachmentAlreadyExists(item, _alternateFileName);
                        if (isFileAttachmentExists == true)
                        {
                            _alternateFileName = GetAlternateFileName(attachmentFileName, counter);
                            counter++;
                        }
                        else
                        {
                            isFileAttachmentExists = false;
                            break;
                        }
                    }

                    // After nine clashes, counter is 10 and that name is chosen without being
                    // checked. isFileAttachmentExists is still true, so the caller can see the
                    // last check failed.
                    if (isFileAttachmentExists == true)
                    {
                        _alternateFileName = GetAlternateFileName(attachmentFileName, counter);
                    }
                }
                else if (_taskSettings.AttachmentSettings.AttachmentOption == MigrateAttachmentOptions.MigrateFromSharePoint)
                {
                    // This branch has no post-loop fallback, so after nine clashes the counter-9
                    // name is returned unchecked with the flag left true. For other sources and
                    // options, the name comes back unchanged and the ref flag keeps the caller's
                    // value.
                    while (counter < 10)
                    {
                        isFileAttachmentExists = CheckAttachmentAlreadyExists(item, _alternateFileName);
                        if (isFileAttachmentExists == true)
                        {
                            _alternateFileName = GetAlternateFileName(attachmentFileName, counter);
                            counter++;
                        }
                        else
                        {
                            isFileAttachmentExists = false;
                            break;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Exceptions are logged and swallowed, and the last assigned name is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharepointStrings.ayp(), SharepointStrings.biy(), exception.Message);
            }
            return _alternateFileName;
        }

        /// <summary>
        /// Writes file system metadata through CSOM. It may temporarily change the destination
        /// list's versioning and moderation settings, and it puts them back inside the same server
        /// batch. All failures are logged and none are thrown to the caller.
        /// </summary>
        private void UpdateSystemData(XPlicaFileBase file)
        {
            try
            {
                // Nothing happens unless the destination site allows CSOM and at least one file
                // metadata option, or a publish, is actually requested.
                if (_destinationList.GetSite().CanUseCsom())
                {
                    if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate == true || 
                        _columnMappingSettings.MetadataSettings.ImportFileModifiedDate == true || 
                        _columnMappingSettings.MetadataSettings.ImportFileCreatedBy == true || 
                        _columnMappingSettings.MetadataSettings.ImportFileModifiedBy == true || 
                        _columnMappingSettings.MetadataSettings.FileContentApprovalStatus != Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport || 
                        _isFilePublishNeeded == true)
                    {
                        using (ClientContext clientContext = _destinationRequestManager.GetCSOMClientContext(_destinationList.GetSite().GetSharepointUrl()))
                        {
                            clientContext.Load(clientContext.Web);
                            clientContext.Load(clientContext.Web.CurrentUser);
                            // This first round trip loads the web and the current user, so
                            // CurrentUser.Id is available as the fallback author id later on.
                            clientContext.ExecuteQuery();

                            string itemUrl = file.GetSharepointUrl();
                            string url = clientContext.Web.ServerRelativeUrl;
                            // These calls only queue object paths. File, item and parent list are
                            // fetched together by the next ExecuteQuery.
                            File item = clientContext.Web.GetFileByServerRelativeUrl(itemUrl);
                            ListItem listItem = item.ListItemAllFields;
                            List list = listItem.ParentList;

                            clientContext.Load(list);
                            clientContext.Load(listItem);
                            clientContext.Load(item);
                            clientContext.ExecuteQuery();
                            // Recorded before any change, so the error handling below undoes only
                            // a checkout made by this method.
                            bool wasCheckedOut = item.CheckOutType != CheckOutType.None;

                            SPListSettings destinationListSettings = new SPListSettings(_destinationList);
                            SPListSettings currentListSettings = new SPListSettings(list);

                            // The patch runs only if the file's actual parent list matches the
                            // expected destination settings, so list settings are never toggled on
                            // a different list.
                            if (destinationListSettings.Compare(currentListSettings))
                            {
                                bool isItemPropertiesUpdated = false;
                                bool latestVersionSuppressUpdate = true;
                                bool checkoutUpdateNeeded = false;
                                bool isUpdateEnablebled = true;
                                ContentApprovalStatusOptions columnMappingApprovalStatus = _columnMappingSettings.MetadataSettings.FileContentApprovalStatus.ToStatusOption();

                                // Versioning is switched off during the patch when the list has no
                                // versioning, or when it has approval and the status is Approved.
                                // Example: versioning on and status Draft gives false, so
                                // versioning is left alone.
                                latestVersionSuppressUpdate = (!_destinationList.HasFileVersioningFeature() ||
                                                               (_destinationList.HasApprovalFeature() &&
                                                                _contentApprovalStatus == SPContentApprovalStatusType.Approved));

                                bool isFilePublishNeededSettings = true;
                                // With approval and versioning on but no status to import, the
                                // item is treated as Draft. It is also marked as updated, so the
                                // status fallback after the batch does not apply.
                                if (_destinationList.HasApprovalFeature() &&
                                    _destinationList.HasFileVersioningFeature() &&
                                    _columnMappingSettings.MetadataSettings.
                                        FileContentApprovalStatus ==
                                    Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport)
                                {
                                    columnMappingApprovalStatus =
                                        ContentApprovalStatusOptions.Draft;
                                    _contentApprovalStatus = SPContentApprovalStatusType.Draft;
                                    isItemPropertiesUpdated = true;
                                }
                                if (this._isFilePublishNeeded)
                                {
                                    latestVersionSuppressUpdate = true;
                                    // This list change is only queued on the context and reaches
                                    // the server with the batched request below. The finally block
                                    // later resets moderation to its stored value.
                                    list.EnableModeration = true;
                                    list.Update();
                                    columnMappingApprovalStatus =
                                        ContentApprovalStatusOptions.Approved;
                                    _contentApprovalStatus = SPContentApprovalStatusType.Approved;
                                }

                                // A checkout is used when versioning plus approval has a real
                                // status to set, or when versioning is on without approval. A
                                // publish on its own, or any other case, edits without checkout.
                                if (this._destinationList.HasFileVersioningFeature() &&
                                    this._destinationList.HasApprovalFeature() &&
                                    ((this._columnMappingSettings.MetadataSettings.
                                          FileContentApprovalStatus !=
                                      Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport) ||
                                     (columnMappingApprovalStatus ==
                                      ContentApprovalStatusOptions.Draft)) &&
                                    this._contentApprovalStatus !=
                                    SPContentApprovalStatusType.NoStatus)
                                {
                                    checkoutUpdateNeeded = this._destinationList.HasFileVersioningFeature();
                                }
                                else if (this._isFilePublishNeeded)
                                {
                                    checkoutUpdateNeeded = false;
                                }
                                else if (this._destinationList.HasFileVersioningFeature() &&
                                         !this._destinationList.HasApprovalFeature())
                                {
                                    checkoutUpdateNeeded = this._destinationList.HasFileVersioningFeature();
                                }
                                else
                                {
                                    checkoutUpdateNeeded = false;
                                }

                                // The patch is blocked when versioning is on and a status other
                                // than NoStatus or Draft is mapped. Example: versioning with
                                // Approved gives false, so only the status fallback after the
                                // batch can apply.
                                if ((this._destinationList.HasFileVersioningFeature()) &
                                    (columnMappingApprovalStatus !=
                                     ContentApprovalStatusOptions.None) &
                                    (this._contentApprovalStatus !=
                                     SPContentApprovalStatusType.NoStatus) &
                                    (!(this._contentApprovalStatus ==
                                       SPContentApprovalStatusType.Draft)))
                                {
                                    isUpdateEnablebled = false;
                                }

                                // isFilePublishNeededSettings is never changed from true, so the
                                // patch runs exactly when isUpdateEnablebled is still true.
                                bool isMetadataPatchNeeded = isFilePublishNeededSettings & isUpdateEnablebled;

                                if (isMetadataPatchNeeded)
                                {
                                    if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate ||
                                        _columnMappingSettings.MetadataSettings.ImportFileModifiedDate ||
                                        _columnMappingSettings.MetadataSettings.ImportFileCreatedBy ||
                                        _columnMappingSettings.MetadataSettings.ImportFileModifiedBy ||
                                        _isFilePublishNeeded)
                                    {
                                        // ExceptionHandlingScope sends the try, catch and finally
                                        // parts to the server as one request. The finally part
                                        // then restores the list settings even if a step fails on
                                        // the server.
                                        ExceptionHandlingScope exceptionScope = new ExceptionHandlingScope(clientContext);
                                        using (exceptionScope.StartScope())
                                        {
                                            using (exceptionScope.StartTry())
                                            {
                                                // A NoStatus item gets its status and comment
                                                // written first, before any versioning change. The
                                                // alternative branch instead turns moderation on for
                                                // versioned lists without approval.
                                                if ((_destinationList.HasApprovalFeature() || _isFilePublishNeeded) &&
                                                    _contentApprovalStatus ==
                                                    SPContentApprovalStatusType.NoStatus)
                                                {
                                                    listItem[SharepointStrings.acr()] = ((int)_contentApprovalStatus);
                                                    listItem[SharepointStrings.akv()] = (_contentApprovalStatusComment);
                                                    listItem.Update();
                                                    isItemPropertiesUpdated = true;
                                                }
                                                else if (!_destinationList.HasApprovalFeature() && _destinationList.HasFileVersioningFeature())
                                                {
                                                    list.EnableModeration = true;
                                                    list.Update();
                                                }

                                                if (latestVersionSuppressUpdate)
                                                {
                                                    list.EnableVersioning = false;
                                                    list.Update();
                                                }
                                                if (checkoutUpdateNeeded)
                                                {
                                                    item.CheckOut();
                                                }
                                                // The UTC time is preferred. A local time is written
                                                // only if it is later than DateTime.MinValue, so
                                                // with neither time set the field is left as it is.
                                                if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate)
                                                {
                                                    if (_fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                                    {
                                                        if (_fileTimeCreated.CompareTo(DateTime.MinValue) > 0)
                                                        {
                                                            listItem[SharepointStrings.acj()] = _fileTimeCreated;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        listItem[SharepointStrings.acj()] = _fileTimeCreatedUtc;
                                                    }
                                                }
                                                if (_columnMappingSettings.MetadataSettings
                                                    .ImportFileModifiedDate)
                                                {
                                                    if (_fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue)== 0)
                                                    {
                                                        if (_fileTimeLastModified.CompareTo(DateTime.MinValue) > 0)
                                                        {
                                                            listItem[SharepointStrings.ack()] = _fileTimeLastModified;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        listItem[SharepointStrings.ack()] = _fileTimeLastModifiedUtc;
                                                    }
                                                }

                                                if (_columnMappingSettings.MetadataSettings
                                                    .ImportFileCreatedBy)
                                                {
                                                    // Ids equal to SharepointStrings.aka() or
                                                    // SharepointStrings.bbd() are replaced by the
                                                    // connected user's id, and so are both fields when
                                                    // their import flag is off. Author and editor are
                                                    // therefore always written.
                                                    if (_fileCreatedById == SharepointStrings.aka() || _fileCreatedById == SharepointStrings.bbd())
                                                    {
                                                        listItem[SharepointStrings.acm()] = clientContext.Web.CurrentUser.Id;
                                                    }
                                                    else
                                                    {
                                                        listItem[SharepointStrings.acm()] = _fileCreatedById;
                                                    }
                                                }
                                                else
                                                {
                                                    listItem[SharepointStrings.acm()] = clientContext.Web.CurrentUser.Id;
                                                }

                                                if (_columnMappingSettings.MetadataSettings
                                                    .ImportFileModifiedBy)
                                                {
                                                    if (_fileModifiedById == SharepointStrings.aka() || _fileModifiedById == SharepointStrings.bbd())
                                                    {
                                                        listItem[SharepointStrings.acn()] = clientContext.Web.CurrentUser.Id;
                                                    }
                                                    else
                                                    {
                                                        listItem[SharepointStrings.acn()] = _fileModifiedById;
                                                    }
                                                }
                                                else
                                                {
                                                    listItem[SharepointStrings.acn()] = clientContext.Web.CurrentUser.Id;
                                                }

                                                #region Moderator Approval & Publish
                                                // For NoStatus, moderation is switched off and the
                                                // status is written directly. Pending, or Draft on a
                                                // versioned list, only marks the item as handled so
                                                // the fallback after the batch does not write it
                                                // again.
                                                if (_destinationList.HasApprovalFeature() || _isFilePublishNeeded)
                                                {
                                                    if (_contentApprovalStatus ==
                                                        SPContentApprovalStatusType.NoStatus)
                                                    {
                                                        list.EnableModeration = false;
                                                        list.Update();
                                                        listItem[SharepointStrings.acr()] = ((int)_contentApprovalStatus);
                                                        listItem[SharepointStrings.akv()] = (_contentApprovalStatusComment);
                                                        isItemPropertiesUpdated = true;
                                                    }
                                                    else if (_contentApprovalStatus ==
                                                             SPContentApprovalStatusType.Pending)
                                                    {
                                                        isItemPropertiesUpdated = true;
                                                    }
                                                    else if (this._contentApprovalStatus ==
                                                             SPContentApprovalStatusType.Draft)
                                                    {
                                                        if ((this._destinationList.HasFileVersioningFeature()))
                                                        {
                                                            isItemPropertiesUpdated = true;
                                                        }
                                                    }
                                                }
                                                #endregion

                                                listItem.Update();
                                                
                                                if (checkoutUpdateNeeded)
                                                {
                                                    // OverwriteCheckIn checks the file in without
                                                    // creating a new version, so the patched values stay
                                                    // on the current version.
                                                    item.CheckIn(this._fileCheckInComment,
                                                                 CheckinType.OverwriteCheckIn);
                                                }
                                            }

                                            // The empty catch keeps a server-side error from
                                            // failing the whole request. The error is instead
                                            // reported through HasException and ErrorMessage after
                                            // execution.
                                            using (exceptionScope.StartCatch())
                                            {
                                            }

                                            using (exceptionScope.StartFinally())
                                            {
                                                // Restores the three list settings captured before
                                                // the batch, undoing any toggles made inside the try
                                                // part.
                                                list.EnableVersioning = currentListSettings.VersioningEnabled;
                                                list.EnableMinorVersions = currentListSettings.MinorVersioningEnabled;
                                                list.EnableModeration = currentListSettings.ModerationEnabled;
                                                list.Update();
                                            }
                                        }

                                        // This ExecuteQuery sends everything queued above,
                                        // including the scope, to the server in one request.
                                        clientContext.Load(listItem);
                                        clientContext.ExecuteQuery();

                                        if (exceptionScope.HasException)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharepointStrings.alf(), SharepointStrings.biw(), SharepointStrings.bir(), exceptionScope.ErrorMessage);
                                            // A failed batch can leave the file checked out. It is
                                            // undone only if this method checked it out and the
                                            // file still shows a checkout.
                                            if (checkoutUpdateNeeded && !wasCheckedOut)
                                            {
                                                clientContext.Load(item);
                                                clientContext.ExecuteQuery();
                                                if (item.CheckOutType != CheckOutType.None)
                                                {
                                                    item.UndoCheckOut();
                                                    clientContext.ExecuteQuery();
                                                }
                                            }
                                        }
                                    }
                                }
                                
                                // If no step above wrote the approval status and a status is
                                // mapped for import, it is written here in a separate request.
                                if (_destinationList.HasApprovalFeature() || _isFilePublishNeeded)
                                {
                                    if (!isItemPropertiesUpdated && _columnMappingSettings.MetadataSettings.FileContentApprovalStatus != Pelvera.XPlica.ContentApprovalStatusOptions.DoNotImport)
                                    {
                                        listItem[SharepointStrings.acr()] = ((int)_contentApprovalStatus);
                                        listItem[SharepointStrings.akv()] = (_contentApprovalStatusComment);
                                        listItem.Update();
                                        clientContext.ExecuteQuery();
                                    }
                                }

                                
                                // A fresh settings snapshot is taken from the list object after
                                // the batch. A mismatch with the expected destination settings is
                                // logged, but not corrected.
                                SPListSettings currentListSettings1 = new SPListSettings(list);

                                if (!destinationListSettings.Compare(currentListSettings1))
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharepointStrings.mh(), SharepointStrings.bix(), SharepointStrings.bit(), SharepointStrings.biu());
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Every exception, including CSOM request failures, is only logged here, so
                // callers continue as if the update had run.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharepointStrings.alf(), SharepointStrings.biw(), SharepointStrings.bir(), exception.Message);
            }
        }
    }
}

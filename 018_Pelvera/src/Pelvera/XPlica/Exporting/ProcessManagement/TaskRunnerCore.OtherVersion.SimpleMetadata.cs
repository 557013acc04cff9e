/*
 * Pushes kept metadata (approval status, created and modified dates, created-by and modified-by
 * users) to the destination after an item is exported, builds the messages for metadata that
 * cannot be kept, and picks names that do not clash. Each builder starts an
 * SPMetadataUpdateDetails request at UpdateNone, ORs in a flag per requested setting, and calls
 * the shared metadataUpdateDetails service only when at least one flag was added. The values come
 * from instance fields (item, folder and discussion dates, file and folder users, approval status
 * and comment) read as they stand, so those must already hold the current item's values.
 * UpdateFile saves and restores the shared status, operation and log fields around its work, and
 * the name resolvers leave their result in updatedDupFileName as well as returning it.
 */
using System;
using System.Globalization;
using Pelvera.XPlica.Exporting.Items;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region "Methods"

        // Private Methods

        /// <summary>
        /// Uploads the file when needed and applies its metadata.
        /// </summary>
        /// <param name="e">The file item.</param>
        /// <returns>A flag indicating if the operation has been successful.</returns>
        private bool UpdateFile(FileExportItem e)
        {
            // Stays true unless the upload or the metadata step fails; the upload result from
            // UploadFile can also turn it false.
            bool flag = true;
            // The upload-then-metadata path runs for file system targets or destinations that can
            // migrate metadata; any other destination only gets SetFileMetadata on an item that is
            // already uploaded.
            if (this.isFileSystem || this.destinationVersion.CanMigrateMetadata())
            {
                // Records whether this call did the upload, so that on a metadata failure only a
                // file uploaded here is deleted and a file uploaded earlier is kept.
                bool uploadedNow = true;
                // Snapshot of the shared status, log and operation; these are taken again before
                // the metadata step, and the finally block restores that second snapshot.
                int savedStatus = this.processStatus;
                string savedLog = this.taskProcessLog;
                string savedOperation = this.currentOperation;
                try
                {
                    if (!e.IsUploaded())
                    {
                        // Taken right before UploadFile and put back right after, so log text
                        // written during the upload is not kept in taskProcessLog.
                        savedLog = this.taskProcessLog;
                        flag = this.UploadFile(e);
                        this.taskProcessLog = savedLog;
                        // Clears the item's status after the upload so the metadata step starts
                        // from a reset item.
                        e.ResetStatus();
                    }
                    else
                    {
                        uploadedNow = false;
                    }
                }
                catch (Exception ex)
                {
                    // A thrown upload does not stop the method: the metadata step below still runs
                    // if the item reports itself as uploaded.
                    flag = false;
                    LogService.GetLogger().WriteToLog(Resources.UploadFileCaption, Resources.UploadFileDescription, ex.Message);
                }
                // Checked again after the upload attempt, so an item that did not end up uploaded
                // skips the metadata step and the shared state is not restored here.
                if (e.IsUploaded())
                {
                    try
                    {
                        // Placeholder values; TryGetContentType overwrites both through its out
                        // parameters.
                        string contentTypeName = Constants.UnknownContentType;
                        string contentTypeId = Constants.UnknownContentType;
                        bool metadataSet = true;
                        // Fresh snapshot taken after the upload, so the finally block discards
                        // only the status, operation and log changes made by the content type and
                        // metadata calls.
                        savedStatus = this.processStatus;
                        savedOperation = this.currentOperation;
                        savedLog = this.taskProcessLog;
                        if (this.TryGetContentType(e, out contentTypeName, out contentTypeId))
                        {
                            // Case-insensitive invariant compare against documentContentType: for
                            // example "Document" against "document" is a match and takes
                            // SetFileMetadata; any other resolved name takes
                            // SetContentTypeMetadata.
                            if (string.Compare(this.documentContentType, contentTypeName, true, CultureInfo.InvariantCulture) == 0)
                            {
                                metadataSet = this.SetFileMetadata(e);
                            }
                            else
                            {
                                metadataSet = this.SetContentTypeMetadata(e);
                            }
                        }
                        else
                        {
                            // No content type could be resolved; the log text gathered since the
                            // snapshot is copied into itemErrorLog before the finally block resets
                            // taskProcessLog.
                            flag = false;
                            this.itemErrorLog = this.AppendMessage(this.itemErrorLog, this.taskProcessLog);
                            if (uploadedNow)
                            {
                                // Only a file uploaded in this call is removed; a file that was
                                // already there stays.
                                this.DeleteUploadedFile(e);
                            }
                        }
                        // metadataSet keeps its initial true when the content type was not found,
                        // so this block reacts only to a failed SetFileMetadata or
                        // SetContentTypeMetadata.
                        if (!metadataSet)
                        {
                            flag = false;
                            if (uploadedNow)
                            {
                                // The error text is copied only when the file was uploaded here;
                                // for an earlier upload the method returns false without adding to
                                // itemErrorLog.
                                this.itemErrorLog = this.AppendMessage(this.itemErrorLog, this.taskProcessLog);
                                this.DeleteUploadedFile(e);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        flag = false;
                        LogService.GetLogger().WriteToLog(Resources.UploadFileCaption, Resources.SetFileMetadataDescription, ex.Message);
                    }
                    finally
                    {
                        // Restores the shared fields even when the metadata step throws, so
                        // callers see the state as it was after the upload.
                        this.processStatus = savedStatus;
                        this.currentOperation = savedOperation;
                        this.taskProcessLog = savedLog;
                        // Once itemErrorLog holds any text, hasErrors becomes true and this line
                        // never turns it back to false.
                        this.hasErrors = this.hasErrors || this.itemErrorLog != string.Empty;
                        e.ResetStatus();
                    }
                }
            }
            else if (e.IsUploaded())
            {
                // No upload is attempted on this path and there is no try block, so exceptions
                // from SetFileMetadata reach the caller.
                flag = this.SetFileMetadata(e);
                e.ResetStatus();
            }
            return flag;
        }

        /// <summary>
        /// Gets the title of the list item.
        /// </summary>
        /// <param name="e">The list item.</param>
        /// <returns>The title, or an empty string when none is found.</returns>
        private string GetListItemTitle(ListItemExportItem e)
        {
            // Returned unchanged when no key is found or when any lookup throws.
            string title = string.Empty;
            try
            {
                // First key found wins: the discussion title key only when the parent list's base
                // template is 108, then Title, then Name from the properties, then FileLeafRef
                // from the field values; an item with both Title and Name gives its Title.
                if (e.GetParentList().GetBaseTemplate() == 108 && e.GetProperties() != null && e.GetProperties().Contains(Constants.DiscussionTitleKey))
                {
                    title = e.GetProperties()[Constants.DiscussionTitleKey].ToString();
                }
                else if (e.GetProperties() != null && e.GetProperties().Contains(Constants.TitleKey))
                {
                    title = e.GetProperties()[Constants.TitleKey].ToString();
                }
                else if (e.GetProperties() != null && e.GetProperties().Contains(Constants.NameKey))
                {
                    title = e.GetProperties()[Constants.NameKey].ToString();
                }
                else if (e.GetFieldValues() != null && e.GetFieldValues().Contains(Constants.FileLeafRefKey))
                {
                    // Reached only when the properties are null or hold none of the earlier keys;
                    // the value comes from the field values instead.
                    title = e.GetFieldValues()[Constants.FileLeafRefKey].ToString();
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one from GetParentList or ToString, is logged and the
                // title stays as it was before the failing step.
                LogService.GetLogger().WriteToLog(Resources.DuplicationValidatorCaption, Resources.GetListItemTitleDescription, ex.Message);
            }
            return title;
        }

        /// <summary>
        /// Sets the simple metadata properties for file.
        /// </summary>
        /// <param name="e">The item.</param>
        /// <returns>A flag indicating if the operation has been successful.</returns>
        private bool SetSimpleMetadataPropertiesForFile(FileExportItem e)
        {
            // Never reassigned, so the method returns true whenever it returns; there is no try
            // block, and exceptions from UpdateSystemMetadata reach the caller.
            bool flag = true;
            // Nothing is sent when the shared service is null or reports that it cannot update
            // system metadata.
            if (this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
            {
                XPlicaListManagement12.SPMetadataUpdateDetails spmetadataUpdateDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                // Starts with no flags; each block below ORs in its own flag, and the final check
                // uses this to decide whether to call the service.
                spmetadataUpdateDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
                spmetadataUpdateDetails.AllowUnsafeUpdates = this.migrationSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
                // Approval status is sent only when the destination supports content approval and
                // the file approval option is not None.
                if (this.destinationVersion.SupportsContentApproval() && this.migrationSettings.Metadata.FileContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                    spmetadataUpdateDetails.ApprovalStatusType = this.approvalStatus;
                    spmetadataUpdateDetails.Comment = this.approvalComment;
                }
                // One UpdateSystemDates flag covers both dates; the sub-flags in
                // SystemDateUpdateType say which of the two dates to write.
                if (this.migrationSettings.Metadata.ImportFileCreatedDate || this.migrationSettings.Metadata.ImportFileModifiedDate)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                    if (this.migrationSettings.Metadata.ImportFileCreatedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateCreated;
                        // A UTC field equal to DateTime.MinValue counts as unset, so the local
                        // created date is sent and tagged Local; any other UTC value is sent and
                        // tagged Utc.
                        if (this.itemCreatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.Created = this.itemCreatedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.Created = this.itemCreatedDateUtc;
                        }
                    }
                    if (this.migrationSettings.Metadata.ImportFileModifiedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateLastModified;
                        // Same rule as the created date: an unset UTC modified date falls back to
                        // the local value with the Local kind.
                        if (this.itemLastModifiedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.Modified = this.itemLastModifiedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.Modified = this.itemLastModifiedDateUtc;
                        }
                    }
                }
                // This builder sets PersistSystemUsers and only the last-modified-by user, and it
                // does so whenever fileModifiedBy is not the system account, without reading the
                // ImportFile…By settings.
                if (this.fileModifiedBy != Constants.SystemAccount)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.PersistSystemUsers;
                    spmetadataUpdateDetails.SystemUserUpdateType |= XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    spmetadataUpdateDetails.ModifiedBy = this.fileModifiedBy;
                }
                // Skips the call when nothing was added, for example with approval off, no dates
                // requested and the system account as modifier.
                if (spmetadataUpdateDetails.UpdateType != XPlicaListManagement12.SPMetadataUpdateType.UpdateNone)
                {
                    this.metadataUpdateDetails.UpdateSystemMetadata(e.GetItemClientUrl(), spmetadataUpdateDetails);
                }
            }
            return flag;
        }

        /// <summary>
        /// Sets the simple metadata properties for list item.
        /// </summary>
        /// <param name="e">The item.</param>
        /// <returns>A flag indicating if the operation has been successful.</returns>
        private bool SetSimpleMetadataPropertiesForListItem(ListItemExportItem e)
        {
            // Becomes false only when an exception is caught below.
            bool flag = true;
            // This local request has the same name as the shared service field;
            // this.metadataUpdateDetails always means the service, the plain name means the
            // request being built.
            XPlicaListManagement12.SPMetadataUpdateDetails metadataUpdateDetails = null;
            try
            {
                // Built inside the try so that failures while setting up the request are logged
                // and reported as false like any other.
                metadataUpdateDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                metadataUpdateDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
                // List item requests ask for the version to be suppressed, which the file request
                // does not set.
                metadataUpdateDetails.SuppressVersion = true;
                metadataUpdateDetails.AllowUnsafeUpdates = this.migrationSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
                if (this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
                {
                    // List items follow the file approval option, not the folder one.
                    if (this.destinationVersion.SupportsContentApproval() && this.migrationSettings.Metadata.FileContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
                    {
                        metadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                        metadataUpdateDetails.ApprovalStatusType = this.approvalStatus;
                        metadataUpdateDetails.Comment = this.approvalComment;
                    }
                    // List items use the file date settings together with the itemCreated and
                    // itemLastModified fields.
                    if (this.migrationSettings.Metadata.ImportFileCreatedDate || this.migrationSettings.Metadata.ImportFileModifiedDate)
                    {
                        metadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                        if (this.migrationSettings.Metadata.ImportFileCreatedDate)
                        {
                            metadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateCreated;
                            if (this.itemCreatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                                metadataUpdateDetails.Created = this.itemCreatedDate;
                            }
                            else
                            {
                                metadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                                metadataUpdateDetails.Created = this.itemCreatedDateUtc;
                            }
                        }
                        if (this.migrationSettings.Metadata.ImportFileModifiedDate)
                        {
                            metadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateLastModified;
                            if (this.itemLastModifiedDateUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                                metadataUpdateDetails.Modified = this.itemLastModifiedDate;
                            }
                            else
                            {
                                metadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                                metadataUpdateDetails.Modified = this.itemLastModifiedDateUtc;
                            }
                        }
                    }
                    // The discussion last-updated flag is added to the date flags and also sets
                    // UpdateSystemDates, so it is applied even when it is the only date requested.
                    if (this.migrationSettings.Metadata.ImportDiscussionBoardLastUpdatedDate)
                    {
                        metadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                        metadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.DiscussionLastUpdated;
                        // Same unset-UTC rule as the other dates: DateTime.MinValue in the UTC
                        // field selects the local discussion date.
                        if (this.discussionLastUpdatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            metadataUpdateDetails.DiscussionLastUpdatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            metadataUpdateDetails.DiscussionLastUpdated = this.discussionLastUpdatedDate;
                        }
                        else
                        {
                            metadataUpdateDetails.DiscussionLastUpdatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            metadataUpdateDetails.DiscussionLastUpdated = this.discussionLastUpdatedDateUtc;
                        }
                    }
                    // The user update is added when either user is not the system account, even if
                    // the other one is.
                    if (this.fileCreatedBy != Constants.SystemAccount || this.fileModifiedBy != Constants.SystemAccount)
                    {
                        metadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                        // Both settings give both flags and only ImportFileCreatedBy gives
                        // created-by; every other case, including both settings off, gives
                        // last-modified-by, so with both off and a real modifier the modifier is
                        // still sent.
                        if (this.migrationSettings.Metadata.ImportFileCreatedBy && this.migrationSettings.Metadata.ImportFileModifiedBy)
                        {
                            // Plain assignment rather than |=, so the selected value replaces
                            // whatever SystemUserUpdateType held.
                            metadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy | XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else if (this.migrationSettings.Metadata.ImportFileCreatedBy)
                        {
                            metadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                        }
                        else
                        {
                            metadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        // Both names are put on the request whichever flags were chosen; the flags
                        // decide which of them are applied.
                        metadataUpdateDetails.CreatedBy = this.fileCreatedBy;
                        metadataUpdateDetails.ModifiedBy = this.fileModifiedBy;
                    }
                    if (metadataUpdateDetails.UpdateType != XPlicaListManagement12.SPMetadataUpdateType.UpdateNone)
                    {
                        // This service call takes the item itself rather than its client URL.
                        this.metadataUpdateDetails.UpdateSystemMetadataForListItem(e, metadataUpdateDetails);
                    }
                }
            }
            catch (Exception ex)
            {
                flag = false;
                // The exception caption and message are passed together as the message arguments
                // of the log entry.
                LogService.GetLogger().WriteToLog(Resources.SetSimpleMetadataPropertiesForListItemCaption, Resources.SetSimpleMetadataPropertiesForListItemDescription, new object[]
				{
					Resources.ExceptionCaption,
					ex.Message
				});
            }
            return flag;
        }

        /// <summary>
        /// Sets the simple metadata properties for a list item that is a folder.
        /// </summary>
        /// <param name="e">The item.</param>
        /// <param name="isFolder">if set to <c>true</c> the item is a folder.</param>
        /// <returns>A flag indicating if the operation has been successful.</returns>
        private bool SetSimpleMetadataPropertiesForListItem(ListItemExportItem e, bool isFolder)
        {
            // When isFolder is false, or the service is missing or cannot update, nothing is sent
            // and the method returns true.
            bool flag = true;
            if (isFolder && this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
            {
                XPlicaListManagement12.SPMetadataUpdateDetails spmetadataUpdateDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                spmetadataUpdateDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
                // Marks the request as a folder and, like the list item request, suppresses the
                // version.
                spmetadataUpdateDetails.IsFolder = true;
                spmetadataUpdateDetails.SuppressVersion = true;
                spmetadataUpdateDetails.AllowUnsafeUpdates = this.migrationSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
                // Folders follow the folder approval option rather than the file one.
                if (this.destinationVersion.SupportsContentApproval() && this.migrationSettings.Metadata.FolderContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                    spmetadataUpdateDetails.ApprovalStatusType = this.approvalStatus;
                    spmetadataUpdateDetails.Comment = this.approvalComment;
                }
                // The discussion setting is part of this outer test, so UpdateSystemDates is set
                // even when the discussion date is the only date requested.
                if (this.migrationSettings.Metadata.ImportFolderCreatedDate || this.migrationSettings.Metadata.ImportFolderModifiedDate || this.migrationSettings.Metadata.ImportDiscussionBoardLastUpdatedDate)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                    if (this.migrationSettings.Metadata.ImportFolderCreatedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateCreated;
                        // Folder dates come from the folder fields, with the same rule that an
                        // unset UTC value falls back to the local value tagged Local.
                        if (this.folderCreatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.Created = this.folderCreatedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.Created = this.folderCreatedDateUtc;
                        }
                    }
                    if (this.migrationSettings.Metadata.ImportFolderModifiedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateLastModified;
                        if (this.folderLastModifiedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.Modified = this.folderLastModifiedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.Modified = this.folderLastModifiedDateUtc;
                        }
                    }
                    if (this.migrationSettings.Metadata.ImportDiscussionBoardLastUpdatedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.DiscussionLastUpdated;
                        if (this.discussionLastUpdatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.DiscussionLastUpdatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.DiscussionLastUpdated = this.discussionLastUpdatedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.DiscussionLastUpdatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.DiscussionLastUpdated = this.discussionLastUpdatedDateUtc;
                        }
                    }
                }
                // Uses the folder users and the folder created-by and modified-by settings, with
                // the same three-way choice of flags as the list item builder.
                if (this.folderCreatedBy != Constants.SystemAccount || this.folderModifiedBy != Constants.SystemAccount)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                    if (this.migrationSettings.Metadata.ImportFolderCreatedBy && this.migrationSettings.Metadata.ImportFolderModifiedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy | XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (this.migrationSettings.Metadata.ImportFolderCreatedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    spmetadataUpdateDetails.CreatedBy = this.folderCreatedBy;
                    spmetadataUpdateDetails.ModifiedBy = this.folderModifiedBy;
                }
                // There is no try block, so exceptions from the service call reach the caller, and
                // the result is true whenever it returns.
                if (spmetadataUpdateDetails.UpdateType != XPlicaListManagement12.SPMetadataUpdateType.UpdateNone)
                {
                    this.metadataUpdateDetails.UpdateSystemMetadataForListItem(e, spmetadataUpdateDetails);
                }
            }
            return flag;
        }

        /// <summary>
        /// Updates the created by and modified by users of the file.
        /// </summary>
        /// <param name="e">The e.</param>
        /// <returns></returns>
        private bool UpdateSystemUsers(FileExportItem e)
        {
            // Never reassigned; any failure surfaces only as an exception from the service call.
            bool flag = true;
            if (this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
            {
                // Nothing is sent when both users are the system account.
                if (this.fileCreatedBy != Constants.SystemAccount || this.fileModifiedBy != Constants.SystemAccount)
                {
                    XPlicaListManagement12.SPMetadataUpdateDetails spmetadataUpdateDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                    // Set directly to UpdateSystemUsers, so this request carries only users and no
                    // dates or approval status.
                    spmetadataUpdateDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                    // Same choice as in the builders: both settings give both flags, only
                    // created-by gives created-by, anything else gives last-modified-by.
                    if (this.migrationSettings.Metadata.ImportFileCreatedBy && this.migrationSettings.Metadata.ImportFileModifiedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy | XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (this.migrationSettings.Metadata.ImportFileCreatedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    spmetadataUpdateDetails.CreatedBy = this.fileCreatedBy;
                    spmetadataUpdateDetails.ModifiedBy = this.fileModifiedBy;
                    // Sent through UpdateSystemMetadata with the item's client URL.
                    this.metadataUpdateDetails.UpdateSystemMetadata(e.GetItemClientUrl(), spmetadataUpdateDetails);
                }
            }
            return flag;
        }

        /// <summary>
        /// Updates the created by and modified by users of the list item.
        /// </summary>
        /// <param name="e">The e.</param>
        /// <returns></returns>
        private bool UpdateSystemUsers(ListItemExportItem e)
        {
            bool flag = true;
            if (this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
            {
                // Reads the file user fields and the file settings, exactly as the file overload
                // does; only the item type passed in differs.
                if (this.fileCreatedBy != Constants.SystemAccount || this.fileModifiedBy != Constants.SystemAccount)
                {
                    XPlicaListManagement12.SPMetadataUpdateDetails spmetadataUpdateDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                    spmetadataUpdateDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                    if (this.migrationSettings.Metadata.ImportFileCreatedBy && this.migrationSettings.Metadata.ImportFileModifiedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy | XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (this.migrationSettings.Metadata.ImportFileCreatedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    spmetadataUpdateDetails.CreatedBy = this.fileCreatedBy;
                    spmetadataUpdateDetails.ModifiedBy = this.fileModifiedBy;
                    // Sent by client URL through UpdateSystemMetadata, not through
                    // UpdateSystemMetadataForListItem.
                    this.metadataUpdateDetails.UpdateSystemMetadata(e.GetItemClientUrl(), spmetadataUpdateDetails);
                }
            }
            return flag;
        }

        /// <summary>
        /// Sets the simple metadata properties for folder.
        /// </summary>
        /// <param name="e">The e.</param>
        /// <returns>A flag indicating if the operation has been successful.</returns>
        private bool SetSimpleMetadataPropertiesForFolder(FolderExportItem e)
        {
            // Builds the same request as the folder overload of
            // SetSimpleMetadataPropertiesForListItem, but sends it by client URL through
            // UpdateSystemMetadataForFolder; the result is true whenever it returns.
            bool flag = true;
            if (this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
            {
                XPlicaListManagement12.SPMetadataUpdateDetails spmetadataUpdateDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                spmetadataUpdateDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
                spmetadataUpdateDetails.IsFolder = true;
                spmetadataUpdateDetails.SuppressVersion = true;
                spmetadataUpdateDetails.AllowUnsafeUpdates = this.migrationSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
                if (this.destinationVersion.SupportsContentApproval() && this.migrationSettings.Metadata.FolderContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                    spmetadataUpdateDetails.ApprovalStatusType = this.approvalStatus;
                    spmetadataUpdateDetails.Comment = this.approvalComment;
                }
                // Including the discussion setting here sets UpdateSystemDates even when the
                // discussion date is the only date requested.
                if (this.migrationSettings.Metadata.ImportFolderCreatedDate || this.migrationSettings.Metadata.ImportFolderModifiedDate || this.migrationSettings.Metadata.ImportDiscussionBoardLastUpdatedDate)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;
                    if (this.migrationSettings.Metadata.ImportFolderCreatedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateCreated;
                        // An unset UTC folder created date, equal to DateTime.MinValue, sends the
                        // local folder date tagged Local.
                        if (this.folderCreatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.Created = this.folderCreatedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.Created = this.folderCreatedDateUtc;
                        }
                    }
                    if (this.migrationSettings.Metadata.ImportFolderModifiedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateLastModified;
                        if (this.folderLastModifiedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.Modified = this.folderLastModifiedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.Modified = this.folderLastModifiedDateUtc;
                        }
                    }
                    if (this.migrationSettings.Metadata.ImportDiscussionBoardLastUpdatedDate)
                    {
                        spmetadataUpdateDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.DiscussionLastUpdated;
                        if (this.discussionLastUpdatedDateUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spmetadataUpdateDetails.DiscussionLastUpdatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                            spmetadataUpdateDetails.DiscussionLastUpdated = this.discussionLastUpdatedDate;
                        }
                        else
                        {
                            spmetadataUpdateDetails.DiscussionLastUpdatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                            spmetadataUpdateDetails.DiscussionLastUpdated = this.discussionLastUpdatedDateUtc;
                        }
                    }
                }
                // Added when either folder user is not the system account; both names go on the
                // request, and the flags decide which are applied.
                if (this.folderCreatedBy != Constants.SystemAccount || this.folderModifiedBy != Constants.SystemAccount)
                {
                    spmetadataUpdateDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;
                    if (this.migrationSettings.Metadata.ImportFolderCreatedBy && this.migrationSettings.Metadata.ImportFolderModifiedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy | XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (this.migrationSettings.Metadata.ImportFolderCreatedBy)
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        spmetadataUpdateDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    spmetadataUpdateDetails.CreatedBy = this.folderCreatedBy;
                    spmetadataUpdateDetails.ModifiedBy = this.folderModifiedBy;
                }
                if (spmetadataUpdateDetails.UpdateType != XPlicaListManagement12.SPMetadataUpdateType.UpdateNone)
                {
                    // Skipped when no flag was added, for example when nothing is requested and
                    // both folder users are the system account.
                    this.metadataUpdateDetails.UpdateSystemMetadataForFolder(e.GetItemClientUrl(), spmetadataUpdateDetails);
                }
            }
            return flag;
        }

        /// <summary>
        /// Updates the approval status of the folder.
        /// </summary>
        /// <param name="e">The folder item.</param>
        /// <returns>A flag indicating if the operation has been successful.</returns>
        private bool UpdateFolderApprovalStatus(FolderExportItem e)
        {
            bool flag = true;
            // When the destination has no content approval or the folder option is None, nothing
            // happens and the result is true.
            if (this.destinationVersion.SupportsContentApproval() && this.migrationSettings.Metadata.FolderContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
            {
                if (this.metadataUpdateDetails != null && this.metadataUpdateDetails.CanUpdateSystemMetadata)
                {
                    // Sends only the moderation status and comment, with no dates or users.
                    this.metadataUpdateDetails.UpdateFolderModerationStatus(e.GetItemClientUrl(), this.approvalStatus, this.approvalComment);
                }
                else
                {
                    // The approval was requested but the service is missing or cannot update, so
                    // the method returns false and a note is appended to the shared process log.
                    flag = false;
                    this.taskProcessLog = this.AppendMessage(this.taskProcessLog, Resources.FolderApprovalStatusNotUpdated);
                }
            }
            return flag;
        }

        /// <summary>
        /// Gets the message listing the dates that cannot be kept.
        /// </summary>
        /// <param name="isFile">if set to <c>true</c> the message is for a file, otherwise for a folder.</param>
        /// <returns>The message, or an empty string.</returns>
        private string GetUnsupportedDateMetadataMessage(bool isFile)
        {
            // Stays empty when no date was requested or when the service can update system
            // metadata.
            string message = "";
            if (isFile)
            {
                // A message is built only when a date was requested and the service is missing or
                // cannot update; the discussion date is not part of this message.
                if ((this.migrationSettings.Metadata.ImportFileCreatedDate || this.migrationSettings.Metadata.ImportFileModifiedDate) && (this.metadataUpdateDetails == null || !this.metadataUpdateDetails.CanUpdateSystemMetadata))
                {
                    if (this.migrationSettings.Metadata.ImportFileCreatedDate)
                    {
                        message = Resources.CreatedDateNotUpdated;
                    }
                    if (this.migrationSettings.Metadata.ImportFileModifiedDate)
                    {
                        // The "And" variant joins the second date to the first: both settings give
                        // CreatedDateNotUpdated, then AndModifiedDateNotUpdated, then the suffix,
                        // while only the modified date gives ModifiedDateNotUpdated and the
                        // suffix.
                        message += message == "" ? Resources.ModifiedDateNotUpdated : Resources.AndModifiedDateNotUpdated;
                    }
                    // Appended once to any message that was started.
                    message += Resources.MetadataNotUpdatedSuffix;
                }
            }
            else if (this.migrationSettings.Metadata.ImportFolderCreatedDate || this.migrationSettings.Metadata.ImportFolderModifiedDate)
            {
                // Folder branch: same build with the folder date settings.
                if (this.metadataUpdateDetails == null || !this.metadataUpdateDetails.CanUpdateSystemMetadata)
                {
                    if (this.migrationSettings.Metadata.ImportFolderCreatedDate)
                    {
                        message = Resources.CreatedDateNotUpdated;
                    }
                    if (this.migrationSettings.Metadata.ImportFolderModifiedDate)
                    {
                        message += message == "" ? Resources.ModifiedDateNotUpdated : Resources.AndModifiedDateNotUpdated;
                    }
                    message += Resources.MetadataNotUpdatedSuffix;
                }
            }
            return message;
        }

        /// <summary>
        /// Gets the message listing the users that cannot be kept.
        /// </summary>
        /// <param name="isFile">if set to <c>true</c> the message is for a file, otherwise for a folder.</param>
        /// <returns>The message, or an empty string.</returns>
        private string GetUnsupportedUserMetadataMessage(bool isFile)
        {
            // Stays empty when no user was requested or when the service can update system
            // metadata.
            string message = "";
            if (isFile)
            {
                if ((this.migrationSettings.Metadata.ImportFileCreatedBy || this.migrationSettings.Metadata.ImportFileModifiedBy) && (this.metadataUpdateDetails == null || !this.metadataUpdateDetails.CanUpdateSystemMetadata))
                {
                    if (this.migrationSettings.Metadata.ImportFileCreatedBy)
                    {
                        message = Resources.CreatedByNotUpdated;
                    }
                    if (this.migrationSettings.Metadata.ImportFileModifiedBy)
                    {
                        // Joins the two user parts the same way: both settings give
                        // CreatedByNotUpdated and AndModifiedByNotUpdated before the suffix.
                        message += message == "" ? Resources.ModifiedByNotUpdated : Resources.AndModifiedByNotUpdated;
                    }
                    message += Resources.MetadataNotUpdatedSuffix;
                }
            }
            else if (this.migrationSettings.Metadata.ImportFolderCreatedBy || this.migrationSettings.Metadata.ImportFolderModifiedBy)
            {
                // Folder branch: the folder user settings decide which parts are added.
                if (this.metadataUpdateDetails == null || !this.metadataUpdateDetails.CanUpdateSystemMetadata)
                {
                    if (this.migrationSettings.Metadata.ImportFolderCreatedBy)
                    {
                        message = Resources.CreatedByNotUpdated;
                    }
                    if (this.migrationSettings.Metadata.ImportFolderModifiedBy)
                    {
                        message += message == "" ? Resources.ModifiedByNotUpdated : Resources.AndModifiedByNotUpdated;
                    }
                    message += Resources.MetadataNotUpdatedSuffix;
                }
            }
            return message;
        }

        /// <summary>
        /// Gets the message telling that the approval status cannot be kept.
        /// </summary>
        /// <param name="isFile">if set to <c>true</c> the message is for a file, otherwise for a folder.</param>
        /// <returns>The message, or an empty string.</returns>
        private string GetUnsupportedApprovalStatusMessage(bool isFile)
        {
            string message = "";
            if (isFile)
            {
                // Unlike the date and user messages, this one is also produced when the
                // destination does not support content approval, even if the service could update.
                if (this.migrationSettings.Metadata.FileContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None && (!this.destinationVersion.SupportsContentApproval() || this.metadataUpdateDetails == null || !this.metadataUpdateDetails.CanUpdateSystemMetadata))
                {
                    message = Resources.ApprovalStatusNotUpdated;
                }
            }
            else if (this.migrationSettings.Metadata.FolderContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
            {
                // Folder branch: same three conditions, with the folder approval option.
                if (!this.destinationVersion.SupportsContentApproval() || this.metadataUpdateDetails == null || !this.metadataUpdateDetails.CanUpdateSystemMetadata)
                {
                    message = Resources.ApprovalStatusNotUpdated;
                }
            }
            return message;
        }

        /// <summary>
        /// Resolves the duplication.
        /// </summary>
        /// <param name="scope">The name to check.</param>
        /// <param name="parentUrl">The location the name is checked in.</param>
        /// <returns>A name that does not clash.</returns>
        private string ResolveDuplication(string scope, string parentUrl)
        {
            // Counter passed to GetDownCounterTranslatedNameForFile; the unmodified name is
            // checked first.
            int num = 1;
            bool flag = false;
            try
            {
                // The candidate lives in the shared updatedDupFileName field, which also holds the
                // result after the call.
                this.updatedDupFileName = scope;
                // At most nine checks: the original name, then candidates built with counters 1 to
                // 8; a clash at check k assigns the candidate with counter k before the next
                // check.
                for (; num < 10; num++)
                {
                    flag = this.IsDuplicateName(this.updatedDupFileName, parentUrl);
                    if (!flag)
                    {
                        break;
                    }
                    // Candidates are always built from the original scope, so counters replace
                    // each other rather than stacking.
                    this.updatedDupFileName = this.GetDownCounterTranslatedNameForFile(scope, num);
                }
                // Still clashing after the loop: num is 10 here, and the candidate with counter 10
                // is returned without being checked.
                if (flag)
                {
                    this.updatedDupFileName = this.GetDownCounterTranslatedNameForFile(scope, num);
                }
            }
            catch (Exception ex)
            {
                // On an exception, the last candidate assigned before the failure is returned.
                LogService.GetLogger().WriteToLog(Resources.DuplicationValidatorCaption, Resources.DuplicationValidatorDescription, ex.Message);
            }
            return this.updatedDupFileName;
        }

        /// <summary>
        /// Resolves the duplication.
        /// </summary>
        /// <param name="exportItem">The export item.</param>
        /// <param name="scope">The scope.</param>
        /// <param name="resolveForFile">Set to <c>true</c> when the last checked name is a duplicate.</param>
        /// <returns>A name that does not clash.</returns>
        private string ResolveDuplication(ListItemExportItem exportItem, string scope, ref bool resolveForFile)
        {
            // Counter for candidate names, with the unmodified name checked first.
            int num = 1;
            try
            {
                this.updatedDupFileName = scope;
                // The full renaming loop runs for the Both attachment option or when
                // destinationLibraryType is 1; GetValueOrDefault makes a null type count as 0,
                // which does not match.
                if (this.migrationSettings.AttachmentSettings.AttachmentOption == Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.Both || this.destinationLibraryType.GetValueOrDefault() == 1)
                {
                    // Same counting as the other overload: up to nine checks, original name and
                    // then counters 1 to 8.
                    while (num < 10)
                    {
                        // The ref flag reports the result of the last check back to the caller.
                        resolveForFile = this.IsDuplicateListItemName(exportItem, this.updatedDupFileName);
                        if (!resolveForFile)
                        {
                            break;
                        }
                        this.updatedDupFileName = this.GetDownCounterTranslatedNameForFile(scope, num);
                        num++;
                    }
                    if (resolveForFile)
                    {
                        // After nine clashing checks, the candidate with counter 10 is returned
                        // without being checked.
                        this.updatedDupFileName = this.GetDownCounterTranslatedNameForFile(scope, num);
                    }
                }
                else if (this.migrationSettings.AttachmentSettings.AttachmentOption == Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateFromExternalReferenceFile || this.migrationSettings.AttachmentSettings.AttachmentOption == Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateFromSharePoint)
                {
                    // For these two options the name is only checked, not changed: scope is
                    // returned and resolveForFile tells the caller whether it clashes.
                    resolveForFile = this.IsDuplicateListItemName(exportItem, scope);
                }
            }
            catch (Exception ex)
            {
                // On an exception, resolveForFile keeps its last value and the last assigned
                // candidate is returned.
                LogService.GetLogger().WriteToLog(Resources.DuplicationValidatorCaption, Resources.ListItemDuplicationValidatorDescription, ex.Message);
            }
            // For any other attachment option, resolveForFile is left untouched and scope is
            // returned.
            return this.updatedDupFileName;
        }
        #endregion "Methods"
    }
}

/*
 * Copies source-system metadata (created and modified dates, author and editor, content-approval
 * status) onto items in the destination list, in three ways. UpdateSystemDataO365 writes file
 * metadata straight to SharePoint through a CSOM client context. UpdateSystemData(SPViewFolder)
 * does the same for folders: inside one server-side exception-handling scope it switches off
 * versioning, writes the fields, then restores the list's versioning and moderation settings.
 * UpdateSystemData(FileFolderMetadata, bool) only records the values in a metadata object and
 * makes no server call. All three read the same source-value fields and _columnMappingSettings, so
 * those fields must be filled for the current item before any of them is called; each method
 * catches and logs every exception instead of throwing it.
 */
using System;
using System.Globalization;
using Microsoft.SharePoint.Client;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.DocumentManagement2013;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.XPlica.Exporting.XPlicaDocumentManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement;

public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
{
    /// <summary>
    /// Runs only when the destination is a document library and at least one file option is set
    /// (import created/modified date, import created/modified by, an approval status other than NA)
    /// or a publish is needed. If only the publish flag or the approval status triggers it, the
    /// sole effect is that Author and Editor are set to the current user.
    /// </summary>
    private void UpdateSystemDataO365(SPViewFile file)
    {
        try
        {
            if (_destinationList.RetrieveDocumentLibraryInfo().isDocumentLibrary)
            {
                if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate || _columnMappingSettings.MetadataSettings.ImportFileModifiedDate || _columnMappingSettings.MetadataSettings.ImportFileCreatedBy || _columnMappingSettings.MetadataSettings.ImportFileModifiedBy || _columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.NA || _isFilePublishNeeded)
                {
                    using (var clientContext = _destinationRequestManager.GetClientContextObject(_destinationList.RetrieveDocumentLibraryInfo().spReport))
                    {
                        // The first round trip loads the web and its current user, so that
                        // CurrentUser.Id can serve as the fallback author and editor below;
                        // reading it before this ExecuteQuery would fail.
                        clientContext.Load(clientContext.Web);
                        clientContext.Load(clientContext.Web.CurrentUser);
                        clientContext.ExecuteQuery();
                        var relativeFileUrl = file.RelativeUrl;
                        var webRelativeUrl = clientContext.Web.ServerRelativeUrl;
                        // The file is resolved by its server-relative URL, and its list item and
                        // parent list are loaded in a second round trip before any field is
                        // written.
                        var item = clientContext.Web.GetFileByServerRelativeUrl(relativeFileUrl).ListItemAllFields;
                        var list = item.ParentList;
                        clientContext.Load(list);
                        clientContext.Load(item);
                        clientContext.ExecuteQuery();
                        if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate)
                        {
                            // A UTC source time wins. If it is DateTime.MinValue, the local time
                            // is used only when it is later than MinValue. If both are MinValue,
                            // Created is left as the server set it.
                            if (_fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                if (_fileTimeCreated.CompareTo(DateTime.MinValue) > 0)
                                {
                                    item[SPConstants.Created] = _fileTimeCreated;
                                }
                            }
                            else
                            {
                                item[SPConstants.Created] = _fileTimeCreatedUtc;
                            }
                        }

                        if (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                        {
                            // Same choice as for Created: UTC first, then the local value if it is
                            // set, otherwise Modified is left untouched.
                            if (_fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                if (_fileTimeLastModified.CompareTo(DateTime.MinValue) > 0)
                                {
                                    item[SPConstants.Modified] = _fileTimeLastModified;
                                }
                            }
                            else
                            {
                                item[SPConstants.Modified] = _fileTimeLastModifiedUtc;
                            }
                        }

                        // The empty-mapping marker and the user-not-found marker both mean there
                        // is no usable source user, so the current user is written. When the
                        // option is off, the current user is written too, so Author is assigned on
                        // every run of this method.
                        if (_columnMappingSettings.MetadataSettings.ImportFileCreatedBy)
                        {
                            if (_fileCreatedById == ReportConstants.GetMappingValueForEmpty() || _fileCreatedById == ReportConstants.UserFieldNotFoundErrorMessage())
                            {
                                item[SPConstants.Author] = clientContext.Web.CurrentUser.Id;
                            }
                            else
                            {
                                item[SPConstants.Author] = _fileCreatedById;
                            }
                        }
                        else
                        {
                            item[SPConstants.Author] = clientContext.Web.CurrentUser.Id;
                        }

                        // Editor follows the same rule as Author: a real source id is used if
                        // there is one, otherwise the connected user.
                        if (_columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
                        {
                            if (_fileModifiedById == ReportConstants.GetMappingValueForEmpty() || _fileModifiedById == ReportConstants.UserFieldNotFoundErrorMessage())
                            {
                                item[SPConstants.Editor] = clientContext.Web.CurrentUser.Id;
                            }
                            else
                            {
                                item[SPConstants.Editor] = _fileModifiedById;
                            }
                        }
                        else
                        {
                            item[SPConstants.Editor] = clientContext.Web.CurrentUser.Id;
                        }

                        // SystemUpdate queues the field changes without creating a new item
                        // version. Nothing reaches the server until the ExecuteQuery that follows.
                        item.SystemUpdate();
                        clientContext.ExecuteQuery();
                    }
                }
            }
        }
        catch (Exception ex)
        {
            // Only the exception message is logged and the exception is not rethrown, so the
            // export carries on with the next item.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.UpdateSystemDataO365Method, ReportConstants.ExceptionMessage, ex.Message);
        }
    }

    /// <summary>
    /// Folder version of the CSOM update. It is gated by the folder options only; the file publish
    /// flag plays no part here.
    /// </summary>
    private void UpdateSystemData(SPViewFolder folder)
    {
        try
        {
            if (_destinationList.RetrieveDocumentLibraryInfo().isDocumentLibrary)
            {
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate || _columnMappingSettings.MetadataSettings.ImportFolderModifiedDate || _columnMappingSettings.MetadataSettings.ImportFolderCreatedBy || _columnMappingSettings.MetadataSettings.ImportFolderModifiedBy || _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.NA)
                {
                    using (var clientContext = _destinationRequestManager.GetClientContextObject(_destinationList.RetrieveDocumentLibraryInfo().spReport))
                    {
                        clientContext.Load(clientContext.Web);
                        clientContext.Load(clientContext.Web.CurrentUser);
                        clientContext.ExecuteQuery();

                        string relativeFolderUrl = folder.RelativeUrl;
                        var webRelativeUrl = clientContext.Web.ServerRelativeUrl;
                        var item = clientContext.Web.GetFolderByServerRelativeUrl(relativeFolderUrl).ListItemAllFields;
                        var list = item.ParentList;
                        clientContext.Load(list);
                        clientContext.Load(item);
                        clientContext.ExecuteQuery();
                        // The settings of the in-memory destination list are compared with those
                        // just loaded from the server. Work goes ahead only if they match.
                        // destinationListSettings is also the snapshot that the finally block uses
                        // to restore the list.
                        var sourceListSettings = new SPListSettings(_destinationList);
                        var destinationListSettings = new SPListSettings(list);
                        if (sourceListSettings.Compare(destinationListSettings))
                        {
                            // Set when the moderation fields have already been handled inside the
                            // scope, so the separate approval step after the scope does not write
                            // them again.
                            var versioningSettingUpdated = false;
                            if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate || _columnMappingSettings.MetadataSettings.ImportFolderModifiedDate || _columnMappingSettings.MetadataSettings.ImportFolderCreatedBy || _columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                            {
                                // The ExceptionHandlingScope queues the try, catch and finally
                                // operations as one batch that the server runs at the ExecuteQuery
                                // after the scope. The finally part runs on the server even when
                                // something in the try part fails, so the list settings are put
                                // back either way.
                                ExceptionHandlingScope scope = new ExceptionHandlingScope(clientContext);
                                using (scope.StartScope())
                                {
                                    using (scope.StartTry())
                                    {
                                        // For an approved item in a moderated folder, the status
                                        // and comment are written and saved first. Otherwise, if
                                        // the folder is not moderated but the list reports
                                        // approval enabled, moderation is switched on for the
                                        // list.
                                        if (_destinationList.HasModerationAndIsFolder() && _contentApprovalStatus == SPContentApprovalStatusType.Approved)
                                        {
                                            item[SPConstants.ModerationStatus] = (int)_contentApprovalStatus;
                                            item[SPConstants.ModerationComments] = _contentApprovalStatusComment;
                                            item.Update();
                                            versioningSettingUpdated = true;
                                        }
                                        else if (!_destinationList.HasModerationAndIsFolder() && _destinationList.RetrieveContentApprovalStatus())
                                        {
                                            list.EnableModeration = true;
                                            list.Update();
                                        }

                                        // Versioning is turned off so that writing dates and users
                                        // does not add versions. The finally block restores the
                                        // original value from the snapshot.
                                        list.EnableVersioning = false;
                                        list.Update();

                                        if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate)
                                        {
                                            // Unlike the file path, when the UTC value is MinValue
                                            // the local value is written without checking whether
                                            // it is itself MinValue.
                                            if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                item[SPConstants.Created] = _folderTimeCreated;
                                            }
                                            else
                                            {
                                                item[SPConstants.Created] = _folderTimeCreatedUtc;
                                            }
                                        }

                                        if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedDate)
                                        {
                                            if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                item[SPConstants.Modified] = _folderTimeLastModified;
                                            }
                                            else
                                            {
                                                item[SPConstants.Modified] = _folderTimeLastModifiedUtc;
                                            }
                                        }

                                        // Author is set to the mapped id only when it is neither
                                        // the empty marker nor the not-found marker; in every
                                        // other case it falls back to the current user.
                                        if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy)
                                        {
                                            if (_folderCreatedById == ReportConstants.GetMappingValueForEmpty() || _folderCreatedById == ReportConstants.UserFieldNotFoundErrorMessage())
                                            {
                                                item[SPConstants.Author] = clientContext.Web.CurrentUser.Id;
                                            }
                                            else
                                            {
                                                item[SPConstants.Author] = _folderCreatedById;
                                            }
                                        }
                                        else
                                        {
                                            item[SPConstants.Author] = clientContext.Web.CurrentUser.Id;
                                        }

                                        // Editor uses the same fallback as Author.
                                        if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                                        {
                                            if (_folderModifiedById == ReportConstants.GetMappingValueForEmpty() || _folderModifiedById == ReportConstants.UserFieldNotFoundErrorMessage())
                                            {
                                                item[SPConstants.Editor] = clientContext.Web.CurrentUser.Id;
                                            }
                                            else
                                            {
                                                item[SPConstants.Editor] = _folderModifiedById;
                                            }
                                        }
                                        else
                                        {
                                            item[SPConstants.Editor] = clientContext.Web.CurrentUser.Id;
                                        }

                                        // For moderated folders, Approved turns moderation off and
                                        // writes the approval fields again. Pending writes nothing
                                        // but is still marked as handled, so the step after the
                                        // scope skips it.
                                        if (_destinationList.HasModerationAndIsFolder())
                                        {
                                            if (_contentApprovalStatus == SPContentApprovalStatusType.Approved)
                                            {
                                                list.EnableModeration = false;
                                                list.Update();
                                                item[SPConstants.ModerationStatus] = (int)_contentApprovalStatus;
                                                item[SPConstants.ModerationComments] = _contentApprovalStatusComment;
                                                versioningSettingUpdated = true;
                                            }
                                            else if (_contentApprovalStatus == SPContentApprovalStatusType.Pending)
                                            {
                                                versioningSettingUpdated = true;
                                            }
                                        }

                                        // One item Update carries every field assigned above.
                                        item.Update();
                                    }

                                    // This catch block is empty, so a failure inside the try part
                                    // is handled on the server, while the finally part still runs.
                                    using (scope.StartCatch())
                                    {
                                    }

                                    using (scope.StartFinally())
                                    {
                                        // Versioning, minor versions and moderation are restored
                                        // from the snapshot taken before any change, not from
                                        // _destinationList.
                                        list.EnableVersioning = destinationListSettings.VersioningEnabled;
                                        list.EnableMinorVersions = destinationListSettings.MinorVersioningEnabled;
                                        list.EnableModeration = destinationListSettings.ModerationEnabled;
                                        list.Update();
                                    }
                                }

                                // This ExecuteQuery sends the whole scoped batch to the server in
                                // one request.
                                clientContext.Load(item);
                                clientContext.ExecuteQuery();
                            }

                            // Moderation is written in its own round trip only when it has not
                            // been handled in the scope and the folder approval option is not NA.
                            // Example: a moderated folder with status Rejected and no date or user
                            // options goes straight here.
                            if (_destinationList.HasModerationAndIsFolder() && !versioningSettingUpdated && _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.NA)
                            {
                                item[SPConstants.ModerationStatus] = (int)_contentApprovalStatus;
                                item[SPConstants.ModerationComments] = _contentApprovalStatusComment;
                                item.Update();
                                clientContext.ExecuteQuery();
                            }

                            // The list settings are snapshotted again and compared with the
                            // source. A mismatch, such as versioning left off, is only logged as a
                            // library-settings error.
                            var destinationListSettingsAfterUpdate = new SPListSettings(list);
                            if (!sourceListSettings.Compare(destinationListSettingsAfterUpdate))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleGlobalTaskRunner, ReportConstants.UpdateSystemDataLibrarySettingsMethod, ReportConstants.LibarySettingErrorMessageDescription, ReportConstants.LibarySettingErrorMessage);
                            }
                        }
                    }
                }

            }
        }
        catch (Exception ex)
        {
            // As in the file method, the error is logged by message and swallowed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.UpdateSystemDataFolderMethod, ReportConstants.ExceptionMessage, ex.Message);
        }
    }

    /// <summary>
    /// Records the same metadata into a FileFolderMetadata object with no server call; isfolderItem
    /// chooses between the file fields and the folder fields. Unlike the CSOM methods, a missing
    /// source user leaves Author and Editor as they are, with no fallback to the current user.
    /// </summary>
    private void UpdateSystemData(FileFolderMetadata item, bool isfolderItem)
    {
        try
        {
            // The field handles are fetched first; only the discussion field is later checked for
            // null before use.
            var createdDate = item.GetField(SPConstants.Created);
            var lastModified = item.GetField(SPConstants.Modified);
            var discussionLastModified = item.GetField(SPConstants.DiscussionLastUpdated);
            item.EscapeQuote(DateTimeKind.Utc);
            // An unknown UI culture name makes the CultureInfo constructor throw. The outer catch
            // logs it, and no metadata is set.
            var info = new CultureInfo(item.GetUiCulture());
            if (!isfolderItem)
            {
                if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate)
                {
                    // UTC wins and the field is flagged Utc; otherwise a local value is flagged
                    // Unspecified. If both are MinValue the field is left alone. Values are stored
                    // as DateTime.ToString() text in the current thread culture.
                    if (_fileTimeCreatedUtc != DateTime.MinValue)
                    {
                        item.SetDateTimeKind(createdDate.Name, DateTimeKind.Utc);
                        item.SetMetaInfo(createdDate, _fileTimeCreatedUtc.ToString());
                    }
                    else if (_fileTimeCreated != DateTime.MinValue)
                    {
                        item.SetDateTimeKind(createdDate.Name, DateTimeKind.Unspecified);
                        item.SetMetaInfo(createdDate, _fileTimeCreated.ToString());
                    }
                }

                if (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                {
                    if (_fileTimeLastModifiedUtc != DateTime.MinValue)
                    {
                        // Each chosen modified time is logged before it is stored; only the file
                        // branch does this.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.FileModifiedUtcLogCaption, _fileTimeLastModifiedUtc.ToString());
                        item.SetDateTimeKind(lastModified.Name, DateTimeKind.Utc);
                        item.SetMetaInfo(lastModified, _fileTimeLastModifiedUtc.ToString());
                    }
                    else if (_fileTimeLastModified != DateTime.MinValue)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.FileModifiedLogCaption, _fileTimeLastModified.ToString());
                        item.SetDateTimeKind(lastModified.Name, DateTimeKind.Unspecified);
                        item.SetMetaInfo(lastModified, _fileTimeLastModified.ToString());
                    }
                }

                // The author id is stored only when it is a real mapped value. The empty marker
                // and the not-found marker both leave Author unchanged.
                if (_columnMappingSettings.MetadataSettings.ImportFileCreatedBy)
                {
                    if ((_fileCreatedById != ReportConstants.GetMappingValueForEmpty()) && (_fileCreatedById != ReportConstants.UserFieldNotFoundErrorMessage()))
                    {
                        item.SetMetaInfo(SPConstants.Author, _fileCreatedById);
                    }
                }

                if (_columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
                {
                    if ((_fileModifiedById != ReportConstants.GetMappingValueForEmpty()) && (_fileModifiedById != ReportConstants.UserFieldNotFoundErrorMessage()))
                    {
                        item.SetMetaInfo(SPConstants.Editor, _fileModifiedById);
                    }
                }

                // Approval is recorded only if its option is not NA and the item reports a
                // moderated folder. The status is stored as the enum member's name via ToString,
                // not as its number.
                if (_columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.NA && item.HasModerationAndIsFolder())
                {
                    item.SetMetaInfo(SPConstants.ModerationStatus, _contentApprovalStatus.ToString());
                    item.SetMetaInfo(SPConstants.ModerationComments, _contentApprovalStatusComment);
                }
            }
            else
            {
                // The folder branch mirrors the file branch, using the folder source fields, and
                // also handles the discussion last-updated date.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate)
                {
                    if (_folderTimeCreatedUtc != DateTime.MinValue)
                    {
                        item.SetDateTimeKind(createdDate.Name, DateTimeKind.Utc);
                        item.SetMetaInfo(createdDate, _folderTimeCreatedUtc.ToString());
                    }
                    else if (_folderTimeCreated != DateTime.MinValue)
                    {
                        item.SetDateTimeKind(createdDate.Name, DateTimeKind.Unspecified);
                        item.SetMetaInfo(createdDate, _folderTimeCreated.ToString());
                    }
                }

                if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedDate)
                {
                    if (_folderTimeLastModifiedUtc != DateTime.MinValue)
                    {
                        item.SetDateTimeKind(lastModified.Name, DateTimeKind.Utc);
                        item.SetMetaInfo(lastModified, _folderTimeLastModifiedUtc.ToString());
                    }
                    else if (_folderTimeLastModified != DateTime.MinValue)
                    {
                        item.SetDateTimeKind(lastModified.Name, DateTimeKind.Unspecified);
                        item.SetMetaInfo(lastModified, _folderTimeLastModified.ToString());
                    }
                }

                // The discussion date is set only when the item has that field (the handle is not
                // null), with the same UTC-first rule.
                if (_columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    if (discussionLastModified != null)
                    {
                        if (_discussionLastUpdatedUtc != DateTime.MinValue)
                        {
                            item.SetDateTimeKind(discussionLastModified.Name, DateTimeKind.Utc);
                            item.SetMetaInfo(discussionLastModified, _discussionLastUpdatedUtc.ToString());
                        }
                        else if (_discussionLastUpdatedTime != DateTime.MinValue)
                        {
                            item.SetDateTimeKind(discussionLastModified.Name, DateTimeKind.Unspecified);
                            item.SetMetaInfo(discussionLastModified, _discussionLastUpdatedTime.ToString());
                        }
                    }
                }

                // Folder author and editor follow the file rule: they are set only when a real
                // mapped id exists.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy)
                {
                    if ((_folderCreatedById != ReportConstants.GetMappingValueForEmpty()) && (_folderCreatedById != ReportConstants.UserFieldNotFoundErrorMessage()))
                    {
                        item.SetMetaInfo(SPConstants.Author, _folderCreatedById);
                    }
                }

                if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                {
                    if ((_folderModifiedById != ReportConstants.GetMappingValueForEmpty()) && (_folderModifiedById != ReportConstants.UserFieldNotFoundErrorMessage()))
                    {
                        item.SetMetaInfo(SPConstants.Editor, _folderModifiedById);
                    }
                }

                // Folder approval is recorded under the same two conditions as file approval, with
                // the folder option in place of the file option.
                if (_columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.NA && item.HasModerationAndIsFolder())
                {
                    item.SetMetaInfo(SPConstants.ModerationStatus, _contentApprovalStatus.ToString());
                    item.SetMetaInfo(SPConstants.ModerationComments, _contentApprovalStatusComment);
                }
            }
        }
        catch (Exception ex)
        {
            // A failure anywhere, such as a missing Created or Modified field, is logged with this
            // method's caption. Values set before the failure stay on the item.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.UpdateSystemDataMetadataMethod, ReportConstants.ExceptionMessage, ex.Message);
        }
    }
}

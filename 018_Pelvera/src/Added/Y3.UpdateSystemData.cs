// TaskRunnerCore.UpdateSystemData for a folder (.40 calls it with the destination SPFolder) and for an item's metadata
// ((item, isFolderItem): .39 calls it with the destination SPListItem before the item's own update). Missing from the
// main version: both stand only in TaskRunnerCore.41 (another version, out of the build: UpdateSystemData(SPViewFolder)
// and UpdateSystemData(FileFolderMetadata, bool)). Their bodies are carried over from .41 onto the one model: the folder
// form through the destination site's client context as .40's file form (UpdateSystemData(XPlicaFileBase)) does; the
// item form writes the values into 032's SPListItem metadata (SetMetadataValue, SetDateTimeList) that its update sends.
// .41's FileFolderMetadata.EscapeQuote has no counterpart on the item and is left out; .41 looks the folder's item up with
// GetFileByServerRelativeUrl, a folder's is GetFolderByServerRelativeUrl.
#if MAIN_TASKRUNNERCORE
using System;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using XPlicaOption = Pelvera.XPlica.ContentApprovalStatusOptions;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private void UpdateSystemData(SPFolder folder)
        {
            try
            {
                // Nothing to do unless at least one folder metadata option or an approval status is requested.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate || _columnMappingSettings.MetadataSettings.ImportFolderModifiedDate || _columnMappingSettings.MetadataSettings.ImportFolderCreatedBy || _columnMappingSettings.MetadataSettings.ImportFolderModifiedBy || _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != XPlicaOption.DoNotImport)
                {
                    using (ClientContext clientContext = _destinationRequestManager.GetCSOMClientContext(_destinationList.GetSite().GetSharepointUrl()))
                    {
                        clientContext.Load(clientContext.Web);
                        clientContext.Load(clientContext.Web.CurrentUser);
                        clientContext.ExecuteQuery();

                        ListItem item = clientContext.Web.GetFolderByServerRelativeUrl(folder.RelativeUrl).ListItemAllFields;
                        List list = item.ParentList;
                        clientContext.Load(list);
                        clientContext.Load(item);
                        clientContext.ExecuteQuery();
                        SPListSettings sourceListSettings = new SPListSettings(_destinationList);
                        SPListSettings destinationListSettings = new SPListSettings(list);
                        // Metadata is written only when the library's settings equal the cached destination list's.
                        if (sourceListSettings.Compare(destinationListSettings))
                        {
                            bool versioningSettingUpdated = false;
                            if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate || _columnMappingSettings.MetadataSettings.ImportFolderModifiedDate || _columnMappingSettings.MetadataSettings.ImportFolderCreatedBy || _columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                            {
                                ExceptionHandlingScope scope = new ExceptionHandlingScope(clientContext);
                                using (scope.StartScope())
                                {
                                    using (scope.StartTry())
                                    {
                                        if (_destinationList.HasApprovalFeature() && _contentApprovalStatus == SPContentApprovalStatusType.Approved)
                                        {
                                            item[SPConstants.ModerationStatus] = (int)_contentApprovalStatus;
                                            item[SPConstants.ModerationComments] = _contentApprovalStatusComment;
                                            item.Update();
                                            versioningSettingUpdated = true;
                                        }
                                        else if (!_destinationList.HasApprovalFeature() && _destinationList.IsContentApprovalEnabled())
                                        {
                                            list.EnableModeration = true;
                                            list.Update();
                                        }

                                        // Versioning is off for this batch only; the finally block restores it.
                                        list.EnableVersioning = false;
                                        list.Update();

                                        if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate)
                                        {
                                            item[SPConstants.Created] = _folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0 ? _folderTimeCreated : _folderTimeCreatedUtc;
                                        }
                                        if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedDate)
                                        {
                                            item[SPConstants.Modified] = _folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0 ? _folderTimeLastModified : _folderTimeLastModifiedUtc;
                                        }

                                        if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy && _folderCreatedById != ReportConstants.GetMappingValueForEmpty() && _folderCreatedById != ReportConstants.UserFieldNotFoundErrorMessage())
                                        {
                                            item[SPConstants.Author] = _folderCreatedById;
                                        }
                                        else
                                        {
                                            item[SPConstants.Author] = clientContext.Web.CurrentUser.Id;
                                        }
                                        if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedBy && _folderModifiedById != ReportConstants.GetMappingValueForEmpty() && _folderModifiedById != ReportConstants.UserFieldNotFoundErrorMessage())
                                        {
                                            item[SPConstants.Editor] = _folderModifiedById;
                                        }
                                        else
                                        {
                                            item[SPConstants.Editor] = clientContext.Web.CurrentUser.Id;
                                        }

                                        if (_destinationList.HasApprovalFeature())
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

                                        item.Update();
                                    }
                                    using (scope.StartCatch())
                                    {
                                    }
                                    using (scope.StartFinally())
                                    {
                                        list.EnableVersioning = destinationListSettings.VersioningEnabled;
                                        list.EnableMinorVersions = destinationListSettings.MinorVersioningEnabled;
                                        list.EnableModeration = destinationListSettings.ModerationEnabled;
                                        list.Update();
                                    }
                                }
                                clientContext.Load(item);
                                clientContext.ExecuteQuery();
                            }

                            if (_destinationList.HasApprovalFeature() && !versioningSettingUpdated && _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != XPlicaOption.DoNotImport)
                            {
                                item[SPConstants.ModerationStatus] = (int)_contentApprovalStatus;
                                item[SPConstants.ModerationComments] = _contentApprovalStatusComment;
                                item.Update();
                                clientContext.ExecuteQuery();
                            }

                            if (!sourceListSettings.Compare(new SPListSettings(list)))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleGlobalTaskRunner, ReportConstants.UpdateSystemDataLibrarySettingsMethod, ReportConstants.LibarySettingErrorMessageDescription, ReportConstants.LibarySettingErrorMessage);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.UpdateSystemDataFolderMethod, ReportConstants.ExceptionMessage, ex.Message);
            }
        }

        /// <summary>
        /// Sets the system dates, users and approval status into the item's metadata; nothing is sent here (the item's
        /// update sends them). With isfolderItem false the file values are used, otherwise the folder and discussion ones.
        /// </summary>
        private void UpdateSystemData(SPListItem item, bool isfolderItem)
        {
            try
            {
                bool hasModeration = item.ParentList != null && item.ParentList.EnableModeration;
                if (!isfolderItem)
                {
                    if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate)
                    {
                        SetSystemDate(item, SPConstants.Created, _fileTimeCreatedUtc, _fileTimeCreated);
                    }
                    if (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                    {
                        if (_fileTimeLastModifiedUtc != DateTime.MinValue)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.FileModifiedUtcLogCaption, _fileTimeLastModifiedUtc.ToString());
                        }
                        else if (_fileTimeLastModified != DateTime.MinValue)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.FileModifiedLogCaption, _fileTimeLastModified.ToString());
                        }
                        SetSystemDate(item, SPConstants.Modified, _fileTimeLastModifiedUtc, _fileTimeLastModified);
                    }
                    // A user is set only when a real user id was mapped.
                    if (_columnMappingSettings.MetadataSettings.ImportFileCreatedBy)
                    {
                        SetSystemUser(item, SPConstants.Author, _fileCreatedById);
                    }
                    if (_columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
                    {
                        SetSystemUser(item, SPConstants.Editor, _fileModifiedById);
                    }
                    // The status is stored as the status name.
                    if (_columnMappingSettings.MetadataSettings.FileContentApprovalStatus != XPlicaOption.DoNotImport && hasModeration)
                    {
                        item.SetMetadataValue(SPConstants.ModerationStatus, _contentApprovalStatus.ToString());
                        item.SetMetadataValue(SPConstants.ModerationComments, _contentApprovalStatusComment);
                    }
                }
                else
                {
                    if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate)
                    {
                        SetSystemDate(item, SPConstants.Created, _folderTimeCreatedUtc, _folderTimeCreated);
                    }
                    if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedDate)
                    {
                        SetSystemDate(item, SPConstants.Modified, _folderTimeLastModifiedUtc, _folderTimeLastModified);
                    }
                    // Only an item whose list carries the discussion field gets it.
                    if (_columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate && item.ParentList != null && item.ParentList.Fields[SPConstants.DiscussionLastUpdated] != null)
                    {
                        SetSystemDate(item, SPConstants.DiscussionLastUpdated, _discussionLastUpdatedUtc, _discussionLastUpdatedTime);
                    }
                    if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedBy)
                    {
                        SetSystemUser(item, SPConstants.Author, _folderCreatedById);
                    }
                    if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                    {
                        SetSystemUser(item, SPConstants.Editor, _folderModifiedById);
                    }
                    if (_columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != XPlicaOption.DoNotImport && hasModeration)
                    {
                        item.SetMetadataValue(SPConstants.ModerationStatus, _contentApprovalStatus.ToString());
                        item.SetMetadataValue(SPConstants.ModerationComments, _contentApprovalStatusComment);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ReportConstants.ModuleSharePoint, ReportConstants.UpdateSystemDataMetadataMethod, ReportConstants.ExceptionMessage, ex.Message);
            }
        }

        /// <summary>The UTC value wins and is marked Utc; the local one is the fallback, marked Unspecified; with both
        /// unset the column keeps its value.</summary>
        private static void SetSystemDate(SPListItem item, string column, DateTime utcValue, DateTime localValue)
        {
            if (utcValue != DateTime.MinValue)
            {
                item.SetDateTimeList(column, DateTimeKind.Utc);
                item.SetMetadataValue(column, utcValue.ToString());
            }
            else if (localValue != DateTime.MinValue)
            {
                item.SetDateTimeList(column, DateTimeKind.Unspecified);
                item.SetMetadataValue(column, localValue.ToString());
            }
        }

        private static void SetSystemUser(SPListItem item, string column, string userId)
        {
            if (userId != ReportConstants.GetMappingValueForEmpty() && userId != ReportConstants.UserFieldNotFoundErrorMessage())
            {
                item.SetMetadataValue(column, userId);
            }
        }
    }
}
#endif

/*
 * Applies migrated dates, authors and content approval status to files and folders already in a
 * destination SharePoint list, and picks free names for colliding files. When a ViewUpdater runs
 * as a remote server, ApplyFileMetadata and ApplyFolderMetadata pack the changes into one
 * SPMetadataUpdateDetails request. Otherwise folders go through UpdateFolderMetadata, which, like
 * UpdateFileMetadata, edits the list item over the client object model in one
 * ExceptionHandlingScope batch that changes list versioning and moderation and then restores them.
 * Every path reads instance state set elsewhere in the class: source and destination dates, user
 * names, approvalStatus, approvalAuthor and the column mapping settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.SharePoint.Client;
using Logging;
using Items;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using System.Linq.Expressions;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region 'Methods...'

        /// <summary>
        /// Sends only a system-user update for a file, and only through a remote-server
        /// ViewUpdater. Returns true when the request was handed to ModifySPMetadata and false when
        /// there is no remote ViewUpdater or neither user name is set; dates and approval for files
        /// are not handled here.
        /// </summary>
        private bool ApplyFileMetadata(DocumentFile spSourceMgFile)
        {
            bool flag = false;

            // A missing ViewUpdater, or one that is not a remote server, skips the whole method
            // and leaves the result false.
            if ((this.ViewUpdater != null) && (this.ViewUpdater.IsRemoteServer))
            {
                // defaultWebTitle supplies the created-by user and defaultListTitle the
                // modified-by user; the request is built if at least one of them differs from the
                // EmptyUser value.
                if ((this.defaultWebTitle != Strings.EmptyUser()) || (this.defaultListTitle != Strings.EmptyUser()))
                {
                    SPMetadataUpdateDetails spMetadataUpdateDetails = new SPMetadataUpdateDetails();

                    spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateSystemUsers;

                    // Both settings true gives both flags; CreatedBy alone gives UpdateCreatedBy;
                    // every other case, including both false, falls to UpdateLastModifiedBy, so
                    // some user field is always requested once this block runs.
                    if ((this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy) && (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy))
                    {
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy |
                                                                       SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy)
                    {
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }

                    // The SystemAccount value is not passed on as a user; it is replaced by the
                    // EmptyUser value, and the same mapping is applied to the modified-by user
                    // below.
                    if (this.defaultWebTitle == Strings.SystemAccount())
                    {
                        spMetadataUpdateDetails.CreatedBy = Strings.EmptyUser();
                    }
                    else
                    {
                        spMetadataUpdateDetails.CreatedBy = this.defaultWebTitle;
                    }

                    if (this.defaultListTitle == Strings.SystemAccount())
                    {
                        spMetadataUpdateDetails.ModifiedBy = Strings.EmptyUser();
                    }
                    else
                    {
                        spMetadataUpdateDetails.ModifiedBy = this.defaultListTitle;
                    }

                    // The target is addressed by the file's server-relative URL.
                    this.ViewUpdater.ModifySPMetadata(spSourceMgFile.GetServerRelativeUrl(), spMetadataUpdateDetails);

                    flag = true;
                }
            }

            return flag;
        }

        /// <summary>
        /// Sets a folder's dates, authors and approval status. With a remote-server ViewUpdater it
        /// builds one SPMetadataUpdateDetails request, or takes the client-object-model path when
        /// an approved item sits in a moderated list on SP2010 or older; with no remote ViewUpdater
        /// it calls UpdateFolderMetadata directly. The result is true on every path.
        /// </summary>
        private bool ApplyFolderMetadata(ExportItem spSourceMgFolder)
        {
            bool flag = true;

            if ((this.ViewUpdater != null) && (this.ViewUpdater.IsRemoteServer))
            {
                SPMetadataUpdateDetails spMetadataUpdateDetails = new SPMetadataUpdateDetails();

                // UpdateType starts at UpdateNone and each enabled section below ORs in its own
                // flag, so the request is sent only if at least one section adds something.
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                spMetadataUpdateDetails.IsFolder = true;
                spMetadataUpdateDetails.SuppressVersion = true;

                // The unsafe-updates switch is taken straight from the export configuration flag
                // named for SP2010 last-version suppression.
                spMetadataUpdateDetails.AllowUnsafeUpdates = this.ExportConfig.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Approval is requested only when the destination list is moderated and the folder
                // approval option is not LeaveAsIs; otherwise ApprovalStatusType keeps its
                // default, which the check further down relies on.
                if ((this.SiteSettings.IsModerationEnabled()) && (this.ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs))
                {
                    spMetadataUpdateDetails.UpdateType = spMetadataUpdateDetails.UpdateType | SPMetadataUpdateType.UpdateApprovalStatus;
                    spMetadataUpdateDetails.ApprovalStatusType = this.approvalStatus;
                    // The Comment field of the request carries approvalAuthor.
                    spMetadataUpdateDetails.Comment = this.approvalAuthor;
                }

                // Any of the three date options turns on UpdateSystemDates; each option then adds
                // its own SPSystemDateUpdateType flag and value.
                if ((this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate) ||
                    (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate) ||
                    (this.ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate))
                {
                    spMetadataUpdateDetails.UpdateType = spMetadataUpdateDetails.UpdateType | SPMetadataUpdateType.UpdateSystemDates;

                    if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType = spMetadataUpdateDetails.SystemDateUpdateType |
                                                                       SPSystemDateUpdateType.UpdateCreated;

                        // DateTime.MinValue marks a source date that was never read. Then the
                        // destination's own created date is sent with Local kind; a real source
                        // date is sent with Utc kind. Example: srcFolderCreatedDate unset gives
                        // Created = dstFolderCreatedDate, CreatedKind = Local.
                        if (this.srcFolderCreatedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Local;
                            spMetadataUpdateDetails.Created = this.dstFolderCreatedDate;
                        }
                        else
                        {
                            spMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                            spMetadataUpdateDetails.Created = this.srcFolderCreatedDate;
                        }
                    }

                    if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType = spMetadataUpdateDetails.SystemDateUpdateType |
                                                                       SPSystemDateUpdateType.UpdateLastModified;

                        // Same rule for the modified date: unset source falls back to
                        // dstLastModifiedDate as Local, otherwise srcLastModifiedDate as Utc.
                        if (this.srcLastModifiedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                            spMetadataUpdateDetails.Modified = this.dstLastModifiedDate;
                        }
                        else
                        {
                            spMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                            spMetadataUpdateDetails.Modified = this.srcLastModifiedDate;
                        }
                    }

                    if (this.ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType = spMetadataUpdateDetails.SystemDateUpdateType |
                                                                       SPSystemDateUpdateType.DiscussionLastUpdated;

                        // Same rule for the discussion board last-updated date, falling back to
                        // dstDiscussionLastUpdated.
                        if (this.srcDiscussionLastUpdatedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Local;
                            spMetadataUpdateDetails.DiscussionLastUpdated = this.dstDiscussionLastUpdated;
                        }
                        else
                        {
                            spMetadataUpdateDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
                            spMetadataUpdateDetails.DiscussionLastUpdated = this.srcDiscussionLastUpdatedDate;
                        }
                    }
                }

                // folderSrcSystemUser is written as created-by and folderDestSystemUser as
                // modified-by; unlike the file path, the SystemAccount value is passed through
                // unchanged.
                if ((this.folderSrcSystemUser != Strings.EmptyUser()) || (this.folderDestSystemUser != Strings.EmptyUser()))
                {
                    spMetadataUpdateDetails.UpdateType = spMetadataUpdateDetails.UpdateType | SPMetadataUpdateType.UpdateSystemUsers;

                    // Both options give both flags, CreatedBy alone gives UpdateCreatedBy, and any
                    // other combination gives UpdateLastModifiedBy.
                    if ((this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy) && (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy))
                    {
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy |
                                                                       SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy)
                    {
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }

                    spMetadataUpdateDetails.CreatedBy = this.folderSrcSystemUser;
                    spMetadataUpdateDetails.ModifiedBy = this.folderDestSystemUser;
                }

                // If no section added a flag, nothing is sent to the server for this folder.
                if (spMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    // Moderated list, approval status Approved and a destination of SP2010 or an
                    // older version family: the update goes through UpdateFolderMetadata instead
                    // of the remote request. The version family enum is compared as integers, so
                    // every family at or below SP2010 qualifies.
                    if (this.SiteSettings.IsModerationEnabled() && (int)spMetadataUpdateDetails.ApprovalStatusType == (int)SPContentApprovalStatusType.Approved && (int)this.SiteSettings.GetWeb().GetSPVersion().GetVersionFamily() <= (int)SPVersionFamily.SP2010)
                    {
                        // The request manager's current version-suppress setting is kept so it can
                        // be put back after the update.
                        bool oldVersionSuppress = this.SiteSettings.GetWeb().RequestManager.GetVersionSuppress();

                        if (oldVersionSuppress == false)
                        {
                            this.SiteSettings.GetWeb().RequestManager.SetVersionSuppress(true);
                        }

                        // UpdateFolderMetadata catches and logs its own exceptions, so the restore
                        // on the next step is reached even when that update fails.
                        this.UpdateFolderMetadata(spSourceMgFolder);

                        // Puts back whatever suppress value was there before, whether it had to be
                        // switched on or not.
                        this.SiteSettings.GetWeb().RequestManager.SetVersionSuppress(oldVersionSuppress);
                    }
                    else
                    {
                        // The folder is addressed by its server-relative URL, and the whole
                        // request built above goes in one call.
                        this.ViewUpdater.ModifyFolderMetadata(spSourceMgFolder.GetServerRelativeUrl(), spMetadataUpdateDetails);
                    }
                }
            }
            else
            {
                // Without a remote ViewUpdater, folders are updated over the client object model,
                // which reads the same shared fields.
                this.UpdateFolderMetadata(spSourceMgFolder);
            }

            return flag;
        }

        /// <summary>
        /// Returns a settings key for a migrated date column, or an empty string when none applies.
        /// A key is built only when a date import option is on for the item kind (file or folder),
        /// the destination version family is exactly SP2013, and there is no ViewUpdater or it is
        /// neither a remote server nor in local binary mode. isCreatedDate picks the created-date
        /// key, otherwise the modified-date key.
        /// </summary>
        private string BuildFileDateSuffix(bool isFile, bool isCreatedDate)
        {
            string metadataSetting = "";

            if (isFile)
            {
                // File branch: all conditions are checked in one expression; with isFile false the
                // folder options are tested instead.
                if (((this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate) ||
                   (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)) &&
                   (this.SiteSettings.GetWeb().GetSPVersion().GetVersionFamily() == SPVersionFamily.SP2013) &&
                   ((this.ViewUpdater == null) || ((!this.ViewUpdater.IsRemoteServer) && (!this.ViewUpdater.IsLocalBinaryMode))))
                {
                    if (isCreatedDate)
                    {
                        metadataSetting = Strings.OldFileCreatedDateKey();
                    }
                    else
                    {
                        metadataSetting = Strings.OldFileModifiedDateKey();
                    }

                    // The ApplicationSettingsKey value is appended after the date key, so the
                    // result is the two strings joined.
                    metadataSetting = metadataSetting + Strings.ApplicationSettingsKey();
                }
            }
            else
            {
                // Folder branch: the same three conditions nested, tested against the folder date
                // options.
                if ((this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate) ||
                    (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate))
                {
                    if (this.SiteSettings.GetWeb().GetSPVersion().GetVersionFamily() == SPVersionFamily.SP2013)
                    {
                        if ((this.ViewUpdater == null) || ((!this.ViewUpdater.IsRemoteServer) && (!this.ViewUpdater.IsLocalBinaryMode)))
                        {
                            if (isCreatedDate)
                            {
                                metadataSetting = Strings.OldFileCreatedDateKey();
                            }
                            else
                            {
                                metadataSetting = Strings.OldFileModifiedDateKey();
                            }

                            metadataSetting = metadataSetting + Strings.ApplicationSettingsKey();
                        }
                    }
                }
            }

            return metadataSetting;
        }

        /// <summary>
        /// Returns a settings key for a migrated user column, or an empty string. The conditions
        /// match BuildFileDateSuffix but test the created-by and modified-by options;
        /// isCreatedModified true picks the created-by key, false the modified-by key, and
        /// ApplicationSettingsKey is appended.
        /// </summary>
        private string BuildFileUserSuffix(bool isFile, bool isCreatedModified)
        {
            string metadataSetting = "";

            if (isFile)
            {
                if ((this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy) ||
                    (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy))
                {
                    // Only the SP2013 version family yields a key; every other family returns an
                    // empty string.
                    if (this.SiteSettings.GetWeb().GetSPVersion().GetVersionFamily() == SPVersionFamily.SP2013)
                    {
                        // A ViewUpdater that is a remote server or in local binary mode also
                        // yields an empty string.
                        if ((this.ViewUpdater == null) || ((!this.ViewUpdater.IsRemoteServer) && (!this.ViewUpdater.IsLocalBinaryMode)))
                        {
                            if (isCreatedModified)
                            {
                                metadataSetting = Strings.OldCreatedByKey();
                            }
                            else
                            {
                                metadataSetting = Strings.OldModifiedByKey();
                            }

                            metadataSetting = metadataSetting + Strings.ApplicationSettingsKey();
                        }
                    }
                }
            }
            else
            {
                // Folder branch: same rules, driven by the folder created-by and modified-by
                // options.
                if ((this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy) ||
                    (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy))
                {
                    if (this.SiteSettings.GetWeb().GetSPVersion().GetVersionFamily() == SPVersionFamily.SP2013)
                    {
                        if ((this.ViewUpdater == null) || ((!this.ViewUpdater.IsRemoteServer) && (!this.ViewUpdater.IsLocalBinaryMode)))
                        {
                            if (isCreatedModified)
                            {
                                metadataSetting = Strings.OldCreatedByKey();
                            }
                            else
                            {
                                metadataSetting = Strings.OldModifiedByKey();
                            }

                            metadataSetting = metadataSetting + Strings.ApplicationSettingsKey();
                        }
                    }
                }
            }

            return metadataSetting;
        }

        /// <summary>
        /// Returns the approval status settings keys for a file or folder, or an empty string. A
        /// value is produced only when the approval option is not LeaveAsIs and the source list is
        /// moderated while the destination list is not; the result is then the publishing key
        /// followed by the moderation key.
        /// </summary>
        private string BuildApprovalStatusSuffix(bool isFile)
        {
            string metadataSetting = "";

            if (isFile)
            {
                // For files all three groups of conditions sit in one expression; with the third
                // group requiring an unmoderated destination, the middle group is met whenever the
                // whole expression is.
                if ((this.ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs) &&
                    ((!this.SiteSettings.IsModerationEnabled()) || (this.ViewUpdater == null) || ((!this.ViewUpdater.IsRemoteServer) && (!this.ViewUpdater.IsLocalBinaryMode))) &&
                    ((this.FieldMappingSource.IsModerationEnabled()) && (!this.SiteSettings.IsModerationEnabled())))
                {
                    metadataSetting = Strings.PublishingApprovalStatusKey();

                    // The destination is unmoderated whenever this branch is reached, so the
                    // moderation key is appended here.
                    if (!this.SiteSettings.IsModerationEnabled())
                    {
                        metadataSetting += Strings.ModerationApprovalStatusKey();
                    }
                }
            }
            else
            {
                // Folder branch: the same conditions nested, driven by
                // FolderContentApprovalStatus.
                if (this.ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs)
                {
                    if ((!this.SiteSettings.IsModerationEnabled()) || (this.ViewUpdater == null) || ((!this.ViewUpdater.IsRemoteServer) && (!this.ViewUpdater.IsLocalBinaryMode)))
                    {
                        if ((this.FieldMappingSource.IsModerationEnabled()) && (!this.SiteSettings.IsModerationEnabled()))
                        {
                            metadataSetting = Strings.PublishingApprovalStatusKey();

                            if (!this.SiteSettings.IsModerationEnabled())
                            {
                                metadataSetting += Strings.ModerationApprovalStatusKey();
                            }
                        }
                    }
                }
            }

            return metadataSetting;
        }

        /// <summary>
        /// Finds a name for dstUrl that does not yet exist in the web at webUrl. It tries dstUrl
        /// first, then the UpdateUrlFilePath variants with indexes 1 to 8; if all nine exist it
        /// returns the variant with index 10. The result is also left in the pathValue field.
        /// </summary>
        private string FindAvailableFileName(string dstUrl, string webUrl)
        {
            int indexValue = 1;
            bool hasFile = false;

            try
            {
                // pathValue is shared instance state; it is overwritten here and holds the last
                // candidate after the call.
                this.pathValue = dstUrl;

                // Example: dstUrl and its index-1 variant exist but the index-2 variant does not.
                // Pass 1 finds dstUrl taken and moves to variant 1, pass 2 finds it taken and
                // moves to variant 2, pass 3 finds it free and breaks, returning variant 2.
                for (indexValue = 1; indexValue < 10; indexValue++)
                {
                    hasFile = this.HasFile(this.pathValue, webUrl);

                    if (hasFile == false)
                    {
                        break;
                    }

                    this.pathValue = this.UpdateUrlFilePath(dstUrl, indexValue);
                }

                // Reached with hasFile true only when the loop ran out, by which point indexValue
                // is 10.
                if (hasFile == true)
                {
                    this.pathValue = this.UpdateUrlFilePath(dstUrl, indexValue);
                }
            }
            catch (Exception ex)
            {
                // A failure while checking is logged and not rethrown; the method then returns
                // whatever candidate pathValue held at that moment.
                ExportLogger.GetInstance().WriteToLog(Strings.HasFileInWeb(), Strings.FetchFileException(), ex.Message);
            }

            return this.pathValue;
        }

        //'SPO FileCollisions - Automatic rename..'
        private string FindAvailableAttachmentName(FileItem spMgFile, string dstUrl, ref bool hasFile)
        {
            int indexValue = 1;

            try
            {
                this.pathValue = dstUrl;

                if (this.FieldMappingSource.GetCollisionAction() == 1)
                {
                    // Each taken candidate advances to the UpdateUrlFilePath variant with the
                    // current index and then increments it, so the candidates are dstUrl, then
                    // indexes 1 to 9.
                    while (indexValue < 10)
                    {
                        hasFile = this.HasSPOFile(spMgFile, this.pathValue);

                        if (hasFile == true)
                        {
                            this.pathValue = this.UpdateUrlFilePath(dstUrl, indexValue);
                            indexValue++;
                        }
                        else
                        {
                            hasFile = false;
                            break;
                        }
                    }

                    // If every candidate was taken, indexValue is 10 here and the index-10 variant
                    // is returned.
                    if (hasFile == true)
                    {
                        this.pathValue = this.UpdateUrlFilePath(dstUrl, indexValue);
                    }
                }
                else if (this.ExportConfig.AttachmentSettings.AttachmentOption == MigrateAttachmentOptions.MigrateFromSharePoint)
                {
                    // Same search as above for attachments migrated from SharePoint, without the
                    // extra step after the loop, so the returned path is the last candidate
                    // checked or the one after it.
                    while (indexValue < 10)
                    {
                        hasFile = this.HasSPOFile(spMgFile, this.pathValue);

                        if (hasFile == true)
                        {
                            this.pathValue = this.UpdateUrlFilePath(dstUrl, indexValue);
                            indexValue++;
                        }
                        else
                        {
                            hasFile = false;
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and swallowed; hasFile and pathValue keep the values they had
                // when the exception occurred.
                ExportLogger.GetInstance().WriteToLog(Strings.HasFileInWeb(), Strings.FetchSPOFileException(), ex.Message);
            }

            return this.pathValue;
        }

        /// <summary>
        /// Writes migrated created and modified dates, authors and approval status onto a
        /// destination file's list item over the client object model. It runs only when the list's
        /// settings snapshot equals the source's. Inside one ExceptionHandlingScope batch it may
        /// switch moderation, versioning and checkout around the write, then restores the list's
        /// versioning, minor-version and moderation flags from the snapshot. Approval status is
        /// sent separately afterwards if the batch did not already send it. Every exception is
        /// logged, not rethrown.
        /// </summary>
        private void UpdateFileMetadata(DocumentFile spSourceMgFile)
        {
            try
            {
                // Only the client object model path is handled; otherwise the method does nothing.
                if (this.SiteSettings.GetWeb().UseClientObjectModel())
                {
                    // newGroupCreationResult alone is enough to run the update, even with every
                    // import option off.
                    if ((this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate) ||
                        (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate) ||
                        (this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy) ||
                        (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy) ||
                        (this.ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs) ||
                        (this.newGroupCreationResult))
                    {
                        // The context is created for the destination web URL and disposed at the
                        // end of the block.
                        using (ClientContext destClientContext = this.ClientContextFactory2.GetUserClientContext(this.SiteSettings.GetWeb().GetUrl()))
                        {
                            // The current user is loaded now because its Id is the fallback author
                            // value written below.
                            destClientContext.Load(destClientContext.Web);
                            destClientContext.Load(destClientContext.Web.CurrentUser);

                            destClientContext.ExecuteQuery();

                            string webServerRelativeFileUrl = spSourceMgFile.GetUrl();

                            // The file is located by the server-relative URL from GetUrl, and its
                            // list item and parent list are reached through it.
                            Microsoft.SharePoint.Client.File currentFile = destClientContext.Web.GetFileByServerRelativeUrl(webServerRelativeFileUrl);

                            ListItem fileListItem = currentFile.ListItemAllFields;
                            Microsoft.SharePoint.Client.List currentFileList = fileListItem.ParentList;

                            // Both the list and the item must be loaded so the settings snapshot
                            // and the field writes see server values.
                            destClientContext.Load(currentFileList);
                            destClientContext.Load(fileListItem);

                            destClientContext.ExecuteQuery();

                            ListSettingsSnapshot sourceListSettings = new ListSettingsSnapshot(this.SiteSettings);
                            // destListSettings holds the list's flags before any change; the
                            // finally block restores versioning, minor versions and moderation
                            // from it.
                            ListSettingsSnapshot destListSettings = new ListSettingsSnapshot(currentFileList);

                            // When source and destination list settings differ, nothing is changed
                            // and nothing is logged.
                            if (sourceListSettings.IsEqual(destListSettings))
                            {
                                bool alreadyRequestUpdated = false;

                                bool isVersioningChange = true;
                                bool checkoutRequired = false;

                                bool revertListApprovalMode = true;

                                ContentApprovalStatusOptions migGroupCompatibleApprovalStatusType = this.ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus;

                                // Versioning is switched off during the write when checkout is not
                                // required, or when the list is moderated and approvalStatus is
                                // Approved. Example: checkout required, moderation on, status
                                // Pending gives false.
                                isVersioningChange = (!this.SiteSettings.IsCheckOutRequired()) || ((this.SiteSettings.IsModerationEnabled()) && (this.approvalStatus == SPContentApprovalStatusType.Approved));

                                bool applyChanges = true;

                                // A moderated list with required checkout and the LeaveAsIs option
                                // is forced to Draft. approvalStatus is an instance field, so this
                                // change stays in place for later items.
                                if ((this.SiteSettings.IsModerationEnabled()) && (this.SiteSettings.IsCheckOutRequired()) &&
                                    (this.ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus == ContentApprovalStatusOptions.LeaveAsIs))
                                {
                                    migGroupCompatibleApprovalStatusType = ContentApprovalStatusOptions.Draft;
                                    this.approvalStatus = SPContentApprovalStatusType.Draft;
                                    alreadyRequestUpdated = true;
                                }

                                // A newly created group forces moderation on and sets status
                                // Approved. The EnableModeration change is only queued and goes to
                                // the server with the next ExecuteQuery.
                                if (this.newGroupCreationResult)
                                {
                                    isVersioningChange = true;
                                    currentFileList.EnableModeration = true;
                                    currentFileList.Update();

                                    migGroupCompatibleApprovalStatusType = ContentApprovalStatusOptions.Approved;
                                    this.approvalStatus = SPContentApprovalStatusType.Approved;
                                }

                                // Checkout is used in two cases: a moderated list with required
                                // checkout, an approval status to apply (configured or forced
                                // Draft) and a status other than Approved; or a list with required
                                // checkout and no moderation when no new group was created.
                                if ((this.SiteSettings.IsCheckOutRequired()) && (this.SiteSettings.IsModerationEnabled()) &&
                                    ((this.ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs) ||
                                     (migGroupCompatibleApprovalStatusType == ContentApprovalStatusOptions.Draft)) &&
                                    ((int)this.approvalStatus != (int)SPContentApprovalStatusType.Approved))
                                {
                                    checkoutRequired = this.SiteSettings.IsCheckOutRequired();
                                }
                                else if ((!this.newGroupCreationResult) && (this.SiteSettings.IsCheckOutRequired()) && (!this.SiteSettings.IsModerationEnabled()))
                                {
                                    checkoutRequired = this.SiteSettings.IsCheckOutRequired();
                                }

                                // With required checkout, a status other than LeaveAsIs, and
                                // approvalStatus neither Approved nor Draft (for example Pending),
                                // the whole batch below is skipped and only the approval write
                                // after it can run.
                                if (this.SiteSettings.IsCheckOutRequired() &&
                                    (migGroupCompatibleApprovalStatusType != ContentApprovalStatusOptions.LeaveAsIs)
                                    && ((int)this.approvalStatus != (int)SPContentApprovalStatusType.Approved) && (this.approvalStatus != SPContentApprovalStatusType.Draft))
                                {
                                    revertListApprovalMode = false;
                                }

                                ExceptionHandlingScope scope;

                                if (applyChanges)
                                {
                                    if (revertListApprovalMode)
                                    {
                                        if ((this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate) ||
                                            (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate) ||
                                            (this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy) ||
                                            (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy) ||
                                            (this.newGroupCreationResult))
                                        {
                                            // Every operation queued in the try, catch and finally
                                            // parts below is sent as one server-side unit by the
                                            // ExecuteQuery after the scope.
                                            scope = new ExceptionHandlingScope(destClientContext);

                                            using (scope.StartScope())
                                            {
                                                using (scope.StartTry())
                                                {
                                                    // An Approved status is written to the item before
                                                    // versioning and checkout are touched, and the write
                                                    // is marked as done so the later approval step is
                                                    // skipped.
                                                    if (((this.SiteSettings.IsModerationEnabled()) || (this.newGroupCreationResult)) &&
                                                        ((int)this.approvalStatus == (int)SPContentApprovalStatusType.Approved))
                                                    {
                                                        fileListItem[Strings.OldApprovalStatusKey()] = (int)this.approvalStatus;
                                                        fileListItem[Strings.OldApprovalCommentKey()] = this.approvalAuthor;
                                                        fileListItem.Update();

                                                        alreadyRequestUpdated = true;
                                                    }
                                                    else if ((!this.SiteSettings.IsModerationEnabled()) && (this.SiteSettings.IsCheckOutRequired()))
                                                    {
                                                        currentFileList.EnableModeration = true;
                                                        currentFileList.Update();
                                                    }

                                                    if (isVersioningChange)
                                                    {
                                                        currentFileList.EnableVersioning = false;
                                                        currentFileList.Update();
                                                    }

                                                    // The file is checked out before its fields are
                                                    // written and checked back in after the final
                                                    // Update.
                                                    if (checkoutRequired)
                                                    {
                                                        currentFile.CheckOut();
                                                    }

                                                    if (this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
                                                    {
                                                        // An unset source created date (DateTime.MinValue)
                                                        // falls back to itemCreated, and only if that is
                                                        // later than MinValue; if both are unset the Created
                                                        // field is left untouched.
                                                        if (this.srcCreatedDate.CompareTo(DateTime.MinValue) == 0)
                                                        {
                                                            if (this.itemCreated.CompareTo(DateTime.MinValue) > 0)
                                                            {
                                                                fileListItem[Strings.CreatedDateKey()] = this.itemCreated;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            fileListItem[Strings.CreatedDateKey()] = this.srcCreatedDate;
                                                        }
                                                    }

                                                    //'modified date..'
                                                    if (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
                                                    {
                                                        // Same fallback for the modified date:
                                                        // srcModifiedDate, else itemModified if set, else no
                                                        // change.
                                                        if (this.srcModifiedDate.CompareTo(DateTime.MinValue) == 0)
                                                        {
                                                            if (this.itemModified.CompareTo(DateTime.MinValue) > 0)
                                                            {
                                                                fileListItem[Strings.ModifiedDateKey()] = this.itemModified;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            fileListItem[Strings.ModifiedDateKey()] = this.srcModifiedDate;
                                                        }
                                                    }

                                                    // The Author field is written on every pass. It gets
                                                    // defaultWebTitle only when the option is on and the
                                                    // name is neither the EmptyUser nor the
                                                    // SystemAccount value; otherwise it gets the current
                                                    // user's Id.
                                                    if (this.ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy)
                                                    {
                                                        if ((this.defaultWebTitle == Strings.EmptyUser()) ||
                                                            (this.defaultWebTitle == Strings.SystemAccount()))
                                                        {
                                                            fileListItem[Strings.CreatedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                        }
                                                        else
                                                        {
                                                            fileListItem[Strings.CreatedByKey()] = this.defaultWebTitle;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        fileListItem[Strings.CreatedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                    }

                                                    // The Editor field follows the same rule, using
                                                    // defaultListTitle.
                                                    if (this.ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy)
                                                    {
                                                        if ((this.defaultListTitle == Strings.EmptyUser()) || (this.defaultListTitle == Strings.SystemAccount()))
                                                        {
                                                            fileListItem[Strings.ModifiedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                        }
                                                        else
                                                        {
                                                            fileListItem[Strings.ModifiedByKey()] = this.defaultListTitle;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        fileListItem[Strings.ModifiedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                    }

                                                    if (this.SiteSettings.IsModerationEnabled() || this.newGroupCreationResult)
                                                    {
                                                        // Approved: moderation is switched off on the list
                                                        // and the approval fields are set again, to be saved
                                                        // with the Update below.
                                                        if ((int)this.approvalStatus == (int)SPContentApprovalStatusType.Approved)
                                                        {
                                                            currentFileList.EnableModeration = false;
                                                            currentFileList.Update();

                                                            fileListItem[Strings.OldApprovalStatusKey()] = (int)this.approvalStatus;
                                                            fileListItem[Strings.OldApprovalCommentKey()] = this.approvalAuthor;

                                                            alreadyRequestUpdated = true;
                                                        }
                                                        else if (this.approvalStatus == SPContentApprovalStatusType.Pending)
                                                        {
                                                            alreadyRequestUpdated = true;
                                                        }
                                                        else if (this.approvalStatus == SPContentApprovalStatusType.Draft)
                                                        {
                                                            // Draft counts as done only when checkout is
                                                            // required; otherwise the later step may still write
                                                            // it.
                                                            if (this.SiteSettings.IsCheckOutRequired())
                                                            {
                                                                alreadyRequestUpdated = true;
                                                            }
                                                        }
                                                    }

                                                    fileListItem.Update();

                                                    if (checkoutRequired)
                                                    {
                                                        // The check-in uses itemStatus as its comment with
                                                        // OverwriteCheckIn.
                                                        currentFile.CheckIn(this.itemStatus, CheckinType.OverwriteCheckIn);
                                                    }
                                                }

                                                // The catch part is left empty, so a server-side
                                                // error inside the try part does not stop the
                                                // finally part from running.
                                                using (scope.StartCatch())
                                                {
                                                }

                                                using (scope.StartFinally())
                                                {
                                                    // The list's versioning, minor-version and
                                                    // moderation flags are set back to the values read
                                                    // before this method changed anything.
                                                    currentFileList.EnableVersioning = destListSettings.EnableVersioning;
                                                    currentFileList.EnableMinorVersions = destListSettings.EnableMinorVersions;
                                                    currentFileList.EnableModeration = destListSettings.EnableModeration;

                                                    currentFileList.Update();
                                                }
                                            }

                                            // Reloading the item and executing sends the whole
                                            // scoped batch to the server.
                                            destClientContext.Load(fileListItem);
                                            destClientContext.ExecuteQuery();
                                        }
                                    }
                                }

                                if (this.SiteSettings.IsModerationEnabled() || this.newGroupCreationResult)
                                {
                                    // Approval status is written in a separate request only when
                                    // the option is not LeaveAsIs and no earlier step already
                                    // handled it.
                                    if ((!alreadyRequestUpdated) && (this.ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs))
                                    {
                                        fileListItem[Strings.OldApprovalStatusKey()] = (int)this.approvalStatus;
                                        fileListItem[Strings.OldApprovalCommentKey()] = this.approvalAuthor;
                                        fileListItem.Update();

                                        destClientContext.ExecuteQuery();
                                    }
                                }

                                // A fresh snapshot of the list is compared with the source
                                // settings; a difference means the restore did not bring the list
                                // back to its earlier state and is logged.
                                ListSettingsSnapshot newListSettings = new ListSettingsSnapshot(currentFileList);

                                if (!sourceListSettings.IsEqual(newListSettings))
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.UpdateSPMetadata(), Strings.ListApprovalSettingsRevertFailed(), new object[] { Strings.ListTitleArgument(), Strings.ListUrlArgument() });
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one from ExecuteQuery, is logged here and not rethrown.
                ExportLogger.GetInstance().WriteToLog(Strings.ModifySPMetadata(), Strings.MConversionErrorFile(), new object[] { Strings.ItemNameArgument(), ex.Message });
            }
        }

        /// <summary>
        /// Folder counterpart of UpdateFileMetadata: same snapshot check, scoped batch and restore,
        /// but with no checkout step. Versioning is always turned off during the write, dates fall
        /// back to the destination folder dates, authors come from folderSrcSystemUser and
        /// folderDestSystemUser, and newGroupCreationResult plays no part. ApplyFolderMetadata
        /// relies on this method catching its own exceptions.
        /// </summary>
        private void UpdateFolderMetadata(ExportItem spSourceMgFolder)
        {
            try
            {
                if (this.SiteSettings.GetWeb().UseClientObjectModel())
                {
                    // Approval status alone passes this check, but the scoped batch further down
                    // needs a date or user option; in that case only the approval step after the
                    // batch can run.
                    if ((this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate) ||
                        (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate) ||
                        (this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy) ||
                        (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy) ||
                        (this.ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs))
                    {
                        using (ClientContext destClientContext = this.ClientContextFactory2.GetUserClientContext(this.SiteSettings.GetWeb().GetUrl()))
                        {
                            destClientContext.Load(destClientContext.Web);
                            // The current user's Id is the fallback author for folder items too.
                            destClientContext.Load(destClientContext.Web.CurrentUser);

                            destClientContext.ExecuteQuery();

                            string webServerRelativeFileUrl = spSourceMgFolder.RelativeUrl;

                            // The folder is reached through GetFolderByServerRelativeUrl and its
                            // ListItemAllFields, using the item's relative URL.
                            Microsoft.SharePoint.Client.Folder currentFile = destClientContext.Web.GetFolderByServerRelativeUrl(webServerRelativeFileUrl);

                            ListItem fileListItem = currentFile.ListItemAllFields;
                            Microsoft.SharePoint.Client.List currentFileList = fileListItem.ParentList;

                            // The parent list and the folder's item are loaded together so the
                            // settings snapshot reads server values.
                            destClientContext.Load(currentFileList);
                            destClientContext.Load(fileListItem);

                            destClientContext.ExecuteQuery();

                            ListSettingsSnapshot sourceListSettings = new ListSettingsSnapshot(this.SiteSettings);
                            ListSettingsSnapshot destListSettings = new ListSettingsSnapshot(currentFileList);

                            // Differing list settings skip the folder update without logging.
                            if (sourceListSettings.IsEqual(destListSettings))
                            {
                                bool alreadyRequestUpdated = false;

                                bool isVersioningChange = true;

                                ExceptionHandlingScope scope;

                                if (isVersioningChange)
                                {
                                    if ((this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate) ||
                                        (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate) ||
                                        (this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy) ||
                                        (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy))
                                    {
                                        scope = new ExceptionHandlingScope(destClientContext);

                                        using (scope.StartScope())
                                        {
                                            using (scope.StartTry())
                                            {
                                                // Moderated list and Approved status: the approval
                                                // fields are saved first and the later approval step
                                                // is skipped.
                                                if ((this.SiteSettings.IsModerationEnabled()) && ((int)this.approvalStatus == (int)SPContentApprovalStatusType.Approved))
                                                {
                                                    fileListItem[Strings.OldApprovalStatusKey()] = (int)this.approvalStatus;
                                                    fileListItem[Strings.OldApprovalCommentKey()] = this.approvalAuthor;
                                                    fileListItem.Update();

                                                    alreadyRequestUpdated = true;
                                                }
                                                else if ((!this.SiteSettings.IsModerationEnabled()) && (this.SiteSettings.IsCheckOutRequired()))
                                                {
                                                    currentFileList.EnableModeration = true;
                                                    currentFileList.Update();
                                                }

                                                // Unlike the file path, versioning is switched off
                                                // for every folder batch, whatever the checkout and
                                                // approval settings are.
                                                currentFileList.EnableVersioning = false;
                                                currentFileList.Update();

                                                if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate)
                                                {
                                                    // An unset source created date falls back to
                                                    // dstFolderCreatedDate with no further check, so the
                                                    // field is always written when the option is on.
                                                    if (this.srcFolderCreatedDate.CompareTo(DateTime.MinValue) == 0)
                                                    {
                                                        fileListItem[Strings.CreatedDateKey()] = this.dstFolderCreatedDate;
                                                    }
                                                    else
                                                    {
                                                        fileListItem[Strings.CreatedDateKey()] = this.srcFolderCreatedDate;
                                                    }
                                                }

                                                //'modified date..'
                                                if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate)
                                                {
                                                    // An unset source modified date falls back to
                                                    // dstLastModifiedDate in the same way.
                                                    if (this.srcLastModifiedDate.CompareTo(DateTime.MinValue) == 0)
                                                    {
                                                        fileListItem[Strings.ModifiedDateKey()] = this.dstLastModifiedDate;
                                                    }
                                                    else
                                                    {
                                                        fileListItem[Strings.ModifiedDateKey()] = this.srcLastModifiedDate;
                                                    }
                                                }

                                                // Author gets folderSrcSystemUser unless the option
                                                // is off or the name is the EmptyUser or
                                                // SystemAccount value, in which case it gets the
                                                // current user's Id.
                                                if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy)
                                                {
                                                    if ((this.folderSrcSystemUser == Strings.EmptyUser()) ||
                                                        (this.folderSrcSystemUser == Strings.SystemAccount()))
                                                    {
                                                        fileListItem[Strings.CreatedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                    }
                                                    else
                                                    {
                                                        fileListItem[Strings.CreatedByKey()] = this.folderSrcSystemUser;
                                                    }
                                                }
                                                else
                                                {
                                                    fileListItem[Strings.CreatedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                }

                                                // Editor follows the same rule with
                                                // folderDestSystemUser.
                                                if (this.ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy)
                                                {
                                                    if ((this.folderDestSystemUser == Strings.EmptyUser()) ||
                                                        (this.folderDestSystemUser == Strings.SystemAccount()))
                                                    {
                                                        fileListItem[Strings.ModifiedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                    }
                                                    else
                                                    {
                                                        fileListItem[Strings.ModifiedByKey()] = this.folderDestSystemUser;
                                                    }
                                                }
                                                else
                                                {
                                                    fileListItem[Strings.ModifiedByKey()] = destClientContext.Web.CurrentUser.Id;
                                                }

                                                if (this.SiteSettings.IsModerationEnabled())
                                                {
                                                    // Approved: moderation is switched off and the
                                                    // approval fields are set for the final Update;
                                                    // Pending is marked done with no write. Other
                                                    // statuses are left to the step after the batch.
                                                    if ((int)this.approvalStatus == (int)SPContentApprovalStatusType.Approved)
                                                    {
                                                        currentFileList.EnableModeration = false;
                                                        currentFileList.Update();

                                                        fileListItem[Strings.OldApprovalStatusKey()] = (int)this.approvalStatus;
                                                        fileListItem[Strings.OldApprovalCommentKey()] = this.approvalAuthor;

                                                        alreadyRequestUpdated = true;
                                                    }
                                                    else if (this.approvalStatus == SPContentApprovalStatusType.Pending)
                                                    {
                                                        alreadyRequestUpdated = true;
                                                    }
                                                }

                                                fileListItem.Update();
                                            }

                                            // An empty catch part lets the finally part restore
                                            // the list even when the try part fails on the server.
                                            using (scope.StartCatch())
                                            {
                                            }

                                            using (scope.StartFinally())
                                            {
                                                // Versioning, minor-version and moderation flags
                                                // return to the values read before this method ran.
                                                currentFileList.EnableVersioning = destListSettings.EnableVersioning;
                                                currentFileList.EnableMinorVersions = destListSettings.EnableMinorVersions;
                                                currentFileList.EnableModeration = destListSettings.EnableModeration;

                                                currentFileList.Update();
                                            }
                                        }

                                        // Sends the whole scoped batch in one request.
                                        destClientContext.Load(fileListItem);
                                        destClientContext.ExecuteQuery();
                                    }
                                }

                                // Approval status not yet written is sent separately, only on a
                                // moderated list and when the folder option is not LeaveAsIs.
                                if (this.SiteSettings.IsModerationEnabled() && (!alreadyRequestUpdated) && (this.ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.LeaveAsIs))
                                {
                                    fileListItem[Strings.OldApprovalStatusKey()] = (int)this.approvalStatus;
                                    fileListItem[Strings.OldApprovalCommentKey()] = this.approvalAuthor;
                                    fileListItem.Update();

                                    destClientContext.ExecuteQuery();
                                }

                                // A mismatch between the list's final settings and the source
                                // settings is logged as a failed revert.
                                ListSettingsSnapshot newListSettings = new ListSettingsSnapshot(currentFileList);

                                if (!sourceListSettings.IsEqual(newListSettings))
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.UpdateSPMetadata(), Strings.FolderListApprovalSettingsRevertFailed(), new object[] { Strings.ListTitleArgument(), Strings.ListUrlArgument() });
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Every exception is logged and swallowed, so callers always get control back.
                ExportLogger.GetInstance().WriteToLog(Strings.ModifySPMetadata(), Strings.ModifySPMetadataException(), new object[] { Strings.ItemNameArgument(), ex.Message });
            }
        }
        #endregion
    }
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Web;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.ContentManagement;
using Pelvera.SharePoint.Remoting.Permissions;
using Pelvera.SharePoint.Remoting.PublishingManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.SecurityManagement;
using Pelvera.SharePoint.Remoting.TemplateManagement;
using Pelvera.SharePoint.Remoting.UserManagement;
using Pelvera.SharePoint.Remoting.WorkFlowManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.ItemContents;
using Pelvera.XPlica.Exporting.Model.ItemMetadata;
using Pelvera.XPlica.Exporting.Model.ItemOptions;
using Pelvera.XPlica.Exporting.Model.MetadataSettings;

namespace Pelvera.XPlica.Exporting.Handlers
{
    /// <summary>
    /// Exports folders, documents and views to the target site and records the results.
    /// </summary>
    public class ContentExportHandler : ExportHandlerBase, IExportHandler
    {
        #region MetadataExporter implementation
        /// <summary>
        /// This method is used to create the folder in target and update metadata.
        /// </summary>
        /// <param name="sourceFolder">Source folder as SPFolder.</param>
        /// <param name="targetFolder">Target folder as SPFolder.</param>
        /// <param name="ModifyExistingFolder">True if the folder has to be created or updated in target.</param>
        /// <param name="tFolder">Target folder as output parameter.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool ExportFolder(SPFolder sourceFolder, SPFolder targetFolder, bool ModifyExistingFolder, out SPFolder tFolder)
        {
            bool success = false;
            bool transactionStarted = false;
            string errormessage;
            bool Promoting = false;
            bool IsFolderCreated = false;
            bool targetSiteListLibrary = false;
            bool IsContentTypeApplied = false;

            // If ModifyExistingFolder is false, or an exception comes before GetFastFolder
            // returns, the caller gets back the targetFolder it passed in.
            tFolder = targetFolder;
            string tDocumentSetLocation = string.Empty;
            try
            {
                transactionStarted = false;
                RepoUpdateDateTime = sourceFolder.DiscussionLastUpdated;

                if (ModifyExistingFolder)
                {
                    checkTransFolder(sourceFolder.AbsoluteUrl);

                    string targetparent = createvalidname(sourceFolder.Name);
                    string destinationsharepointutl = targetFolder.FolderUrl + "/" + targetparent;
                    // Content type IDs that begin with 0x0120 are folder-derived types in
                    // SharePoint. When the target parent is such a folder and has a parent of its
                    // own, the new folder goes under TargetDocumentSetLocation instead of the
                    // parent folder's URL.
                    if (targetFolder.ParentFolder != null && targetFolder.ContentType != null && targetFolder.ContentType.ID.StartsWith("0x0120", StringComparison.InvariantCultureIgnoreCase))
                    {
                        tDocumentSetLocation = TargetDocumentSetLocation;
                        destinationsharepointutl = tDocumentSetLocation + "/" + targetparent;
                        targetSiteListLibrary = true;
                    }


                    tFolder = _targetWeb.GetFastFolder(targetparent, destinationsharepointutl);

                    ObjectType = Constants.ITEM_TYPE_FOLDER;
                    SourceUrl = sourceFolder.AbsoluteUrl;
                    SourceParentUrl = sourceFolder.ParentFolder.AbsoluteUrl;
                    SourceTitle = sourceFolder.Title;
                    TargetUrl = tFolder.AbsoluteUrl;
                    TargetParentUrl = tFolder.ParentFolder.AbsoluteUrl;
                    TargetTitle = tFolder.Title;
                    ErrorCount = 0;
                    reason = "";
                    ActualStatus = "";
                    ExpectedStatus = "";
                    SourceVersion = Constants.NOT_APPLICABLE;
                    ExportedVersion = Constants.NOT_APPLICABLE;
                    TargetVersion = Constants.NOT_APPLICABLE;
                    starttime = DateTime.Now;
                    AddTransactionRow();
                    UpdateTransactionRow();
                    if (!targetSiteListLibrary)
                    {
                        // Outside a document-set parent, a document set created later goes into
                        // the new folder's parent folder.
                        tDocumentSetLocation = tFolder.ParentFolder.FolderUrl;
                    }

                    if (ValidationForMetadataExporter(tFolder, sourceFolder))
                    {
                        IsFolderCreated = false;
                        errormessage = string.Empty;
                        // transactionStarted becomes true only after validation has added its own
                        // transaction row. The outer finally therefore writes a report row only
                        // for folders that got this far; with ModifyExistingFolder false, nothing
                        // is reported.
                        transactionStarted = true;

                        try
                        {
                            // The status is reset before Exists is read, so the check reflects the
                            // target as it is now.
                            tFolder.ResetStatus();

                            if (!tFolder.Exists)
                            {
                                // Large lists go through Helper.CreateDocumentSet instead of
                                // tFolder.Create. That call creates the folder with the source
                                // root content type already applied, so IsFolderCreated stays
                                // false on this path.
                                if (_sourceRootFolder != null && _sourceRootFolder.ID.StartsWith("0x0120", StringComparison.InvariantCultureIgnoreCase) && Helper != null && Helper.IsLargeListInvolvedInExport)
                                {
                                    Promoting = true;
                                    // On failure the error status is set here, but the finally
                                    // below overwrites ActualStatus with the creation-error
                                    // message and keeps errormessage as the reason.
                                    success = Helper.CreateDocumentSet(tDocumentSetLocation, _sourceRootFolder.ID, targetparent, true, ref errormessage);
                                    if (success)
                                    {
                                        IsContentTypeApplied = true;
                                    }
                                    else
                                    {
                                        ErrorCount = -1;
                                        ActualStatus = Messages.ERROR_CREATE_DOCUMENT_SET;
                                        reason = errormessage;
                                    }
                                }
                                else
                                {
                                    // Promotion is planned only when the source root is
                                    // folder-derived and the helper asks for it. Otherwise a plain
                                    // folder is created.
                                    if (_sourceRootFolder != null && _sourceRootFolder.ID.StartsWith("0x0120", StringComparison.InvariantCultureIgnoreCase) && Helper != null && Helper.IsDocumentSetPromotionRequired)
                                    {
                                        Promoting = true;
                                    }
                                    else
                                    {
                                        Promoting = false;
                                    }

                                    success = tFolder.Create();

                                    if (success)
                                    {
                                        if (Promoting)
                                        {
                                            IsContentTypeApplied = true;
                                        }
                                        IsFolderCreated = true;
                                    }
                                }
                            }
                            else
                            {
                                // A folder that already exists counts as success. It is treated as
                                // a document set to promote whenever the source root is
                                // folder-derived, even though it was not created here.
                                success = true;
                                if (_sourceRootFolder != null && _sourceRootFolder.ID.StartsWith("0x0120", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    Promoting = true;
                                }
                            }
                        }
                        catch (Exception exexception)
                        {
                            success = false;
                            errormessage = exexception.Message;
                            localLog.WriteToLog(Constants.EXCEPTION, Messages.EXCEPTION_CREATE_FOLDER, errormessage);
                        }
                        finally
                        {
                            // addrow marks results that can still get the "with warnings" suffix
                            // at the end of this block.
                            bool addrow = false;
                            if (success)
                            {
                                // ErrorCount 1 is the success code. The failure path below uses
                                // -1.
                                ErrorCount = 1;
                                if (Promoting)
                                {
                                    if (IsContentTypeApplied)
                                    {
                                        ActualStatus = Messages.TRANS_DOCSET_FOLDER_CREATED;
                                    }
                                    else
                                    {
                                        ActualStatus = Messages.TRANS_DOCSET_FOLDER_CREATED_BUT_NOT_APPLIED_CT;
                                    }
                                }
                                else if (IsFolderCreated)
                                {
                                    ActualStatus = Messages.TRANS_FOLDER_SUCCESFULLY_EXPORTED;
                                }
                                else
                                {
                                    ActualStatus = Messages.TRANS_FOLDER_ALREADY_EXISTS;
                                }

                                UsageCounter.BeginUpdate();
                                UsageCounter.AddUser(SourceCreatedBy, SourceObjectType, myhelper.GetJobName());
                                UsageCounter.EndUpdate();

                                NoOfObjectsCompleted += 1;
                                ReportItem(sourceFolder.AbsoluteUrl, starttime, Itemtype, Messages.PROGRESS_SUCCESS);

                                if (Settings.MetadataSettings.FolderContentTypeOption != Pelvera.XPlica.ContentTypeOptions.No)
                                {
                                    // Metadata is written when existing items are not preserved
                                    // and the list was not skipped by column mapping, or when
                                    // field mapping failed. Otherwise the existing target keeps
                                    // its values.
                                    if ((!IsExistingPreserved && !_skippedByColumnMappingForList) || IsFieldsMappingFailed)
                                    {
                                        try
                                        {
                                            if (_sourceRootFolder != null && _sourceRootFolder.ID.StartsWith("0x0120", StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (Promoting)
                                                {
                                                    // Only a folder created in this run is promoted. An
                                                    // existing folder is never promoted, even if it is
                                                    // marked Promoting.
                                                    if (IsFolderCreated)
                                                    {
                                                        tFolder.PromoteFolderAsDocumentSet();
                                                    }

                                                }
                                            }

                                            // A failure in promotion or in the metadata update
                                            // ends up here as success = false. The folder itself
                                            // has still been created by then.
                                            success = tFolder.UpdateMetadata();
                                        }
                                        catch (Exception exexception)
                                        {
                                            success = false;
                                            errormessage = exexception.Message;
                                            localLog.WriteToLog(Constants.EXCEPTION, Messages.EXCEPTION_CREATE_FOLDER, errormessage);
                                        }
                                        finally
                                        {
                                            if (success)
                                            {
                                                // If the folder already existed and is not a
                                                // document set, a successful update is reported as a
                                                // metadata update. A created folder or an applied
                                                // content type keeps the status set above.
                                                if (!IsFolderCreated && !Promoting)
                                                {
                                                    addrow = true;
                                                    ActualStatus = Messages.TRANS_FOLDER_METADATA_UPDATED;
                                                }
                                                else if (!IsContentTypeApplied)
                                                {
                                                    if (Promoting)
                                                    {
                                                        addrow = true;
                                                        ActualStatus = Messages.TRANS_FOLDER_METADATA_UPDATED;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                ActualStatus = Messages.ERROR_FOLDER_METADATA_UPDATED;
                                                // The more specific statuses replace the general
                                                // metadata error. Creation is checked before the
                                                // content-type case.
                                                if (IsFolderCreated)
                                                {
                                                    ActualStatus = Messages.TRANS_FOLDER_CREATED_METADATA_NOT_UPDATED;
                                                }
                                                else if (IsContentTypeApplied)
                                                {
                                                    ActualStatus = Messages.TRANS_DOCSET_CREATED_METADATA_NOT_UPDATED;
                                                }

                                                // The exception text is appended only when one was
                                                // captured. A false return from UpdateMetadata
                                                // without an exception leaves reason unchanged.
                                                if (errormessage != string.Empty)
                                                {
                                                    reason = AppendMessage(errormessage, reason);
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // When metadata is not written, newly created items keep
                                        // their created status. Existing items are reported as
                                        // left unchanged.
                                        if ((IsFolderCreated) || (IsContentTypeApplied))
                                        {
                                            addrow = true;
                                        }
                                        else if (Promoting)
                                        {
                                            ActualStatus = Messages.TRANS_FOLDER_NOT_UPDATED_ALREADY_EXISTS;
                                        }
                                        else
                                        {
                                            ActualStatus = Messages.TRANS_FOLDER_NOT_CHANGED_ALREADY_EXISTS;
                                        }
                                    }
                                }
                                else if (IsFolderCreated && !Promoting)
                                {
                                    addrow = true;
                                }
                                else if (IsContentTypeApplied)
                                {
                                    if (Promoting)
                                    {
                                        addrow = true;
                                    }
                                }

                                // This runs on every successful path, whether or not metadata was
                                // written.
                                RespositoryItemExistedAbs(tFolder);
                            }
                            else
                            {
                                // Failure code. The status says whether a content type was meant
                                // to be applied.
                                ErrorCount = -1;

                                if (Promoting)
                                {
                                    ActualStatus = Messages.ERROR_CREATE_FOLDER_WITH_CONTENTTYPE;
                                }
                                else
                                {
                                    ActualStatus = Messages.ERROR_CREATE_FOLDER;
                                }


                                if (errormessage != string.Empty)
                                {
                                    reason = AppendMessage(errormessage, reason);
                                }
                            }

                            if (IsMappedUserExists)
                            {
                                // The user-mapping report is created at most once, the first time
                                // mapping data is loaded and a row needs it.
                                if (!IsUserMappingReported && IsUserMappingLoaded)
                                {
                                    IsUserMappingReported = true;
                                    CreateUserMappingReport();
                                }

                                if (ClearUserActualStatus != string.Empty)
                                {
                                    UpdateStatusToExcel(ClearMappedUserList, ClearUserActualStatus);
                                    reason = AppendMessage(reason, Messages.USER_MAPPING_LABEL_HEADER + ClearUserActualStatus);
                                }
                            }

                            // Each of the four messages below goes to the row's reason when its
                            // flag is set. Otherwise it goes to _transremainingfailedreason. A
                            // newline separates it from any text already there.
                            if (!string.IsNullOrEmpty(_Filterrule))
                            {
                                if (_FileMapOption)
                                {
                                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                                    {
                                        reason += Environment.NewLine;
                                    }
                                    reason += _Filterrule;
                                }
                                else
                                {
                                    if (_transremainingfailedreason != string.Empty && !_transremainingfailedreason.EndsWith(Environment.NewLine))
                                    {
                                        _transremainingfailedreason += Environment.NewLine;
                                    }
                                    _transremainingfailedreason += _Filterrule;
                                }
                            }

                            if (!string.IsNullOrEmpty(FieldsmappingExpressionResult))
                            {
                                if (_FieldTransFormationResult)
                                {
                                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                                    {
                                        reason += Environment.NewLine;
                                    }
                                    reason += FieldsmappingExpressionResult;
                                }
                                else
                                {
                                    if (_transremainingfailedreason != string.Empty && !_transremainingfailedreason.EndsWith(Environment.NewLine))
                                    {
                                        _transremainingfailedreason += Environment.NewLine;
                                    }
                                    _transremainingfailedreason += FieldsmappingExpressionResult;
                                }
                            }

                            if (!string.IsNullOrEmpty(UserMapReasons))
                            {
                                if (UserMapErrorType)
                                {
                                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                                        reason += Environment.NewLine;
                                    reason += UserMapReasons;
                                }
                                else
                                {
                                    if (_transremainingfailedreason != string.Empty && !_transremainingfailedreason.EndsWith(Environment.NewLine))
                                        _transremainingfailedreason += Environment.NewLine;
                                    _transremainingfailedreason += UserMapReasons;
                                }
                            }


                            if (!string.IsNullOrEmpty(_valueMappingReason))
                            {
                                if (IsMetadatValueMappingApplied)
                                {
                                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                                    {
                                        reason += Environment.NewLine;
                                    }

                                    reason += _valueMappingReason;
                                }
                                else
                                {
                                    if (_transremainingfailedreason != string.Empty && !_transremainingfailedreason.EndsWith(Environment.NewLine))
                                    {
                                        _transremainingfailedreason += Environment.NewLine;
                                    }
                                    _transremainingfailedreason += _valueMappingReason;
                                }
                            }


                            if (_skippedByColumnMappingForList)
                            {
                                // This check is for Environment.NewLine, but Constants.NEW_LINE is
                                // what gets appended.
                                if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                                {
                                    reason += Constants.NEW_LINE;
                                }

                                reason = reason + Messages.COLUMN_MAPPING_LABEL_HEADER + _skippedByColumnMappingForListReason;
                            }

                            if (WarningMessage != "")
                            {
                                reason = AppendMessage(reason, Messages.WARNING_LABEL_HEADER + WarningMessage);
                            }


                            // The warnings suffix is added only for rows marked by addrow with a
                            // positive ErrorCount and non-blank reason text. For example, a
                            // created folder with a filter-rule note gets it; an already-existing
                            // folder does not.
                            if (addrow && ErrorCount > 0 && reason.Trim() != string.Empty)
                            {
                                ActualStatus += Messages.TRANS_EXPORTED_WITH_WARNINGS;
                            }
                        }
                    }
                }
                else
                {
                    // Not modifying the folder counts as success, so the caller goes on with the
                    // unchanged target folder.
                    success = true;
                }
            }
            catch (Exception e)
            {
                // An exception here leaves success at whatever value it last had. That is false
                // unless the inner steps had already set it to true.
                localLog.WriteToLog(Constants.EXCEPTION, Messages.EXCEPTION_CREATE_FOLDER, e.Message);
            }
            finally
            {
                if (transactionStarted)
                {
                    AddValuestoReportTable();
                }
            }

            return success;
        }

        /// <summary>
        /// This method is used to check validation for metadata exporting.
        /// </summary>
        /// <param name="targetFolder">Target folder as SPFolder.</param>
        /// <param name="sourceFolder">Source folder as SPFolder.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool ValidationForMetadataExporter(SPFolder targetFolder, SPFolder sourceFolder)
        {
            string sourcefolderrelativeurl = sourceFolder.AbsoluteUrl;
            string targetfolderrelativeurl = targetFolder.AbsoluteUrl;

            AddTransactionRow();
            // Site-level exports are recorded as site rows, and the web validation below is
            // skipped for them.
            ObjectType = SourceObjectType != Constants.OBJECT_TYPE_SITE ? Constants.ITEM_TYPE_FOLDER : Constants.ITEM_TYPE_SITE;
            SourceUrl = sourcefolderrelativeurl;
            SourceParentUrl = sourceFolder.ParentFolder.AbsoluteUrl;
            TargetUrl = targetfolderrelativeurl;
            TargetParentUrl = targetFolder.ParentFolder.AbsoluteUrl;
            ErrorCount = 0;
            reason = "";
            ActualStatus = "";
            // The remaining-reason text is cleared for each folder, so messages from an earlier
            // folder do not carry over.
            _transremainingfailedreason = string.Empty;

            starttime = DateTime.Now;
            UpdateTransactionRow();

            if (SourceObjectType != Constants.OBJECT_TYPE_SITE)
            {
                ValidateForWeb(sourcefolderrelativeurl);
            }

            CheckWorkFlows(targetFolder, sourceFolder);

            // Clearing of mapped users is reported as not applied while the mapping is not loaded.
            // The message says why: existing items preserved, or the object is a folder.
            if (IsMappedUserExists && !IsUserMappingLoaded && UserMappingList != null)
            {
                if (IsExistingPreserved)
                {
                    ClearUserActualStatus = AppendMessage(Messages.CLEAR_USER_NOT_APPLIED_PRESERVED, ClearUserActualStatus);
                }
                else
                {
                    ClearUserActualStatus = AppendMessage(Messages.CLEAR_USER_NOT_APPLIED_FOLDER, ClearUserActualStatus);
                }
            }
            // This always returns true. The checks only fill in the transaction row.
            return true;
        }
        #endregion

        #region LibraryExporter Implementation

        /// <summary>
        /// This method is used to checkout the file in target.
        /// </summary>
        /// <param name="temptargetFile">Target file as SPFile.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool CheckOutFile(SPFile temptargetFile)
        {
            bool success = true;
            string errormessage = string.Empty;

            try
            {


                // A false return from CheckOut is reported the same way as an exception, just
                // without a reason text.
                success = temptargetFile.CheckOut();



            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_CHECKOUT_FILE;
                    if (errormessage != string.Empty)
                    {
                        // reason is replaced, not appended, so any earlier reason on this row is
                        // lost.
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }

        /// <summary>
        /// This method is used to undo check out a file in a document library.
        /// </summary>
        /// <param name="temptargetFile">Target file as SPFile.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool UnDoCheckOutFile(SPFile temptargetFile)
        {
            bool success = true;
            string errormessage = string.Empty;

            try
            {


                success = temptargetFile.UndoCheckOut();

            }
            catch (System.Web.Services.Protocols.SoapException SPval)
            {
                errormessage = SPval.Detail != null ? SPval.Detail.InnerText : SPval.Message;
                success = false;
            }
            catch (Exception exe)
            {
                errormessage = exe.Message;
                success = false;
            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_UNDO_CHECKOUT_FILE;
                    if (errormessage != string.Empty)
                    {
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }

        /// <summary>
        /// This method is used to checkin the file in target.
        /// </summary>
        /// <param name="temptargetFile">Target file as SPFile.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool CheckInFile(SPFile temptargetFile)
        {
            bool success = true;
            string errormessage = string.Empty;
            string tempCheckinComment = string.Empty;

            try
            {
                tempCheckinComment = GetTransformedCheckinComment(Comments, false);
                temptargetFile.CheckIn(tempCheckinComment, false);
            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;
                // One retry with a newly computed comment. If the retry succeeds, no error is
                // reported, and the first exception is only kept in errormessage.
                tempCheckinComment = GetTransformedCheckinComment(Comments, false);
                try
                {
                    temptargetFile.CheckIn(tempCheckinComment, false);
                    success = true;
                }
                catch (Exception)
                {
                    success = false;
                }

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_CHECKIN_FILE;
                    if (errormessage != string.Empty)
                    {
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }


        /// <summary>
        /// This method is used to checkin the file in target.
        /// </summary>
        /// <param name="temptargetFile">Target file as SPFile.</param>
        /// <param name="CheckInType">Type of the checkin.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool CheckInFile(SPFile temptargetFile, CheckInType CheckInType)
        {
            bool success = true;
            string errormessage = string.Empty;
            string tempCheckinComment = string.Empty;

            try
            {
                tempCheckinComment = GetTransformedCheckinComment(Comments, false);
                // Unlike the overload without a check-in type, this one does not retry.
                temptargetFile.CheckIn(tempCheckinComment, CheckInType);
            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_CHECKIN_FILE;
                    if (errormessage != string.Empty)
                    {
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }

        /// <summary>
        /// This method is used to overwrite checkin the file in target.
        /// </summary>
        /// <param name="temptargetFile">Target file as SPFile.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool OverWriteCheckInFile(SPFile temptargetFile)
        {
            bool success = true;
            string errormessage = string.Empty;
            string tempCheckinComment = string.Empty;

            try
            {
                tempCheckinComment = GetTransformedCheckinComment(Comments, false);
                // Overwrite check-in uses the same comment transformation as a normal check-in.
                temptargetFile.OverwriteCheckIn(tempCheckinComment);
            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_OVERWRITE_CHECKIN_FILE;
                    if (errormessage != string.Empty)
                    {
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }

        /// <summary>
        /// This method is used to get comments after applying supported transformations.
        /// </summary>
        /// <param name="tempCheckinComment">Checkin comment.</param>
        /// <param name="IsCheckinMetadataSettings">True if its initial checkin metadata transformation.</param>
        /// <returns>Returns transformed comments.</returns>
        private string GetTransformedCheckinComment(string tempCheckinComment, bool IsCheckinMetadataSettings)
        {
            string tempUpdatedCheckinComment = string.Empty;
            string tempCurrentUserName = _targetAccountName;

            try
            {

                tempUpdatedCheckinComment = tempCheckinComment;
                // The placeholders are replaced only when a fixed comment is configured. Otherwise
                // the source comment passes through as it is.
                if (myhelper.FileOptions.CheckInCommentOption == CheckInCommentOptions.UseTheFollowingCheckInComment)
                {
                    if (IsCheckinMetadataSettings)
                    {
                        // For initial check-in metadata, the current-user prefix is first turned
                        // into the target prefix. The editor placeholder then gets the target
                        // account name carrying that same prefix.
                        tempUpdatedCheckinComment = tempUpdatedCheckinComment.Replace(Constants.CURRENT_USER_PREFIX, Constants.TARGET_CURRENT_USER_PREFIX);
                        tempUpdatedCheckinComment = tempUpdatedCheckinComment.Replace(Constants.ORIGINAL_AUTHOR, SourceCreatedBy);
                        // The account name is used as it is if it already holds the target prefix.
                        // Otherwise its source prefix is swapped, so the editor placeholder always
                        // comes out with the target prefix.
                        if (tempCurrentUserName.Contains(Constants.TARGET_CURRENT_USER_PREFIX))
                        {
                            tempUpdatedCheckinComment = tempUpdatedCheckinComment.Replace(Constants.ORIGINAL_EDITOR, tempCurrentUserName);
                        }
                        else
                        {
                            tempUpdatedCheckinComment = tempUpdatedCheckinComment.Replace(Constants.ORIGINAL_EDITOR, tempCurrentUserName.Replace(Constants.CURRENT_USER_PREFIX, Constants.TARGET_CURRENT_USER_PREFIX));
                        }
                    }
                    else
                    {
                        tempUpdatedCheckinComment = tempUpdatedCheckinComment.Replace(Constants.ORIGINAL_AUTHOR, SourceCreatedBy);
                        tempUpdatedCheckinComment = tempUpdatedCheckinComment.Replace(Constants.ORIGINAL_EDITOR, tempCurrentUserName);
                    }
                }
            }
            catch (Exception ex)
            {
                // A failed transformation yields an empty comment instead of an exception, so the
                // check-in still goes ahead.
                tempUpdatedCheckinComment = string.Empty;
                localLog.WriteToLog(Constants.EXCEPTION, Messages.EXCEPTION_GET_TRANSFORM_VALUE, ex.Message);
            }

            return tempUpdatedCheckinComment;
        }

        /// <summary>
        /// This method is used to delete file in target.
        /// </summary>
        /// <param name="temptargetFile">Target file as SPFile.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool DeleteFile(SPFile temptargetFile)
        {
            bool success = true;
            string errormessage = string.Empty;

            try
            {


                success = temptargetFile.Delete();

            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_DELETE_FILE;
                    if (errormessage != string.Empty)
                    {
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }
        private bool DeleteListItem(SPListItem item)
        {
            bool success = true;
            string errormessage = string.Empty;

            try
            {


                success = item.Delete();

            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_DELETE_ITEM;
                    if (errormessage != string.Empty)
                    {
                        reason = reason + Messages.ERROR_REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }
        private bool DeleteFolder(SPFolder folder)
        {
            bool success = true;
            string errormessage = string.Empty;

            try
            {


                success = folder.Delete();

            }
            catch (Exception e)
            {
                errormessage = e.Message;
                success = false;

            }
            finally
            {
                if (!success)
                {
                    reason = Messages.ERROR_DELETE_FOLDER;
                    if (errormessage != string.Empty)
                    {
                        // This uses Constants.REASON_LABEL_HEADER, whereas the other delete and
                        // check-out helpers use Messages.ERROR_REASON_LABEL_HEADER.
                        reason = reason + Constants.REASON_LABEL_HEADER + errormessage;
                    }
                }


            }
            return success;
        }

        /// <summary>
        /// This method is used to check validation for document exporting.
        /// </summary>
        /// <param name="targetItem">Target SPListItem.</param>
        /// <param name="TotalNoOfObjectsToProcess">Total No Of Objects of the item.</param>
        /// <returns>Returns true if success else false.</returns>
        private bool SiteValidationForDocumentExporter(SPListItem targetItem, double TotalNoOfObjectsToProcess)
        {


            // A target item that does not exist is reported as newly exported. IsSPObjectExists is
            // set so that later calls take the last branch.
            if (targetItem.Exists != true)
            {
                IsSPObjectExists = true;
                ErrorCount = 1;
                ActualStatus = Messages.TRANS_DOCUMENT_SUCCESFULLY_EXPORTED;
            }
            else if (IsSPObjectExists != true)
            {
                // The existing target is handled only on the first call. After that, overwrite
                // only changes the status text.
                IsSPObjectExists = true;

                ExistingItemSettingsOptions optionsvalue = myhelper.ItemOptions.Option;

                if (optionsvalue == ExistingItemSettingsOptions.Overwrite)
                {

                    // When overwrite is configured, the existing target item is deleted so that it
                    // can be created again.
                    if (!DeleteListItem(targetItem))
                    {
                        // On a failed delete, the row is written at once with code -3. The item's
                        // objects count as completed so progress keeps moving. false tells the
                        // caller to skip the item.
                        ErrorCount = -3;
                        ActualStatus = Messages.ERROR_EXISTING_FILE_NOT_DELETED;
                        AddValuestoReportTable();
                        TotalNoOfObjectsCompleted = TotalNoOfObjectsCompleted + TotalNoOfObjectsToProcess;
                        UpdateTransactionRow();
                        localdata = true;
                        return false;
                    }
                    // The status is reset so that Exists no longer reports the deleted item.
                    targetItem.ResetStatus();
                    IsListItemExists = false;
                    // Code 3 marks a target that was replaced. Code 1 marks a new one.
                    ErrorCount = 3;
                    ActualStatus = Messages.TRANS_EXISTING_FILE_DELETED;

                }
            }
            else if (myhelper.ItemOptions.Option == ExistingItemSettingsOptions.Overwrite)
            {
                {
                    ErrorCount = 3;
                    ActualStatus = Messages.TRANS_TARGET_EXISTING_CONTENT_OVERWRITTEN;

                }
            }
            return true;
        }
        private bool SiteValidationForFolderExporter(SPFolder targetItem, double TotalNoOfObjectsToProcess)
        {


            // This branch runs only for a non-null folder whose associated item is missing. A null
            // folder falls through to the existing-item handling.
            if (targetItem != null && targetItem.AssociatedItem != null && targetItem.AssociatedItem.Exists != true)
            {
                IsSPObjectExists = true;
                ErrorCount = 1;
                ActualStatus = Messages.TRANS_FOLDER_SUCCESFULLY_EXPORTED;
            }
            else if (IsSPObjectExists != true)
            {
                IsSPObjectExists = true;

                ExistingItemSettingsOptions optionsvalue = myhelper.ItemOptions.Option;

                if (optionsvalue == ExistingItemSettingsOptions.Overwrite)
                {
                    // The folder is deleted when overwrite is configured. Unlike the document
                    // path, no status reset follows.
                    if (!DeleteFolder(targetItem))
                    {
                        ErrorCount = -3;
                        ActualStatus = Messages.ERROR_EXISTING_FOLDER_NOT_DELETED;
                        AddValuestoReportTable();
                        TotalNoOfObjectsCompleted = TotalNoOfObjectsCompleted + TotalNoOfObjectsToProcess;
                        UpdateTransactionRow();
                        localdata = true;
                        return false;
                    }
                    IsListItemExists = false;
                    ErrorCount = 3;
                    ActualStatus = Messages.TRANS_EXISTING_FOLDER_DELETED;
                }
            }
            return true;
        }

        /// <summary>
        /// This method is used to check validation for document exporting.
        /// </summary>
        /// <param name="targetItem">Target SPListItem.</param>
        /// <param name="item">Relative url of the item.</param>
        /// <param name="TotalNoOfObjectsToProcess">Total No Of Objects of the item.</param>
        /// <returns>Returns true if the item has to be exported else false.</returns>
        private bool ValidationForDocumentExporter(SPListItem targetItem, string item, double TotalNoOfObjectsToProcess)
        {
            starttime = DateTime.Now;
            CreateTransRow();

            TargetUrl = targetItem.AbsoluteUrl;
            IsListItemExists = targetItem.Exists;
            if (IsListItemExists)
            {
                // The target version is recorded only when the item exists.
                TargetVersion = targetItem.Version.ToString();
            }

            CheckWorkFlows(targetItem, item);
            IsValidated = true;

            // Filter exclusion gets code -10, but only if no status was set earlier in this row.
            if (IsFilteredOut && ActualStatus == "")
            {
                ErrorCount = -10;
                ActualStatus = Messages.TRANS_ITEM_EXCLUDED_BY_FILTER;
            }

            if (IsMappedUserExists && !IsUserMappingLoaded && UserMappingList != null)
            {
                if (!IsValidated || IsExistingPreserved || IsExistingSkipped)
                {
                    ClearUserActualStatus = AppendMessage(Messages.CLEAR_USER_NOT_APPLIED_SKIPPED, ClearUserActualStatus);
                }
                else
                {
                    ClearUserActualStatus = AppendMessage(Messages.CLEAR_USER_NOT_APPLIED_DOCUMENT, ClearUserActualStatus);
                }
            }

            // Skipped and preserved statuses are added after any existing status on a new line. If
            // the status was empty, they set code -10.
            if (IsExistingSkipped)
            {
                if (ActualStatus == "")
                {
                    ErrorCount = -10;
                    ActualStatus = "";
                }
                else
                {
                    ActualStatus += Constants.NEW_LINE;
                }
                ActualStatus += Messages.TRANS_SKIPPED_EXISTING;
            }

            if (IsExistingPreserved)
            {
                if (ActualStatus == "")
                {
                    ErrorCount = -10;
                    ActualStatus = "";
                }
                else
                {
                    ActualStatus += Constants.NEW_LINE;
                }
                ActualStatus += Messages.TRANS_DOCUMENT_PRESERVED_EXISTING;
            }

            // Documents stop here only when filtered out. Skipped or preserved documents still
            // return true and are handled by the caller.
            if (IsFilteredOut)
            {
                if (IsMappedUserExists)
                {
                    if (!IsUserMappingReported && IsUserMappingLoaded)
                    {
                        IsUserMappingReported = true;
                        CreateUserMappingReport();
                    }

                    if (!string.IsNullOrEmpty(ClearUserActualStatus))
                    {
                        UpdateStatusToExcel(ClearMappedUserList, ClearUserActualStatus);
                        reason = AppendMessage(reason, Messages.USER_MAPPING_LABEL_HEADER + ClearUserActualStatus);
                    }
                }

                if (!string.IsNullOrEmpty(_Filterrule) && _FileMapOption)
                {
                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                    {
                        reason += Environment.NewLine;
                    }
                    reason += _Filterrule;
                }

                if (!string.IsNullOrEmpty(FieldsmappingExpressionResult) && _FieldTransFormationResult)
                {
                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                    {
                        reason += Environment.NewLine;
                    }
                    reason += FieldsmappingExpressionResult;
                }

                if (!string.IsNullOrEmpty(UserMapReasons) && UserMapErrorType)
                {
                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                    {
                        reason += Environment.NewLine;
                    }
                    reason += UserMapReasons;
                }

                if (!string.IsNullOrEmpty(_valueMappingReason) && IsMetadatValueMappingApplied)
                {
                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                    {
                        reason += Environment.NewLine;
                    }
                    reason += _valueMappingReason;
                }

                if (_skippedByColumnMappingForList)
                {
                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                    {
                        reason += Constants.NEW_LINE;
                    }
                    reason = reason + Messages.COLUMN_MAPPING_LABEL_HEADER + _skippedByColumnMappingForListReason;
                }

                if (WarningMessage != "")
                {
                    reason = AppendMessage(reason, Messages.WARNING_LABEL_HEADER + WarningMessage);
                }

                // The title is cleared so the filtered row shows no target title.
                TargetTitle = "";
                // Filtered items count as completed so overall progress reaches its total.
                TotalNoOfObjectsCompleted += TotalNoOfObjectsToProcess;
                AddValuestoReportTable();
                UpdateTransactionRow();
                return false;
            }
            return true;
        }

        /// <summary>
        /// This method is used to check validation for item exporting.
        /// </summary>
        /// <param name="targetItem">Target SPListItem.</param>
        /// <param name="item">Relative url of the item.</param>
        /// <param name="TotalNoOfObjectsToProcess">Total No Of Objects of the item.</param>
        /// <returns>Returns true if the item has to be exported else false.</returns>
        private bool ValidationForFolderExporter(SPListItem targetItem, string item, double TotalNoOfObjectsToProcess)
        {
            starttime = DateTime.Now;
            CreateTransRow();

            TargetUrl = targetItem.AbsoluteUrl;
            IsListItemExists = targetItem.Exists;
            if (IsListItemExists)
            {
                TargetVersion = targetItem.Version.ToString();
            }

            CheckWorkFlows(targetItem, item);
            IsValidated = true;

            if (IsFilteredOut && ActualStatus == "")
            {
                ErrorCount = -10;
                ActualStatus = Messages.TRANS_ITEM_EXCLUDED_BY_FILTER;
            }

            if (IsMappedUserExists && !IsUserMappingLoaded && UserMappingList != null)
            {
                if (IsExistingPreserved || IsExistingSkipped)
                {
                    ClearUserActualStatus = AppendMessage(Messages.CLEAR_USER_NOT_APPLIED_SKIPPED, ClearUserActualStatus);
                }
                else
                {
                    ClearUserActualStatus = AppendMessage(Messages.CLEAR_USER_NOT_APPLIED_ITEM, ClearUserActualStatus);
                }
            }

            if (IsExistingSkipped)
            {
                if (ActualStatus == "")
                {
                    ErrorCount = -10;
                    ActualStatus = "";
                }
                else
                {
                    ActualStatus += Constants.NEW_LINE;
                }
                ActualStatus += Messages.TRANS_SKIPPED_EXISTING;
            }

            if (IsExistingPreserved)
            {
                if (ActualStatus == "")
                {
                    ErrorCount = -10;
                    ActualStatus = "";
                }
                else
                {
                    ActualStatus += Constants.NEW_LINE;
                }
                ActualStatus += Messages.TRANS_ITEM_PRESERVED_EXISTING;
            }

            // Unlike documents, items also stop here when skipped as existing.
            if (IsExistingSkipped || IsFilteredOut)
            {
                if (IsMappedUserExists)
                {
                    if (!IsUserMappingReported && IsUserMappingLoaded)
                    {
                        IsUserMappingReported = true;
                        CreateUserMappingReport();
                    }

                    UpdateStatusToExcel(ClearMappedUserList, ClearUserActualStatus);
                    reason = AppendMessage(reason, Messages.USER_MAPPING_LABEL_HEADER + ClearUserActualStatus);
                }

                if (_skippedByColumnMappingForList)
                {
                    if (reason != string.Empty && !reason.EndsWith(Environment.NewLine))
                    {
                        reason += Constants.NEW_LINE;
                    }
                    reason = reason + Messages.COLUMN_MAPPING_LABEL_HEADER + _skippedByColumnMappingForListReason;
                }

                if (WarningMessage != "")
                {
                    reason = AppendMessage(reason, Messages.WARNING_LABEL_HEADER + WarningMessage);
                }

                TotalNoOfObjectsCompleted += TotalNoOfObjectsToProcess;
                AddValuestoReportTable();
                UpdateTransactionRow();
                return false;
            }
            return true;
        }
        #endregion

        #region "ViewExporter Implementation"
        /// <summary>
        /// This method is used to export all new views to target.
        /// </summary>
        private void ExportSPViews()
        {
            SPView view = null;
            string Message = string.Empty;
            // IsProvisioningAPI decides which result check runs in the finally block: a null view
            // for direct add, or a non-empty Message for provisioning.
            bool IsProvisioningAPI = false;

            try
            {
                if (myhelper.Metadata.ExportSharePointViews != ExportSharePointViews.No)
                {
                    if (myItemStatistics != null && myItemStatistics.ViewToMapColl.Count > 0)
                    {

                        foreach (SPView tview in myItemStatistics.ViewToMapColl)
                        {
                            string tviewurl = tview.Url;
                            string tempactualstatus = string.Empty;
                            view = null;
                            try
                            {
                                SPviewstotal += 1;
                                SourceVersion = "";
                                // The source web's server-relative path is stripped and the rest
                                // is appended to the parent web URL. For example,
                                // "/sites/a/Lists/L/All.aspx" with web path "/sites/a" gives
                                // parent URL + "/Lists/L/All.aspx".
                                tviewurl = tviewurl.Replace(_sourceWeb.ServerRelativeUrl, "");

                                if (tviewurl.StartsWith("/"))
                                {
                                    SourceUrl = _sourceWeb.ParentWeb.Url + tviewurl;
                                }
                                else
                                {
                                    SourceUrl = _sourceWeb.ParentWeb.Url + "/" + tviewurl;
                                }

                                SourceParentUrl = _sourceWeb.AbsoluteUrl;
                                SourceTitle = tview.Title;

                                TargetParentUrl = _targetWeb.AbsoluteUrl;

                                if (IsExportUsingProvisioning)
                                {
                                    IsProvisioningAPI = true;
                                    tempactualstatus = Helper.CreateNewView(_targetWeb.AbsoluteUrl, tview, ref Message);

                                    // The returned URL is made relative to the target web, the
                                    // same way as for direct adds.
                                    tempactualstatus = tempactualstatus.Replace(_targetWeb.ServerRelativeUrl, "");
                                }
                                else
                                {
                                    IsProvisioningAPI = false;
                                    view = _targetWeb.Views.Add(tview);
                                    if (view != null)
                                    {
                                        tempactualstatus = view.Url;
                                        tempactualstatus = tempactualstatus.Replace(_targetWeb.ServerRelativeUrl, "");
                                    }
                                }


                            }
                            catch (Exception e)
                            {

                                localLog.WriteToLog(Constants.ERROR, Messages.ERROR_EXPORT_APP_PAGE, e.Message);
                                reason = e.Message;
                            }
                            finally
                            {
                                if (view == null && !IsProvisioningAPI)
                                {
                                    SPviewfailed += 1;
                                    ErrorCount = -5;
                                    ActualStatus = Messages.ERROR_EXPORT_VIEW;
                                }
                                else if (IsProvisioningAPI && !string.IsNullOrEmpty(Message))
                                {
                                    SPviewfailed += 1;
                                    ErrorCount = -5;
                                    ActualStatus = Messages.ERROR_EXPORT_VIEW;
                                    reason = Message;
                                }
                                else
                                {
                                    // Success code 3 marks a view that already existed in the
                                    // target. A new view gets code 1.
                                    TargetUrl = _targetWeb.ParentWeb.Url + "/" + tempactualstatus;
                                    TargetTitle = tview.Title;
                                    ErrorCount = 3;
                                    if (myItemStatistics.ExistingViewToMapColl.Contains(tview))
                                    {
                                        ActualStatus = Messages.TRANS_EXPORTED_VIEW_OVERWRITTEN;
                                    }
                                    else
                                    {
                                        ErrorCount = 1;
                                        ActualStatus = Messages.TRANS_EXPORTED_VIEW;
                                    }
                                    SPviewsucceeded += 1;
                                }
                                // One report row is written per view, whatever the outcome.
                                AddValuestoReportTable();
                            }
                        }


                    }

                }
            }
            catch (Exception e)
            {

                localLog.WriteToLog(Constants.ERROR, Messages.FAILED_EXPORT_SP_VIEWS, e.Message);
            }
        }

        /// <summary>
        /// This method is used to Mapping for exsiting Views.
        /// </summary>
        private void ExportModifyedViews()
        {
            try
            {
                // Overwrite mode replaces existing views. Otherwise each mapped existing view is
                // reported as left in place with code 2 and added to SPviewfailed.
                if (myhelper.Metadata.viewOption == ExistingViewSettingsOptions.Overwrite)
                {
                    MapobjectlistFortransaction();
                }
                else if (myItemStatistics.ViewToMapModificationColl.Count > 0)
                {
                    foreach (KeyValuePair<SPView, SPView> SourcetoTarget in myItemStatistics.ViewToMapModificationColl)
                    {
                        SPView tempSPView = SourcetoTarget.Key;
                        string tviewurl = SourcetoTarget.Key.Url;
                        SourceVersion = "";
                        tviewurl = tviewurl.Replace(_sourceWeb.ServerRelativeUrl, "");

                        if (tviewurl.StartsWith("/"))
                        {
                            SourceUrl = _sourceWeb.ParentWeb.Url + tviewurl;
                        }
                        else
                        {
                            SourceUrl = _sourceWeb.ParentWeb.Url + "/" + tviewurl;
                        }


                        SourceParentUrl = _sourceWeb.AbsoluteUrl;
                        SourceTitle = tempSPView.Title;

                        TargetParentUrl = _targetWeb.AbsoluteUrl;
                        string vtviewurl = SourcetoTarget.Value.Url;
                        vtviewurl = vtviewurl.Replace(_targetWeb.ServerRelativeUrl, "");
                        if (vtviewurl.StartsWith("/"))
                        {
                            TargetUrl = _targetWeb.ParentWeb.Url + vtviewurl;
                        }
                        else
                        {
                            TargetUrl = _targetWeb.ParentWeb.Url + "/" + vtviewurl;
                        }

                        TargetTitle = tempSPView.Title;
                        ErrorCount = 2;
                        ActualStatus = Messages.TRANS_EXPORTED_VIEW_EXISTING;
                        SPviewfailed += 1;
                        AddValuestoReportTable();
                    }
                }
            }
            catch (Exception e)
            {
                localLog.WriteToLog(Constants.ERROR, Messages.FAILED_MAP_SP_VIEWS, e.Message);
            }
        }

        /// <summary>
        /// This method is used to export existing SP views.
        /// </summary>
        private void MapobjectlistFortransaction()
        {
            bool sucess = true;
            string errormessage = string.Empty;
            try
            {

                if ((myhelper.Metadata.ExportSharePointViews != ExportSharePointViews.No) && (myItemStatistics != null && myItemStatistics.ViewToMapModificationColl.Count > 0))
                {


                    foreach (KeyValuePair<SPView, SPView> SourcetoTarget in myItemStatistics.ViewToMapModificationColl)
                    {
                        SPView tempSPView = SourcetoTarget.Key;
                        SPView tempSPView1 = SourcetoTarget.Value;
                        string tviewurl = SourcetoTarget.Key.Url;
                        bool val = false;
                        // sucess is reset for each view, so one failure does not mark the later
                        // views as failed.
                        sucess = true;
                        errormessage = string.Empty;

                        try
                        {
                            SPviewstotal += 1;
                            SourceVersion = "";

                            // The target view is deleted, and added again later, only when every
                            // source view field exists in the target web. Otherwise the existing
                            // target view is updated in place.
                            if (IsPresentAllViewFiledsInTarget(tempSPView, tempSPView1))
                            {
                                val = tempSPView1.Delete();
                            }

                            tviewurl = tviewurl.Replace(_sourceWeb.ServerRelativeUrl, "");

                            if (tviewurl.StartsWith("/"))
                            {
                                SourceUrl = _sourceWeb.ParentWeb.Url + tviewurl;
                            }
                            else
                            {
                                SourceUrl = _sourceWeb.ParentWeb.Url + "/" + tviewurl;
                            }

                            SourceParentUrl = _sourceWeb.AbsoluteUrl;
                            SourceTitle = tempSPView.Title;

                            TargetParentUrl = _targetWeb.AbsoluteUrl;

                            if (IsExportUsingProvisioning)
                            {
                                if (val)
                                {
                                    Helper.CreateNewView(_targetWeb.AbsoluteUrl, tempSPView, ref errormessage);
                                }
                                else
                                {
                                    Helper.ModifyExistingView(_targetWeb.AbsoluteUrl, tempSPView, ref errormessage);
                                }
                                if (!string.IsNullOrEmpty(errormessage))
                                {
                                    sucess = false;
                                }
                            }
                            else
                            {
                                if (val)
                                {
                                    _targetWeb.Views.Add(tempSPView);
                                }
                                else
                                {
                                    tempSPView1.Update(tempSPView);
                                }
                            }

                        }
                        catch (Exception e)
                        {
                            sucess = false;
                            errormessage = e.Message;

                            localLog.WriteToLog(Constants.ERROR, Messages.FAILED_OVERWRITE_SP_VIEWS, e.Message);

                        }
                        finally
                        {
                            if (sucess)
                            {
                                // The reported target URL is taken from the target view object,
                                // not from the newly added view.
                                tviewurl = tempSPView1.Url;
                                tviewurl = tviewurl.Replace(_targetWeb.ServerRelativeUrl, "");
                                if (tviewurl.StartsWith("/"))
                                {
                                    TargetUrl = _targetWeb.ParentWeb.Url + tviewurl;
                                }
                                else
                                {
                                    TargetUrl = _targetWeb.ParentWeb.Url + "/" + tviewurl;
                                }


                                TargetTitle = tempSPView.Title;
                                ErrorCount = 3;
                                ActualStatus = Messages.TRANS_EXPORTED_VIEW_OVERWRITTEN;
                                Mappedfile += 1;
                            }
                            else
                            {
                                SPviewfailed += 1;
                                ErrorCount = -5;
                                TargetTitle = tempSPView.Title;
                                ActualStatus = Messages.ERROR_OVERWRITE_VIEW;
                                reason = errormessage;
                            }
                            AddValuestoReportTable();
                        }

                    }
                }
            }
            catch (Exception e)
            {
                localLog.WriteToLog(Constants.ERROR, Messages.FAILED_OVERWRITE_SP_VIEWS, e.Message);
            }
        }

        /// <summary>
        /// This method is used to check whether all fields of a view are present in target. 
        /// </summary>
        /// <param name="mySPView">SPView of Source.</param>
        /// <param name="mySPView1">SPView of Target.</param>
        /// <returns>Returns True if present else False.</returns>
        private bool IsPresentAllViewFiledsInTarget(SPView mySPView, SPView mySPView1)
        {
            bool IsPresent = false;
            int IsPresentCount = 0;
            // A source view field counts as present when a target web field has the same internal
            // name (ordinal, case-sensitive). The inner loop stops at the first match, so each
            // view field counts at most once.
            foreach (SPField myTarField in mySPView.ViewFields)
            {
                foreach (SPField mySourField in _targetWeb.Fields)
                {
                    if (string.Equals(myTarField.InternalName, mySourField.InternalName))
                    {
                        IsPresentCount += 1;
                        break;
                    }
                }
            }
            // All view fields must match. For example, 5 view fields with 4 found gives false. A
            // view with no fields gives 0 == 0, which is true.
            if (IsPresentCount == mySPView.ViewFields.Count)
            {
                IsPresent = true;
            }
            return IsPresent;
        }
        #endregion
    }
}

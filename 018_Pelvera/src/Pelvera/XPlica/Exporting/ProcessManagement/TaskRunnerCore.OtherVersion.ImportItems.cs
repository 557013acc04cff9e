/*
 * Imports folders, document sets, documents and list items into a destination list, recording the
 * outcome of each processed object as a result entry. Results pass through shared properties such
 * as ObjectType, CurntSourceUrl, ErrorCode, StatusMessage and DetailedMessage. An entry is added
 * with AddResultEntry or AddItemResultEntry, these properties are filled in, and UpdateResultEntry
 * is called once the outcome is known, so any step that sets them must run between those calls.
 * The gate methods CanImportRemoteItem, CanOverwriteRemoteItem and CanOverwriteListItem validate a
 * target and, when they reject it, update the entry and advance progress themselves, which leaves
 * ImportDocument and ImportListItem to report only items that pass. Check-out, check-in, publish
 * and delete wrappers turn exceptions into a false result plus a DetailedMessage, and the view
 * methods create, update or overwrite list views with one entry per view.
 */
using System;
using System.Collections.Generic;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.Office.Application;
using Pelvera.XPlica.Exporting;
using Pelvera.Office.SharePoint.Remoting;
using Pelvera.Office.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.SharePointManagement.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Exceptions;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Creates or finds the destination folder or document set for a source child item under
        /// the destination parent remObjectItem, then reports the outcome. Returns false when
        /// creation fails or, where a metadata update is attempted, when that update fails. When
        /// allowOverwrite is false it returns true at once and does nothing else. destRomListItem
        /// receives the resolved destination child, or the parent when the lookup is never reached
        /// or throws.
        /// </summary>
        private bool ImportChildItem(IRomListItem romListItem, IRomListItem remObjectItem, bool allowOverwrite, out IRomListItem destRomListItem)
        {
            bool isSuccess = false;
            bool isResultAdded = false;
            string error;
            bool isFolderCreated = false;
            bool isDocSetCreated = false;
            bool isDocSet = false;
            // The out parameter starts as the parent so the caller still gets a usable item when
            // allowOverwrite is false or the lookup below throws.
            destRomListItem = remObjectItem;

            try
            {
                isResultAdded = false;
                // The shared ListItemMetaData is refreshed from the source item before any branch,
                // so it changes even when allowOverwrite is false.
                ListItemMetaData = romListItem.GetMetadata();

                if (allowOverwrite)
                {
                    UpdateChildProcessResultInfo(romListItem.GetUrl());

                    // The destination child path is the parent's server-relative path,
                    // SLASH_SEPARATOR and the source name: a parent path P and a source name N
                    // give P, separator, N. Exists is tested on the result later, before anything
                    // is created.
                    string remoteObjectNameWithoutPath = GetNameRemoteObject(romListItem.GetFilePath());
                    string remoteObjectPath = string.Concat(remObjectItem.GetServerRelativePath(), ShareStringResources.SLASH_SEPARATOR, remoteObjectNameWithoutPath);
                    destRomListItem = destinationList.GetItem(remoteObjectNameWithoutPath, remoteObjectPath);

                    #region Set the values to ResultStatistics object

                    // This entry describes the child as a folder with neutral codes, and its
                    // version and modifier columns are set to NOT_APPLICABLE.
                    ObjectType = ShareStringResources.FOLDER_COMMON;
                    CurntSourceUrl = romListItem.GetUrl();
                    CurntSourcePath = romListItem.GetParent().GetUrl();
                    SourceName = romListItem.GetName();
                    CurntDestinationUrl = destRomListItem.GetUrl();
                    CurntDestinationPath = destRomListItem.GetParent().GetUrl();
                    DestinationName = destRomListItem.GetName();
                    ErrorCode = 0;
                    DetailedMessage = "";
                    ModifiedBy = "";
                    StatusMessage = "";
                    SourceVersion = ShareStringResources.NOT_APPLICABLE;
                    SourceModifiedBy = ShareStringResources.NOT_APPLICABLE;
                    VersionLabel = ShareStringResources.NOT_APPLICABLE;
                    ProcessedOn = DateTime.Now;
                    // IsChildItemCanOverwrite, called next, adds a further entry and resets
                    // ErrorCode, StatusMessage, DetailedMessage and the URL fields. It does not
                    // touch SourceName or DestinationName, so those keep the values set here.
                    AddResultEntry();
                    RefreshProgress();

                    #endregion Set the values to ResultStatistics object

                    // IsChildItemCanOverwrite ends with return true, so this branch is entered
                    // whenever allowOverwrite is true; its effect lies in the validation and
                    // bookkeeping it performs.
                    if (IsChildItemCanOverwrite(destRomListItem, romListItem))
                    {
                        isFolderCreated = false;
                        error = string.Empty;
                        // From here on the outer finally calls UpdateResultEntry. An exception
                        // before this point is only logged, and no update is made for the entry
                        // added above.
                        isResultAdded = true;
                        try
                        {
                            // ResetStatus comes before Exists, the same pairing used after a
                            // delete in CanOverwriteRemoteItem.
                            destRomListItem.ResetStatus();
                            if (!destRomListItem.Exists())
                            {
                                // A document set is created only when the source content type ID
                                // begins with DOCUMENT_SET_ID (case-insensitive) and
                                // destinationRomList exists and can update system metadata. Any
                                // other missing destination becomes a plain folder, including a
                                // document-set source when those list conditions fail.
                                if (sourceContentType != null && sourceContentType.ContentTypeId.StartsWith(ShareStringResources.DOCUMENT_SET_ID, StringComparison.InvariantCultureIgnoreCase) && destinationRomList != null && destinationRomList.CanUpdateSystemMetadata)
                                {
                                    isDocSet = true;
                                    // CreateDocumentSet receives the parent's server-relative
                                    // path, the content type ID and the bare name, and reports
                                    // failures through error. In the finally, ST_IMP_DOCSET_FAILED
                                    // replaces the StatusMessage set on failure, and
                                    // DetailedMessage is combined with error.
                                    isSuccess = destinationRomList.CreateDocumentSet(destRomListItem.GetParent().GetServerRelativePath(), sourceContentType.ContentTypeId, remoteObjectNameWithoutPath, true, ref error);
                                    if (isSuccess)
                                    {
                                        isDocSetCreated = true;
                                    }
                                    else
                                    {
                                        ErrorCode = -1;
                                        StatusMessage = ExceptionResource.ST_IMP_DOCSET_CREATE_FAILED;
                                        DetailedMessage = error;
                                    }
                                }
                                else
                                {
                                    isDocSet = false;
                                    // CreateFolder reports failure only by returning false and
                                    // leaves error empty, so the finally sets ST_IMP_FAILED
                                    // without adding any detail.
                                    isSuccess = destRomListItem.CreateFolder();
                                    if (isSuccess)
                                    {
                                        isFolderCreated = true;
                                    }
                                }
                            }
                            else
                            {
                                // An existing destination counts as success with neither created
                                // flag set, so the finally reports it as already existing. Unlike
                                // the creation branch, only the content type is checked to mark it
                                // as a document set.
                                isSuccess = true;
                                if (sourceContentType != null && sourceContentType.ContentTypeId.StartsWith(ShareStringResources.DOCUMENT_SET_ID, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    isDocSet = true;
                                }
                            }
                        }
                        catch (Exception exp)
                        {
                            // Any exception from the existence check or from creation is logged
                            // and turned into a failed result, which the finally then reports.
                            isSuccess = false;
                            error = exp.Message;
                            DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT, ExceptionResource.EX_IMPORT_FOLDER, error);
                        }
                        finally
                        {
                            // hasDetails decides at the end whether ST_SEE_DETAILED_MESSAGE is
                            // appended. It is set for created items when no metadata update is
                            // attempted, and for existing folders or document sets whose metadata
                            // update succeeds.
                            bool hasDetails = false;
                            if (isSuccess)
                            {
                                // Status on success: a created document set gives DOCSET_CREATED,
                                // an existing one DOCSET_ALREADY_EXIST, a created folder
                                // ST_SUCCESS, and an existing folder FOLDER_ALREADY_EXIST. The
                                // metadata step below may replace it.
                                ErrorCode = 1;
                                if (isDocSet)
                                {
                                    if (isDocSetCreated)
                                    {
                                        StatusMessage = ExceptionResource.ST_IMP_DOCSET_CREATED;
                                    }
                                    else
                                    {
                                        StatusMessage = ExceptionResource.ST_IMP_DOCSET_ALREADY_EXIST;
                                    }
                                }
                                else if (isFolderCreated)
                                {
                                    StatusMessage = ExceptionResource.ST_SUCCESS;
                                }
                                else
                                {
                                    StatusMessage = ExceptionResource.ST_IMP_FOLDER_ALREADY_EXIST;
                                }
                                // The folder is counted and recorded with importSessionId before
                                // the metadata step, so a later metadata failure does not undo the
                                // count even though it makes the method return false.
                                importedFoldersCount++;
                                AddImportedItems(romListItem.GetUrl(), ProcessedOn, importSessionId);
                                // Folder metadata is applied only when FolderContentTypeOption is
                                // not None and neither of the shared flags isMetadataSkipped and
                                // isNameChanged is set.
                                if (ExportConfigurationSettings.Metadata.FolderContentTypeOption != FolderContentTypeOptions.None)
                                {
                                    if (!isMetadataSkipped && !isNameChanged)
                                    {
                                        try
                                        {
                                            // isSuccess is reused here, so a failed or throwing
                                            // UpdateMetadata makes the method return false while
                                            // ErrorCode stays 1 and the folder stays counted.
                                            isSuccess = destRomListItem.UpdateMetadata();
                                        }
                                        catch (Exception metadataEx)
                                        {
                                            isSuccess = false;
                                            error = metadataEx.Message;
                                            DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT, ExceptionResource.EX_IMPORT_FOLDER, error);
                                        }
                                        finally
                                        {
                                            if (isSuccess)
                                            {
                                                // Trace: an existing folder or existing document set
                                                // whose update succeeds switches to
                                                // ST_IMP_METADATA_UPDATED and sets hasDetails. A
                                                // newly created folder or document set keeps its
                                                // creation status, and hasDetails stays false.
                                                if (!isFolderCreated && !isDocSet)
                                                {
                                                    hasDetails = true;
                                                    StatusMessage = ExceptionResource.ST_IMP_METADATA_UPDATED;
                                                }
                                                else if (!isDocSetCreated)
                                                {
                                                    if (isDocSet)
                                                    {
                                                        hasDetails = true;
                                                        StatusMessage = ExceptionResource.ST_IMP_METADATA_UPDATED;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // A failed update picks the most specific status it
                                                // can. A created folder gives
                                                // FOLDER_METADATA_FAILED, a created document set
                                                // DOCSET_METADATA_FAILED, and an existing item keeps
                                                // the generic METADATA_UPDATE_FAILED. Any error text
                                                // is combined into DetailedMessage.
                                                StatusMessage = ExceptionResource.ST_IMP_METADATA_UPDATE_FAILED;
                                                if (isFolderCreated)
                                                {
                                                    StatusMessage = ExceptionResource.ST_IMP_FOLDER_METADATA_FAILED;
                                                }
                                                else if (isDocSetCreated)
                                                {
                                                    StatusMessage = ExceptionResource.ST_IMP_DOCSET_METADATA_FAILED;
                                                }
                                                if (error != string.Empty)
                                                {
                                                    DetailedMessage = CombineMessages(error, DetailedMessage);
                                                }
                                            }
                                        }
                                    }
                                    else if (isFolderCreated || isDocSetCreated)
                                    {
                                        // When metadata is skipped or the item was renamed,
                                        // created items keep their creation status and get
                                        // hasDetails. Existing document sets and folders report
                                        // that their metadata was skipped.
                                        hasDetails = true;
                                    }
                                    else if (isDocSet)
                                    {
                                        StatusMessage = ExceptionResource.ST_IMP_DOCSET_METADATA_SKIPPED;
                                    }
                                    else
                                    {
                                        StatusMessage = ExceptionResource.ST_IMP_FOLDER_METADATA_SKIPPED;
                                    }
                                }
                                else if (isFolderCreated && !isDocSet)
                                {
                                    // With FolderContentTypeOption None, only newly created
                                    // folders or document sets get hasDetails; existing ones keep
                                    // their already-exist status.
                                    hasDetails = true;
                                }
                                else if (isDocSetCreated)
                                {
                                    if (isDocSet)
                                    {
                                        hasDetails = true;
                                    }
                                }
                                // UpdateItemProperties runs on every success path, whatever the
                                // metadata outcome, and its return value does not affect
                                // isSuccess.
                                UpdateItemProperties(destRomListItem);
                            }
                            else
                            {
                                // Failure uses ErrorCode -1 with a document-set or general failure
                                // status, and the caught error text is combined into
                                // DetailedMessage.
                                ErrorCode = -1;
                                if (isDocSet)
                                {
                                    StatusMessage = ExceptionResource.ST_IMP_DOCSET_FAILED;
                                }
                                else
                                {
                                    StatusMessage = ExceptionResource.ST_IMP_FAILED;
                                }
                                if (error != string.Empty)
                                {
                                    DetailedMessage = CombineMessages(error, DetailedMessage);
                                }
                            }
                            // In validation mode the validation log is started only while
                            // isValidationLogStarted is false. The accumulated validationMessages
                            // are written to it and also appended to DetailedMessage after
                            // VALIDATION_MESSAGE_PREFIX.
                            if (IsValidationModeOn)
                            {
                                if (!isValidationLogStarted && isValidationLogEnabled)
                                {
                                    isValidationLogStarted = true;
                                    StartValidationLog();
                                }
                                WriteValidationLog(validationLogPath, validationMessages);
                                DetailedMessage = CombineMessages(DetailedMessage, string.Concat(ShareStringResources.VALIDATION_MESSAGE_PREFIX, validationMessages));
                            }
                            // A rename note is appended. If DetailedMessage is non-empty and does
                            // not end with FULL_STOP, a SENTENCE_SEPARATOR is added first, so a
                            // message M becomes M, separator, RENAMED_PREFIX, changedName. An
                            // empty message becomes just RENAMED_PREFIX followed by the new name.
                            if (isNameChanged)
                            {
                                if (DetailedMessage != string.Empty && !DetailedMessage.EndsWith(ShareStringResources.FULL_STOP))
                                {
                                    DetailedMessage += ShareStringResources.SENTENCE_SEPARATOR;
                                }
                                DetailedMessage = string.Concat(DetailedMessage, ShareStringResources.RENAMED_PREFIX, changedName);
                            }
                            // The shared additionalMessage is added after ADDITIONAL_INFO_PREFIX
                            // whenever it is non-empty.
                            if (additionalMessage != "")
                            {
                                DetailedMessage = CombineMessages(DetailedMessage, string.Concat(ShareStringResources.ADDITIONAL_INFO_PREFIX, additionalMessage));
                            }
                            // The see-details suffix is added only on success (positive
                            // ErrorCode), when hasDetails is set and DetailedMessage has non-blank
                            // text, so a status never points to an empty detail.
                            if (hasDetails && ErrorCode > 0 && DetailedMessage.Trim() != string.Empty)
                            {
                                StatusMessage += ExceptionResource.ST_SEE_DETAILED_MESSAGE;
                            }
                        }
                    }
                }
                else
                {
                    // Without overwrite permission the child is treated as done: no entry is added
                    // here, nothing is created, and destRomListItem stays the parent.
                    isSuccess = true;
                }
            }
            catch (Exception exp)
            {
                // Exceptions outside the inner handler, including those thrown from its finally,
                // are only logged, and the method then returns whatever isSuccess last held.
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT, ExceptionResource.EX_IMPORT_FOLDER, exp.Message);
            }
            finally
            {
                // UpdateResultEntry runs only after isResultAdded has been set inside the
                // overwrite branch.
                if (isResultAdded)
                {
                    UpdateResultEntry();
                }
            }

            return isSuccess;
        }

        /// <summary>
        /// Resolves the destination child item for a source item under destinationObjItem, using
        /// the same path rule as ImportChildItem. It creates nothing and adds no result entry. If
        /// the lookup throws, the error is logged and destinationObjItem itself is returned.
        /// </summary>
        private IRomListItem CreateItemToDestination(IRomListItem romListItem, IRomListItem destinationObjItem)
        {
            IRomListItem destRomListItem = null;
            try
            {
                destRomListItem = destinationObjItem;
                UpdateChildProcessResultInfo(romListItem.GetUrl());
                string remoteObjectNameWithoutPath = GetNameRemoteObject(romListItem.GetFilePath());
                string remoteObjectPath = string.Concat(destinationObjItem.GetServerRelativePath(), ShareStringResources.SLASH_SEPARATOR, remoteObjectNameWithoutPath);
                destRomListItem = destinationList.GetItem(remoteObjectNameWithoutPath, remoteObjectPath);
            }
            catch (Exception exp)
            {
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_LIST, ExceptionResource.EX_IMPORT_DOCUMENT, exp.Message);
            }
            return destRomListItem;
        }

        /// <summary>
        /// Prepares the result entry and validation for a child folder before it is created. It
        /// adds an entry and fills in source and destination URLs with neutral codes. It registers
        /// non-root source folders, runs both validations, and records a verdict when validation
        /// messages go to the detail rather than to a log. It always returns true, so its effect
        /// lies in the shared state it updates.
        /// </summary>
        private bool IsChildItemCanOverwrite(IRomListItem destinationItem, IRomListItem sourceItem)
        {
            string sourceUrl = sourceItem.GetUrl();
            string destUrl = destinationItem.GetUrl();
            AddResultEntry();
            // ObjectType is LIST_COMMON when processingObjectKind equals ROOT_FOLDER_KIND,
            // otherwise FOLDER_COMMON. The same kind test skips RegisterSourceFolder for the root.
            ObjectType = processingObjectKind != ShareStringResources.ROOT_FOLDER_KIND ? ShareStringResources.FOLDER_COMMON : ShareStringResources.LIST_COMMON;
            CurntSourceUrl = sourceUrl;
            CurntSourcePath = sourceItem.GetParent().GetUrl();
            CurntDestinationUrl = destUrl;
            CurntDestinationPath = destinationItem.GetParent().GetUrl();
            ErrorCode = 0;
            DetailedMessage = "";
            StatusMessage = "";
            ProcessedOn = DateTime.Now;
            RefreshProgress();
            if (processingObjectKind != ShareStringResources.ROOT_FOLDER_KIND)
            {
                RegisterSourceFolder(sourceUrl);
            }
            // The verdict below is chosen after both validation calls and reads isMetadataSkipped
            // as they leave it.
            ValidateItem(destinationItem, sourceItem);
            ValidateFolderRules();
            // A verdict is added only in validation mode, with the validation log disabled and
            // rules loaded. It is passed to CombineMessages as the first argument, with the
            // earlier messages second.
            if (IsValidationModeOn && !isValidationLogEnabled && validationRules != null)
            {
                if (isMetadataSkipped)
                {
                    validationMessages = CombineMessages(ExceptionResource.VAL_METADATA_SKIPPED, validationMessages);
                }
                else
                {
                    validationMessages = CombineMessages(ExceptionResource.VAL_FOLDER_VALID, validationMessages);
                }
            }
            return true;
        }

        /// <summary>
        /// Checks out a file and reports success. A false return and an exception both give false,
        /// and DetailedMessage is then overwritten with ST_CHECK_OUT_FAILED, followed by
        /// DETAILED_MESSAGE_ERROR_PREFIX and the exception text when there was one. On success
        /// DetailedMessage is left unchanged.
        /// </summary>
        private bool CheckOutFile(IRemoteFile remoteFile)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            try
            {
                isSuccess = remoteFile.CheckOut();
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_CHECK_OUT_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Undoes a check-out, using the same reporting pattern as CheckOutFile with
        /// ST_UNDO_CHECK_OUT_FAILED.
        /// </summary>
        private bool UndoCheckOutFile(IRemoteFile remoteFile)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            try
            {
                isSuccess = remoteFile.UndoCheckOut();
            }
            catch (SoapException ex)
            {
                // For a SOAP fault, the inner text of the Detail element is used when present,
                // with the exception message as fallback.
                detailedStatusMessage = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                isSuccess = false;
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_UNDO_CHECK_OUT_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;

        }

        /// <summary>
        /// Checks in a file with a two-step fallback. The first attempt uses a comment built with
        /// separators replaced and passes true. If it throws, a second attempt uses a comment built
        /// without that replacement and passes false. If the retry succeeds, the failure is cleared
        /// and the first error text is dropped.
        /// </summary>
        private bool CheckInFile(IRemoteFile remoteFile)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            string comment = string.Empty;
            try
            {
                comment = BuildCheckInComment(checkInComment, true);
                remoteFile.CheckIn(comment, true);
            }
            catch (Exception ex)
            {
                // detailedStatusMessage keeps the first exception's text, so if the retry also
                // fails it is that first text, not the retry's, that ends up in DetailedMessage.
                detailedStatusMessage = ex.Message;
                isSuccess = false;
                comment = BuildCheckInComment(checkInComment, false);
                try
                {
                    remoteFile.CheckIn(comment, false);
                    isSuccess = true;
                }
                catch (Exception)
                {
                    isSuccess = false;
                }
            }
            finally
            {
                // The CheckIn result is not read here, so success means only that an attempt did
                // not throw.
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_CHECK_IN_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Checks in with an explicit CheckInType and a separator-replaced comment; unlike the
        /// two-argument overload, it makes no second attempt.
        /// </summary>
        private bool CheckInFile(IRemoteFile remoteFile, CheckInType checkInType)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            string comment = string.Empty;
            try
            {
                comment = BuildCheckInComment(checkInComment, true);
                remoteFile.CheckIn(comment, checkInType);
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_CHECK_IN_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Publishes a file with a separator-replaced comment built from checkInComment, reporting
        /// failure with ST_PUBLISH_FAILED in the same pattern as the other file wrappers.
        /// </summary>
        private bool PublishFile(IRemoteFile remoteFile)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            string comment = string.Empty;
            try
            {
                comment = BuildCheckInComment(checkInComment, true);
                remoteFile.Publish(comment);
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_PUBLISH_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Builds a check-in comment from a template. Tokens are filled in only when
        /// CheckInCommentOption is Specified; otherwise the template is returned unchanged. If
        /// anything throws, the error is logged and an empty comment is returned. A null template
        /// when substitution is needed does this, and so does a null user name in the
        /// separator-replacing mode.
        /// </summary>
        private string BuildCheckInComment(string comment, bool replaceSeparators)
        {
            string result = string.Empty;
            string userName = commentUserName;
            try
            {
                result = comment;
                if (ExportConfigurationSettings.FileOptions.CheckInCommentOption == CheckInCommentOptions.Specified)
                {
                    if (replaceSeparators)
                    {
                        // URL separators in the template are turned into backslashes before the
                        // tokens are filled in, so separators inside the substituted source path
                        // are not converted.
                        result = result.Replace(ShareStringResources.URL_SEPARATOR, ShareStringResources.BACK_SLASH);
                        result = result.Replace(ShareStringResources.COMMENT_SOURCE_TOKEN, commentSourcePath);
                        // A user name that already contains a backslash is inserted as it is.
                        // Otherwise its URL separators are turned into backslashes first, so a
                        // name written with URL separators ends up in backslash form.
                        if (userName.Contains(ShareStringResources.BACK_SLASH))
                        {
                            result = result.Replace(ShareStringResources.COMMENT_USER_TOKEN, userName);
                        }
                        else
                        {
                            result = result.Replace(ShareStringResources.COMMENT_USER_TOKEN, userName.Replace(ShareStringResources.URL_SEPARATOR, ShareStringResources.BACK_SLASH));
                        }
                    }
                    else
                    {
                        // Without separator replacement, both tokens are filled with the raw
                        // values; this is the form CheckInFile falls back to after a failed first
                        // attempt.
                        result = result.Replace(ShareStringResources.COMMENT_SOURCE_TOKEN, commentSourcePath);
                        result = result.Replace(ShareStringResources.COMMENT_USER_TOKEN, userName);
                    }
                }
            }
            catch (Exception exp)
            {
                result = "";
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT, ExceptionResource.EX_CHECK_IN_COMMENT, exp.Message);
            }
            return result;
        }

        /// <summary>
        /// Deletes a file, reporting ST_FILE_DELETE_FAILED plus any exception text on failure.
        /// </summary>
        private bool DeleteFile(IRemoteFile remoteFile)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            try
            {
                isSuccess = remoteFile.Delete();
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_FILE_DELETE_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Deletes a remote item with the same pattern, reporting ST_ITEM_DELETE_FAILED.
        /// </summary>
        private bool DeleteRemoteItem(IRemObjectItem remObjectItem)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            try
            {
                isSuccess = remObjectItem.Delete();
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_ITEM_DELETE_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_ERROR_PREFIX, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Deletes a list item, reporting ST_FOLDER_DELETE_FAILED. Unlike the other wrappers, the
        /// exception text is joined with DETAILED_MESSAGE_SEPARATOR rather than
        /// DETAILED_MESSAGE_ERROR_PREFIX.
        /// </summary>
        private bool DeleteListItem(IRomListItem romListItem)
        {
            bool isSuccess = true;
            string detailedStatusMessage = string.Empty;
            try
            {
                isSuccess = romListItem.Delete();
            }
            catch (Exception ex)
            {
                detailedStatusMessage = ex.Message;
                isSuccess = false;
            }
            finally
            {
                if (!isSuccess)
                {
                    DetailedMessage = ExceptionResource.ST_FOLDER_DELETE_FAILED;
                    if (detailedStatusMessage != string.Empty)
                        DetailedMessage = string.Concat(DetailedMessage, ExceptionResource.DETAILED_MESSAGE_SEPARATOR, detailedStatusMessage);
                }
            }
            return isSuccess;
        }

        /// <summary>
        /// Decides whether importing may go on over an existing remote item. A missing item sets a
        /// success status and returns true. On the first check, an existing item is deleted when
        /// the configured option is Overwrite. A failed delete sets ErrorCode -3, updates the
        /// entry, advances progress by progressStep, sets isIntChildItemFailed and returns false.
        /// Any other option, or a later call once isExistenceChecked is set, returns true without
        /// changing the status.
        /// </summary>
        private bool CanOverwriteRemoteItem(IRemObjectItem remObjectItem, double progressStep)
        {
            if (!remObjectItem.Exists())
            {
                isExistenceChecked = true;
                ErrorCode = 1;
                StatusMessage = ExceptionResource.ST_FILE_SUCCESS;
            }
            else if (!isExistenceChecked)
            {
                isExistenceChecked = true;
                ItemOptions.ExistingItemSettingsOptions existingItemOption = ExportConfigurationSettings.ItemOptions.Option;
                if (existingItemOption == ItemOptions.ExistingItemSettingsOptions.Overwrite)
                {
                    if (!DeleteRemoteItem(remObjectItem))
                    {
                        ErrorCode = -3;
                        StatusMessage = ExceptionResource.ST_ITEM_OVERWRITE_FAILED_ACCESSDENIED;
                        UpdateResultEntry();
                        ProcessIndex += progressStep;
                        RefreshProgress();
                        isIntChildItemFailed = true;
                        return false;
                    }
                    // After a successful delete, the item's status is reset and isItemAlreadyExist
                    // is cleared to match; ErrorCode 3 marks the entry as overwritten.
                    remObjectItem.ResetStatus();
                    isItemAlreadyExist = false;
                    ErrorCode = 3;
                    StatusMessage = ExceptionResource.ST_OVERWRITTEN;
                }
            }
            return true;
        }

        /// <summary>
        /// Makes the same decision as CanOverwriteRemoteItem for a destination list item, with
        /// folder-specific messages. A null romListItem or a null GetListItem result does not take
        /// the not-exists branch and is handled like an existing item. Unlike the remote-item
        /// version, no ResetStatus follows a successful delete.
        /// </summary>
        private bool CanOverwriteListItem(IRomListItem romListItem, double progressStep)
        {
            if (romListItem != null && romListItem.GetListItem() != null && !romListItem.GetListItem().Exists())
            {
                isExistenceChecked = true;
                ErrorCode = 1;
                StatusMessage = ExceptionResource.ST_SUCCESS;
            }
            else if (!isExistenceChecked)
            {
                isExistenceChecked = true;
                ItemOptions.ExistingItemSettingsOptions existingItemOption = ExportConfigurationSettings.ItemOptions.Option;
                if (existingItemOption == ItemOptions.ExistingItemSettingsOptions.Overwrite)
                {
                    if (!DeleteListItem(romListItem))
                    {
                        ErrorCode = -3;
                        StatusMessage = ExceptionResource.ST_FOLDER_OVERWRITE_FAILED;
                        UpdateResultEntry();
                        ProcessIndex += progressStep;
                        RefreshProgress();
                        isIntChildItemFailed = true;
                        return false;
                    }
                    isItemAlreadyExist = false;
                    ErrorCode = 3;
                    StatusMessage = ExceptionResource.ST_FOLDER_OVERWRITTEN;
                }
            }
            return true;
        }

        /// <summary>
        /// Returns false with ErrorCode 1 and ST_ITEM_NOT_EXIST when the remote item is absent,
        /// marking the existence check as done. An existing item returns true and changes nothing.
        /// </summary>
        private bool IsRemoteItemExisting(IRemObjectItem remObjectItem, double progressStep)
        {
            if (!remObjectItem.Exists())
            {
                isExistenceChecked = true;
                ErrorCode = 1;
                StatusMessage = ExceptionResource.ST_ITEM_NOT_EXIST;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Adds an item result entry, validates the destination item and decides whether the import
        /// may go ahead. When the item is restricted or CanAllowToImport is true, it fills in and
        /// updates the entry, advances progress by progressStep and returns false. Otherwise it
        /// returns true and leaves the entry for the caller to complete.
        /// </summary>
        private bool CanImportRemoteItem(IRemObjectItem remObjectItem, string destUrl, double progressStep)
        {
            ProcessedOn = DateTime.Now;
            AddItemResultEntry();
            CurntDestinationUrl = remObjectItem.GetUrl();
            // Existence is read once here, and for an existing item its version becomes the
            // entry's VersionLabel.
            isItemAlreadyExist = remObjectItem.Exists();
            if (isItemAlreadyExist)
            {
                VersionLabel = remObjectItem.GetVersion().ToString();
            }
            ValidateItem(remObjectItem, destUrl);
            ValidateItemRules();
            isItemValidated = true;
            // When CanAllowToImport is true and validation left no status, the entry gets
            // ErrorCode -10 and ST_IMPORT_NOT_ALLOWED; any earlier status is kept.
            if (CanAllowToImport && StatusMessage == "")
            {
                ErrorCode = -10;
                StatusMessage = ExceptionResource.ST_IMPORT_NOT_ALLOWED;
            }
            // isItemValidated is set just above, so the verdict here depends on isMetadataSkipped
            // and isItemRestricted.
            if (IsValidationModeOn && !isValidationLogEnabled && validationRules != null)
            {
                if (!isItemValidated || isMetadataSkipped || isItemRestricted)
                {
                    validationMessages = CombineMessages(ExceptionResource.VAL_ITEM_RESTRICTED, validationMessages);
                }
                else
                {
                    validationMessages = CombineMessages(ExceptionResource.VAL_ITEM_VALID, validationMessages);
                }
            }
            // Skip reasons build up in StatusMessage. Example: a restricted, metadata-skipped item
            // with no earlier status gets ST_ITEM_SKIP, the restricted reason, SENTENCE_SEPARATOR,
            // then the metadata reason, with ErrorCode -10. With an earlier status, the reasons
            // are appended after a separator and ErrorCode is left unchanged.
            if (isItemRestricted)
            {
                if (StatusMessage == "")
                {
                    ErrorCode = -10;
                    StatusMessage = ExceptionResource.ST_ITEM_SKIP;
                }
                else
                {
                    StatusMessage += ShareStringResources.SENTENCE_SEPARATOR;
                }
                StatusMessage += ExceptionResource.ST_SKIP_REASON_RESTRICTED;
            }
            // isMetadataSkipped alone adds skip text but does not by itself make the method return
            // false; only isItemRestricted or CanAllowToImport does that.
            if (isMetadataSkipped)
            {
                if (StatusMessage == "")
                {
                    ErrorCode = -10;
                    StatusMessage = ExceptionResource.ST_ITEM_SKIP;
                }
                else
                {
                    StatusMessage += ShareStringResources.SENTENCE_SEPARATOR;
                }
                StatusMessage += ExceptionResource.ST_SKIP_REASON_METADATA;
            }
            // A rejected item gets the same validation, rename and additional-info details as in
            // ImportChildItem, then a cleared DestinationName, a progress step and an entry update
            // before returning false.
            if (isItemRestricted || CanAllowToImport)
            {
                if (IsValidationModeOn)
                {
                    if (!isValidationLogStarted && isValidationLogEnabled)
                    {
                        isValidationLogStarted = true;
                        StartValidationLog();
                    }
                    WriteValidationLog(validationLogPath, validationMessages);
                    DetailedMessage = CombineMessages(DetailedMessage, string.Concat(ShareStringResources.VALIDATION_MESSAGE_PREFIX, validationMessages));
                }
                if (isNameChanged)
                {
                    if (DetailedMessage != string.Empty && !DetailedMessage.EndsWith(ShareStringResources.FULL_STOP))
                    {
                        DetailedMessage += ShareStringResources.SENTENCE_SEPARATOR;
                    }
                    DetailedMessage = string.Concat(DetailedMessage, ShareStringResources.RENAMED_PREFIX, changedName);
                }
                if (additionalMessage != "")
                {
                    DetailedMessage = CombineMessages(DetailedMessage, string.Concat(ShareStringResources.ADDITIONAL_INFO_PREFIX, additionalMessage));
                }
                DestinationName = "";
                ProcessIndex += progressStep;
                UpdateResultEntry();
                RefreshProgress();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Applies the same gate as CanImportRemoteItem to metadata-only imports. A passing item's
        /// validation verdict is VAL_ITEM_METADATA_VALID, and DestinationName is not cleared when
        /// the item is rejected.
        /// </summary>
        private bool CanImportRemoteItemMetadata(IRemObjectItem remObjectItem, string destUrl, double progressStep)
        {
            ProcessedOn = DateTime.Now;
            AddItemResultEntry();
            CurntDestinationUrl = remObjectItem.GetUrl();
            isItemAlreadyExist = remObjectItem.Exists();
            if (isItemAlreadyExist)
            {
                VersionLabel = remObjectItem.GetVersion().ToString();
            }
            ValidateItem(remObjectItem, destUrl);
            ValidateItemRules();
            isItemValidated = true;
            if (CanAllowToImport && StatusMessage == "")
            {
                ErrorCode = -10;
                StatusMessage = ExceptionResource.ST_IMPORT_NOT_ALLOWED;
            }
            if (IsValidationModeOn && !isValidationLogEnabled && validationRules != null)
            {
                if (isMetadataSkipped || isItemRestricted)
                {
                    validationMessages = CombineMessages(ExceptionResource.VAL_ITEM_RESTRICTED, validationMessages);
                }
                else
                {
                    validationMessages = CombineMessages(ExceptionResource.VAL_ITEM_METADATA_VALID, validationMessages);
                }
            }
            if (isItemRestricted)
            {
                if (StatusMessage == "")
                {
                    ErrorCode = -10;
                    StatusMessage = ExceptionResource.ST_ITEM_SKIP;
                }
                else
                {
                    StatusMessage += ShareStringResources.SENTENCE_SEPARATOR;
                }
                StatusMessage += ExceptionResource.ST_SKIP_REASON_RESTRICTED;
            }
            if (isMetadataSkipped)
            {
                if (StatusMessage == "")
                {
                    ErrorCode = -10;
                    StatusMessage = ExceptionResource.ST_ITEM_SKIP;
                }
                else
                {
                    StatusMessage += ShareStringResources.SENTENCE_SEPARATOR;
                }
                StatusMessage += ExceptionResource.ST_SKIP_REASON_METADATA;
            }
            if (isItemRestricted || CanAllowToImport)
            {
                if (IsValidationModeOn)
                {
                    if (!isValidationLogStarted && isValidationLogEnabled)
                    {
                        isValidationLogStarted = true;
                        StartValidationLog();
                    }
                    WriteValidationLog(validationLogPath, validationMessages);
                    DetailedMessage = CombineMessages(DetailedMessage, string.Concat(ShareStringResources.VALIDATION_MESSAGE_PREFIX, validationMessages));
                }
                if (isNameChanged)
                {
                    if (DetailedMessage != string.Empty && !DetailedMessage.EndsWith(ShareStringResources.FULL_STOP))
                    {
                        DetailedMessage += ShareStringResources.SENTENCE_SEPARATOR;
                    }
                    DetailedMessage = string.Concat(DetailedMessage, ShareStringResources.RENAMED_PREFIX, changedName);
                }
                if (additionalMessage != "")
                {
                    DetailedMessage = CombineMessages(DetailedMessage, string.Concat(ShareStringResources.ADDITIONAL_INFO_PREFIX, additionalMessage));
                }
                ProcessIndex += progressStep;
                UpdateResultEntry();
                RefreshProgress();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Resets the view counters, then runs view creation before the update or overwrite pass.
        /// Creation and overwrite both add to cntProcessedViews and cntFailedViews, so the counts
        /// cover one whole call.
        /// </summary>
        private void UpdateAllViews()
        {
            cntProcessedViews = 0;
            cntFailedViews = 0;
            updatedViewsCnt = 0;
            createdViewsCnt = 0;
            CreateSameViewWhereViewType();
            UpdateSameViewWhereViewType();
        }

        /// <summary>
        /// Creates each view listed in DestinationListCreateViews, unless views are excluded, and
        /// writes one result entry per view. When IsRomWSAccessible is true, views are added
        /// through destinationRomList, which reports problems through errorMessage. Otherwise they
        /// are added to the destination list's view collection, and a null returned node counts as
        /// failure.
        /// </summary>
        private void CreateSameViewWhereViewType()
        {
            System.Xml.XmlNode viewXmlNode = null;
            string errorMessage = string.Empty;
            bool viewAdded = false;
            try
            {
                if (ExportConfigurationSettings.Metadata.ExportSharePointViews != SharePointViews.Exclude && destinationListItem != null && destinationListItem.DestinationListCreateViews.Count > 0)
                {
                    foreach (SharePointViewInfo viewInfo in destinationListItem.DestinationListCreateViews)
                    {
                        try
                        {
                            // viewXmlNode is reset for each view so a node from an earlier view
                            // cannot mark this one as added.
                            viewXmlNode = null;
                            cntProcessedViews++;
                            SourceVersion = "";
                            CurntSourceUrl = string.Concat(sourceList.GetRootFolder().GetRelativePath(), viewInfo.GetRelativePath());
                            CurntSourcePath = sourceList.GetUrl();
                            SourceName = viewInfo.GetName();
                            CurntDestinationPath = destinationList.GetUrl();
                            if (IsRomWSAccessible)
                            {
                                viewAdded = true;
                                destinationRomList.AddView(destinationList.GetUrl(), viewInfo, ref errorMessage);
                            }
                            else
                            {
                                viewAdded = false;
                                viewXmlNode = destinationList.GetViews().Add(viewInfo);
                            }
                        }
                        catch (Exception viewEx)
                        {
                            viewAdded = false;
                            DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_LIST, ExceptionResource.EX_IMPORT_VIEW_CREATE_WCF, viewEx.Message);
                            DetailedMessage = viewEx.Message;
                        }
                        finally
                        {
                            // Outcome: no node and no service call means failure with ErrorCode
                            // -5. A service call with a non-empty errorMessage also fails and
                            // copies that text into DetailedMessage. Anything else succeeds, with
                            // ErrorCode 1 and createdViewsCnt incremented.
                            if ((viewXmlNode == null && !viewAdded))
                            {
                                cntFailedViews++;
                                ErrorCode = -5;
                                StatusMessage = ExceptionResource.ST_IMP_VIEW_CREATE_FAILURE;
                            }
                            else if (viewAdded && !string.IsNullOrEmpty(errorMessage))
                            {
                                cntFailedViews++;
                                ErrorCode = -5;
                                StatusMessage = ExceptionResource.ST_IMP_VIEW_CREATE_FAILURE;
                                DetailedMessage = errorMessage;
                            }
                            else
                            {
                                // The destination view URL joins the root folder's relative path
                                // and the view's relative path, inserting URL_SEPARATOR only when
                                // the view path does not begin with one. Root R and view V give R,
                                // separator, V, while a view path that starts with the separator
                                // is appended directly.
                                if (viewInfo.GetRelativePath().StartsWith(ShareStringResources.URL_SEPARATOR))
                                {
                                    CurntDestinationUrl = string.Concat(destinationList.GetRootFolder().GetRelativePath(), viewInfo.GetRelativePath());
                                }
                                else
                                {
                                    CurntDestinationUrl = string.Concat(destinationList.GetRootFolder().GetRelativePath(), ShareStringResources.URL_SEPARATOR, viewInfo.GetRelativePath());
                                }

                                DestinationName = viewInfo.GetName();
                                ErrorCode = 1;
                                StatusMessage = ExceptionResource.ST_IMP_VIEW_CREATE_SUCCESS;
                                createdViewsCnt++;
                            }
                            // UpdateResultEntry runs for every view, whatever the outcome.
                            UpdateResultEntry();
                        }
                    }
                }
            }
            catch (Exception viewEx)
            {
                // Errors outside the per-view handler, such as those from the guard condition, end
                // the loop and are only logged.
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_LIST, ExceptionResource.EX_IMPORT_VIEW_CREATE_WCF, viewEx.Message);
            }
        }

        /// <summary>
        /// Handles views that exist in both lists. With viewOption Overwrite, the pairs are
        /// overwritten. Otherwise each pair in DestinationListUpdateViews is recorded as updated
        /// with ErrorCode 3; this branch only writes result entries and makes no call that changes
        /// a view.
        /// </summary>
        private void UpdateSameViewWhereViewType()
        {
            try
            {
                if (ExportConfigurationSettings.Metadata.viewOption == MetadataSettings.ExistingViewSettingsOptions.Overwrite)
                {
                    OverwriteSameViewWhereViewType();
                }
                else if (destinationListItem.DestinationListUpdateViews.Count > 0)
                {
                    SharePointViewInfo destinationViewInfo;
                    // A null destinationListItem throws here, and the catch below logs it.
                    foreach (KeyValuePair<SharePointViewInfo, SharePointViewInfo> item in destinationListItem.DestinationListUpdateViews)
                    {
                        destinationViewInfo = item.Key;
                        SourceVersion = "";
                        CurntSourceUrl = string.Concat(sourceList.GetRootFolder().GetRelativePath(), destinationViewInfo.GetRelativePath());
                        CurntSourcePath = sourceList.GetUrl();
                        SourceName = destinationViewInfo.GetName();
                        CurntDestinationPath = destinationList.GetUrl();
                        if (destinationViewInfo.GetRelativePath().StartsWith(ShareStringResources.URL_SEPARATOR))
                        {
                            CurntDestinationUrl = string.Concat(destinationList.GetRootFolder().GetRelativePath(), destinationViewInfo.GetRelativePath());
                        }
                        else
                        {
                            CurntDestinationUrl = string.Concat(destinationList.GetRootFolder().GetRelativePath(), ShareStringResources.URL_SEPARATOR, destinationViewInfo.GetRelativePath());
                        }

                        DestinationName = destinationViewInfo.GetName();
                        ErrorCode = 3;
                        StatusMessage = ExceptionResource.ST_IMP_VIEW_UPDATE_SUCCESS;
                        updatedViewsCnt++;
                        UpdateResultEntry();
                    }
                }
            }
            catch (Exception viewEx)
            {
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_LIST, ExceptionResource.EX_IMPORT_VIEW_UPDATE_WCF, viewEx.Message);
            }
        }

        /// <summary>
        /// Overwrites each destination view from its source counterpart, unless views are excluded.
        /// In each pair in DestinationListUpdateViews, the source view is the key and the
        /// destination view is the value. When IsRomWSAccessible is true, the update goes through
        /// destinationRomList and succeeds when errorMessage stays empty. Otherwise the destination
        /// view info is updated in place from the source.
        /// </summary>
        private void OverwriteSameViewWhereViewType()
        {
            bool viewUpdated = true;
            string errorMessage = string.Empty;
            try
            {
                if (ExportConfigurationSettings.Metadata.ExportSharePointViews != SharePointViews.Exclude && destinationListItem != null && destinationListItem.DestinationListUpdateViews.Count > 0)
                {
                    SharePointViewInfo sourceViewInfo, destinationViewInfo;
                    foreach (KeyValuePair<SharePointViewInfo, SharePointViewInfo> view in destinationListItem.DestinationListUpdateViews)
                    {
                        sourceViewInfo = view.Key;
                        destinationViewInfo = view.Value;
                        // viewUpdated and errorMessage are reset for each pair so one view's
                        // failure does not carry over into the next.
                        viewUpdated = true;
                        errorMessage = string.Empty;
                        try
                        {
                            cntProcessedViews++;
                            SourceVersion = "";
                            CurntSourceUrl = string.Concat(sourceList.GetRootFolder().GetRelativePath(), sourceViewInfo.GetRelativePath());
                            CurntSourcePath = sourceList.GetUrl();
                            SourceName = sourceViewInfo.GetName();
                            CurntDestinationPath = destinationList.GetUrl();
                            if (IsRomWSAccessible)
                            {
                                destinationRomList.UpdateView(destinationList.GetUrl(), sourceViewInfo, ref errorMessage);
                                viewUpdated = string.IsNullOrEmpty(errorMessage);
                            }
                            else
                            {
                                destinationViewInfo.UpdateFrom(sourceViewInfo);
                            }
                        }
                        catch (Exception viewEx)
                        {
                            viewUpdated = false;
                            errorMessage = viewEx.Message;
                            DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_LIST, ExceptionResource.EX_IMPORT_EXISTING_VIEWS, viewEx.Message);
                        }
                        finally
                        {
                            // Success gives ErrorCode 1 and increments updatedViewsCnt. Failure
                            // gives ErrorCode -5, increments cntFailedViews and copies
                            // errorMessage into DetailedMessage. Either way, one entry update is
                            // made per view.
                            if (viewUpdated)
                            {
                                // Here the URL is joined directly, without the separator check
                                // used when creating views.
                                CurntDestinationUrl = string.Concat(destinationList.GetRootFolder().GetRelativePath(), sourceViewInfo.GetRelativePath());
                                DestinationName = sourceViewInfo.GetName();
                                ErrorCode = 1;
                                StatusMessage = ExceptionResource.ST_IMP_VIEW_OVERWRITE_SUCCESS;
                                updatedViewsCnt++;
                            }
                            else
                            {
                                cntFailedViews++;
                                ErrorCode = -5;
                                DestinationName = sourceViewInfo.GetName();
                                StatusMessage = ExceptionResource.ST_IMP_VIEW_OVERWRITE_FAILURE;
                                DetailedMessage = errorMessage;
                            }
                            UpdateResultEntry();
                        }
                    }
                }
            }
            catch (Exception viewEx)
            {
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_LIST, ExceptionResource.EX_IMPORT_EXISTING_VIEWS, viewEx.Message);
            }
        }

        /// <summary>
        /// Imports one document or list item into the destination. The item is created from the
        /// source and passed through CanImportRemoteItem, then through CanOverwriteRemoteItem only
        /// if the first gate allows it. When either gate rejects it, isSkipped stays true and the
        /// finally adds nothing, since the gate has already updated the entry. Items that pass get
        /// metadata applied and are saved, and the outcome is written to the entry.
        /// </summary>
        private void ImportDocument(IRomListItem romListItem, string destUrl, bool isListItem, ref IRemObjectItem remObjectItem)
        {
            bool isSuccess = false;
            string error = string.Empty;
            bool isSkipped = true;
            try
            {
                ProcessedOn = DateTime.Now;
                ObjectType = ShareStringResources.FILE_COMMON;
                // remObjectItem is assigned through the ref parameter, so the caller receives the
                // created item even when the import is skipped or fails.
                remObjectItem = romListItem.CreateListItem();
                if (CanImportRemoteItem(remObjectItem, destUrl, 1d) && CanOverwriteRemoteItem(remObjectItem, 1d))
                {
                    isSkipped = false;
                    string uploadedPath = string.Empty;
                    string uploadMessage = string.Empty;
                    // List items receive the mapped metadata, while files use UpdateFields in
                    // FILE_METADATA_MODE.
                    if (isListItem)
                    {
                        ApplyMappedMetadata(remObjectItem, ShareStringResources.MAPPED_METADATA_MODE);
                    }
                    else
                    {
                        remObjectItem.UpdateFields(ShareStringResources.FILE_METADATA_MODE);
                    }
                    // SaveRemoteItem's boolean result decides the reported outcome; the uploaded
                    // path and message it returns are not used here.
                    isSuccess = SaveRemoteItem(remObjectItem, out uploadedPath, out uploadMessage);
                }
            }
            catch (Exception exp)
            {
                // An exception thrown before the gates pass leaves isSkipped true, so it is only
                // logged and no entry update is made.
                isSuccess = false;
                error = exp.Message;
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_ITEM, ExceptionResource.EX_IMPORT_ITEM, exp.Message);
            }
            finally
            {
                if (!isSkipped)
                {
                    if (!isSuccess)
                    {
                        // Failure uses ErrorCode -800 with a list-item or file status.
                        // DetailedMessage is replaced with the caught error text, which is empty
                        // when SaveRemoteItem simply returned false.
                        ErrorCode = -800;
                        if (isListItem)
                        {
                            StatusMessage = ExceptionResource.ST_IMP_FAILED;
                        }
                        else
                        {
                            StatusMessage = ExceptionResource.ST_FILE_FAILED;
                        }
                        DetailedMessage = error;
                        SourceVersion = ShareStringResources.NOT_APPLICABLE;
                        UpdateResultEntry();
                    }
                    else
                    {
                        // On success, the entry takes its version, URL and parent path from the
                        // saved item, and importedItemsCount is incremented.
                        VersionLabel = remObjectItem.GetVersion().ToString();
                        CurntDestinationUrl = remObjectItem.GetUrl();
                        CurntDestinationPath = remObjectItem.GetParent().GetUrl();
                        ErrorCode = 1;
                        importedItemsCount++;
                        if (isListItem)
                        {
                            StatusMessage = ExceptionResource.ST_SUCCESS;
                        }
                        else
                        {
                            StatusMessage = ExceptionResource.ST_FILE_SUCCESS;
                        }
                        SourceVersion = ShareStringResources.NOT_APPLICABLE;
                        DestinationName = GetDisplayName(remObjectItem);
                        // ErrorCode is 1 here, so the see-details suffix depends only on
                        // DetailedMessage holding non-blank text.
                        if (ErrorCode > 0 && DetailedMessage.Trim() != string.Empty)
                        {
                            StatusMessage += ExceptionResource.ST_SEE_DETAILED_MESSAGE;
                        }
                        UpdateResultEntry();
                    }
                }
            }
        }

        /// <summary>
        /// Imports one list item through the same gates as ImportDocument, except that the
        /// overwrite gate checks the destination list item destRomListItem. An item that passes
        /// gets mapped metadata and is written with UpdateMetadata when it does not yet exist. Its
        /// properties are then updated and, when IsRomWSAccessible is true, its fields are pushed
        /// through destinationRomList. On success, destRomListItem is replaced through its ref
        /// parameter by the item found at the new path.
        /// </summary>
        private void ImportListItem(string destUrl, IRomListItem romListItem, ref IRemObjectItem remObjectItem, ref IRomListItem destRomListItem)
        {
            bool isSuccess = false;
            string error = string.Empty;
            bool isSkipped = true;
            try
            {
                ProcessedOn = DateTime.Now;
                ObjectType = ShareStringResources.LIST_ITEM_COMMON;
                remObjectItem = romListItem.CreateListItem();
                if (CanImportRemoteItem(remObjectItem, destUrl, 1d) && CanOverwriteListItem(destRomListItem, 1d))
                {
                    isSkipped = false;
                    ApplyMappedMetadata(remObjectItem, ShareStringResources.MAPPED_METADATA_MODE);
                    // UpdateMetadata runs only for an item that does not exist yet. For an
                    // existing item isSuccess stays false, so the steps below still run but the
                    // finally reports ST_IMP_FAILED.
                    if (remObjectItem != null && !remObjectItem.Exists())
                    {
                        isSuccess = remObjectItem.UpdateMetadata();
                    }
                    // UpdateItemProperties runs only after a successful write, and its result
                    // becomes the success value.
                    if (isSuccess)
                    {
                        isSuccess = UpdateItemProperties(remObjectItem);
                    }
                    remObjectItem.ResetStatus();
                    CurntDestinationUrl = remObjectItem.GetUrl();
                    // When validation messages exist, DetailedMessage is replaced with them rather
                    // than combined.
                    if (validationMessages != null)
                    {
                        DetailedMessage = validationMessages;
                    }
                    // The steps below do not change isSuccess unless they throw, in which case the
                    // catch marks the import as failed.
                    if (IsRomWSAccessible)
                    {
                        remObjectItem.UpdateFields(ShareStringResources.LIST_ITEM_METADATA_MODE);
                        // For the two base template numbers tested here, or when
                        // IsSystemMetadataUpdateRequired is set, the item is also sent through
                        // UpdateListItem.
                        if (remObjectItem != null && (destinationList.GetBaseTemplate() == 108 || destinationList.GetBaseTemplate() == 103))
                        {
                            destinationRomList.UpdateListItem(remObjectItem, true);
                        }
                        else if (IsSystemMetadataUpdateRequired)
                        {
                            destinationRomList.UpdateListItem(remObjectItem, true);
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                isSuccess = false;
                error = exp.Message;
                DiagnosticsUtilities.GetDefaultDiagnosticsLogWriter().WriteToLog(ExceptionResource.SP_IMPORT_ITEM, ExceptionResource.EX_IMPORT_ITEM, exp.Message);
            }
            finally
            {
                if (!isSkipped)
                {
                    // Failure uses ErrorCode -800 and ST_IMP_FAILED, and DetailedMessage is
                    // replaced with the caught error text.
                    if (!isSuccess)
                    {
                        ErrorCode = -800;
                        StatusMessage = ExceptionResource.ST_IMP_FAILED;
                        DetailedMessage = error;
                        UpdateResultEntry();
                    }
                    else
                    {
                        VersionLabel = remObjectItem.GetVersion().ToString();
                        CurntDestinationPath = remObjectItem.GetParent().GetUrl();
                        ErrorCode = 1;
                        // The destination item is looked up at the source item's server-relative
                        // path, SLASH_SEPARATOR and the new item's name. It is then reset and
                        // handed back through destRomListItem.
                        destRomListItem = destinationList.GetItemByPath(string.Concat(romListItem.GetServerRelativePath(), ShareStringResources.SLASH_SEPARATOR, remObjectItem.GetName()));
                        destRomListItem.ResetStatus();
                        StatusMessage = ExceptionResource.ST_SUCCESS;
                        DestinationName = GetDisplayName(remObjectItem);
                        if (ErrorCode > 0 && DetailedMessage.Trim() != string.Empty)
                        {
                            StatusMessage += ExceptionResource.ST_SEE_DETAILED_MESSAGE;
                        }
                        UpdateResultEntry();
                    }
                }
            }
        }
    }
}

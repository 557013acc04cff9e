/*
 * Runs the per-row update step of a bulk upload against list items and their attachments, and
 * reports each step's outcome through shared instance fields instead of return values.
 * ActionOnMetadata handles list items and ActionOnMetadataAttachment handles attachments. Each
 * passes validity and permission checks, counts the document and chooses delete, update or
 * overwrite; its finally block then adds the item's share to the completion percentage, builds the
 * log text and calls UpdateUserActions and SendDataAfterProcessItem. Helpers such as
 * DeleteListItemAttachments, DisableVersionUpdateFlag and AddListAttachments write their results
 * into iResKitStatus, eventDescription and strLogMessage for those finally blocks to read.
 * AddListAttachments sends each path to GetAttachmentFileInfo for directories or to
 * DownloadCompleted for files. ResetHelper clears the shared state, and GetBatchMasterDataFilter
 * finds the batch rows that match a value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.AllList.Updating.Model;

namespace Pelvera.DocKIT.AllList.Updating
{
    using Resources = Pelvera.DocKIT.AllList.Updating.Properties.Resources;

    public partial class BulkUploadHelper : AppBaseClass, IBulkUploadHelper
    {
        # region "Private Methods"
        /// <summary>
        /// ActionOn metadata item.
        /// </summary>
        /// <param name="item">Denotes list item details</param>
        /// <param name="existingPath">Denotes existing file path</param>
        /// <param name="batchActionPercent">Denotes the percentage of the batch covered by this item</param>
        private void ActionOnMetadata(ListItem item, string existingPath, double batchActionPercent)
        {
            // Records whether the item's data was written. It starts false, so a cancelled,
            // stopped or failed branch adds nothing to the success counters and skips the check-in
            // and attachment-deletion steps that depend on it.
            bool bRetVal = false;
            // This field is cleared at the start of every call, so a value set while handling an
            // earlier item does not carry over to this one.
            isAttachmentNotFoundInBatchFile = false;
            // If validation fails, only isNeedToSkipFileData is set. If validation passes but
            // CanPerformItemAction returns false, nothing at all happens: no counters, no log and
            // no finally block.
            if (IsValidForProcessing(item, existingPath, batchActionPercent))
            {
                if (CanPerformItemAction(item, batchActionPercent))
                {
                    // Defaults to true, so the update block below runs unless
                    // DisableVersionUpdateFlag reports a failure for a zero-version item.
                    bool bRetry = true;
                    try
                    {
                        // The counter goes up before the continue and cancel checks, so stopped
                        // and cancelled items are also counted as processed documents.
                        intDocumentsProcessed++;
                        // When bCanContinue is false, the item gets status 20, ServiceStopped and
                        // one skipped-item count; the outer finally still adds its percentage and
                        // logs it.
                        if (bCanContinue)
                        {
                            // Cancellation sets status -10 and does no list work. The outer
                            // finally still runs, so the item's share is still added to
                            // intCompletedPercentage.
                            if (bCancelProcessing)
                            {
                                iResKitStatus = -10;
                                eventDescription = Resources.StopProcessing;
                            }
                            else if (eActionType == BulkUploadHelper.ItemActionOptions.Delete)
                            {
                                // A delete is attempted only when the item exists in the list.
                                // Otherwise the item gets status -702 and a log entry saying no
                                // revision was available to delete.
                                if (item != null && item.IsValidFileExists)
                                {
                                    DeleteListItem(item);
                                }
                                else
                                {
                                    iResKitStatus = -702;
                                    eventDescription = Resources.UploadNotCompleted;
                                    strLogMessage = Resources.RevisionNotAvailableFileDeletionSpecified;
                                    OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, Resources.DeleteFileLogHeading, Resources.RevisionNotAvailableFileDeletionSpecified);
                                }
                            }
                            else
                            {
                                try
                                {
                                    bool bIsRetryOnCheckoutError = false;
                                    // With version suppression on, a zero-version item under
                                    // relative versioning is first checked out and given a major
                                    // version before it is updated.
                                    bool bIsSuppressVersioning = uploadSettings.FileOptions.VersionSuppressRequired;
                                    // ResetStatus runs right after the checkout, so the checks
                                    // below read the item's state as it is after
                                    // DisableVersionUpdateFlag.
                                    if (bIsSuppressVersioning && item.FileVersion == Resources.ZeroVersion && bIsRelativeVersion)
                                    {
                                        bRetry = DisableVersionUpdateFlag(item);
                                        item.ResetStatus();
                                    }
                                    // For a modify action keyed on a file-name column, an item
                                    // whose file was not found gets a short text note as its data
                                    // instead of file content. This needs a batch reader and a
                                    // non-empty file name.
                                    if (!item.IsValidFileExists && strActionBasedOn == Resources.ModifyResources && eFReader != null && eFReader.FileNameActionBasedColumn.StartsWith(Resources.FileNameName, StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(item.FileName))
                                    {
                                        StringBuilder strLog = new StringBuilder();
                                        try
                                        {
                                            // The note is the FileNotAvail resource filled in with
                                            // the item's file name and the batch file path.
                                            strLog.AppendFormat(Resources.ResourceManager.GetString(Resources.FileNotAvail), item.FileName, eFReader.BatchFilePath);
                                            using (MemoryStream ms = new MemoryStream())
                                            {
                                                using (StreamWriter writer = new StreamWriter(ms))
                                                {
                                                    writer.Write(strLog.ToString());
                                                    // Flush pushes the writer's buffered text into the
                                                    // MemoryStream before it is read. Without it,
                                                    // SetItemData could receive an empty stream.
                                                    writer.Flush();
                                                    string strOverrideMimeTypeExtensions = string.Empty;
                                                    if (!string.IsNullOrEmpty(strSourceFilePath))
                                                    {
                                                        // Mime-type overrides come from the source file path
                                                        // only when one is set; otherwise an empty override
                                                        // string is passed.
                                                        strOverrideMimeTypeExtensions = GetOverrideMimeTypeExtensions(strSourceFilePath, false);
                                                    }
                                                    // Rewinds the stream, because writing left its
                                                    // position at the end and SetItemData would
                                                    // otherwise read nothing.
                                                    ms.Position = 0;
                                                    bRetVal = item.SetItemData(ms, strOverrideMimeTypeExtensions, false);
                                                    item.ResetStatus();
                                                    // Sets the amount added to intFilesProcessed if this
                                                    // item later counts as a success. Here that amount
                                                    // is 1 file.
                                                    intKitStatusPercent = 1;
                                                    eventDetails = Resources.LogFilePath;
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // A failure to write the note is only logged. Control
                                            // still reaches the bRetry block, where bRetVal false
                                            // means no success is counted.
                                            bRetVal = false;
                                            strLogMessage = Resources.LogFilePathError + ex.Message;
                                            OperationsHelper.GetInstance().WriteToLog(Resources.ProcessItems, Resources.UpdateLogFileStatus, Resources.LogFilePathErrorDetail, ex.Message);
                                        }
                                    }
                                    if (bRetry)
                                    {
                                        // Decides whether a checkout must be undone after the
                                        // update. If the user has not checked out the item,
                                        // SetMajorVersion's result sets the flag; if the user
                                        // already has it checked out, suppression with relative
                                        // versioning sets it to true directly.
                                        if (!item.IsCheckedOutByUser && bIsSuppressVersioning == true && bIsRelativeVersion)
                                        {
                                            bIsRetryOnCheckoutError = SetMajorVersion(item);
                                        }
                                        else if (item.IsCheckedOutByUser)
                                        {
                                            if (bIsSuppressVersioning == true && bIsRelativeVersion)
                                            {
                                                bIsRetryOnCheckoutError = true;
                                            }
                                        }
                                        // UpdateListItem runs only when the file exists. On the
                                        // note path above, bRetVal keeps SetItemData's result, so
                                        // a note written for a missing file still counts as one
                                        // processed file.
                                        if (item.IsValidFileExists)
                                        {
                                            bRetVal = UpdateListItem(item, out kitExistingPath, out eventDetails);
                                        }
                                        else
                                        {
                                            eventDescription = Resources.FileNotFoundMessage;
                                        }
                                        // Marks the item as done with status 1 and raises the
                                        // file, upload and batch counters. intFilesProcessed grows
                                        // by intKitStatusPercent, not by one each time.
                                        if (bRetVal)
                                        {
                                            iResKitStatus = 1;
                                            intFilesProcessed += intKitStatusPercent;
                                            intUploadCount++;
                                            intBatchItemsProcessed++;
                                        }
                                        // If the checkout is undone, the batch count drops by one
                                        // (never below zero). If the undo fails while the user
                                        // still holds the checkout, the item is checked in
                                        // instead.
                                        if (bIsRetryOnCheckoutError)
                                        {
                                            if (UndoCheckOut(item))
                                            {
                                                if (intBatchItemsProcessed > 0)
                                                {
                                                    intBatchItemsProcessed--;
                                                }
                                            }
                                            else if (item.IsCheckedOutByUser)
                                            {
                                                CheckInItem(item);
                                            }
                                        }
                                        // With the Overwrite option for items checked out by the
                                        // user, a successful update is checked in so the changes
                                        // are committed.
                                        if (bRetVal && item.IsCheckedOutByUser && uploadSettings.FileOptions.UserCheckedOutAction == Model.FileOptions.CheckedOutUserOptions.Overwrite)
                                        {
                                            CheckInItem(item);
                                        }
                                        if (bRetVal)
                                        {
                                            // Attachments named in strAttachmentNamesToDelete are
                                            // removed only after a successful update. A failed
                                            // deletion sets status -705 through the helper.
                                            DeleteListItemAttachments(item, strAttachmentNamesToDelete);
                                        }
                                        // The summary and status refresh run for every item that
                                        // reaches this block, whether or not it succeeded.
                                        UpdateItemSummary(item);
                                        ProcessingStatus.Refresh();
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any error in the update path gives status -7 with the
                                    // exception text as the log message. The outer finally still
                                    // runs.
                                    bRetVal = false;
                                    iResKitStatus = -7;
                                    strLogMessage = ex.Message;
                                    eventDescription = Resources.UpdateDocumentException;
                                    OperationsHelper.GetInstance().WriteToLog(Resources.ProcessItems, Resources.UpdateDocumentExceptionWhilePostedData, ex.Message);
                                }
                                finally
                                {
                                    // Runs on success and on failure. kitExistingPath is replaced
                                    // by the item's target URL, which overwrites the value that
                                    // UpdateListItem returned.
                                    item.ResetStatus();
                                    kitExistingPath = item.TargetItemUrl.ToString();
                                }
                            }
                        }
                        else
                        {
                            bRetVal = false;
                            iResKitStatus = 20;
                            eventDescription = Resources.ServiceStopped;
                            intBatchItemsSkipped++;
                        }
                    }
                    catch (Exception ex)
                    {
                        bRetVal = false;
                        iResKitStatus = -7;
                        strLogMessage = ex.Message;
                        eventDescription = Resources.UpdateDocumentException;
                        OperationsHelper.GetInstance().WriteToLog(Resources.ProcessItems, Resources.LogEventRecordsException, ex.Message);
                    }
                    finally
                    {
                        // The item's share of the batch is added in every case that reaches this
                        // point, including cancelled, stopped and failed items. For example, 4
                        // items at 25 each bring the total to 100.
                        intCompletedPercentage += batchActionPercent;

                        // The merged-report header is written once per run, guarded by
                        // blnIsHeaderWritten and only when log data is enabled. After that, each
                        // item's LogData is appended to its message and logged as an event.
                        if (bGenerateMergedReport)
                        {
                            if (!blnIsHeaderWritten && bEnableLogData)
                            {
                                blnIsHeaderWritten = true;
                                WriteLogEventHeader();
                            }
                            // Ends an existing message with a period before more text is added.
                            // For example, "Timeout" becomes "Timeout." followed by the log-data
                            // text.
                            if (strLogMessage != string.Empty && !strLogMessage.EndsWith("."))
                                strLogMessage += ".";
                            strLogMessage = strLogMessage + Resources.LogDataErrorMessage + LogData;
                            LogEvents(eBatchLogEventRecord, LogData);
                        }
                        if (bGenerateDetailedReport)
                        {
                            if (strLogMessage != string.Empty && !strLogMessage.EndsWith("."))
                                strLogMessage += ".";
                            // The detailed report adds the path of the existing item to the
                            // message.
                            strLogMessage = strLogMessage + Resources.ExistingItem + existingItemPath;
                        }
                        if (existingPathNotFound != "")
                        {
                            strLogMessage = AppendMessage(strLogMessage, Resources.ExistingItemNotFoundInTextfile + existingPathNotFound);
                        }
                        // Only positive statuses with a non-empty message get the "see log file"
                        // hint, so a successful item with warnings points the user to the details.
                        if (iResKitStatus > 0 && strLogMessage.Trim() != string.Empty)
                        {
                            eventDescription = eventDescription + Resources.SeeLogFileToSeeDetails;
                        }
                        // These calls come last so that they read the final status, description
                        // and message for this item.
                        UpdateUserActions();
                        SendDataAfterProcessItem();
                    }
                }
            }
            else
            {
                // Marks the row's file data to be skipped when the item fails validation.
                isNeedToSkipFileData = true;
            }
        }

        /// <summary>
        /// ActionOn metadata attachment
        /// </summary>
        /// <param name="item">Attachment item to perform action</param>
        /// <param name="existingPath">Existing file path</param>
        /// <param name="batchActionPercent">Percentage of the batch covered by this item</param>
        private void ActionOnMetadataAttachment(ListItemAttachment item, string existingPath, double batchActionPercent)
        {
            // Holds the result of the update. Later code reads it for the success counters and for
            // the overwrite success or failure message.
            bool bRetVal = false;
            // Same gating as ActionOnMetadata: a failed validation only sets the skip flag, and a
            // failed action check does nothing.
            if (IsValidAttachmentForProcessing(item, existingPath, batchActionPercent))
            {
                if (CanPerformAttachmentAction(item, batchActionPercent))
                {
                    try
                    {
                        // Counted before the stop and cancel checks, as in the item path.
                        intDocumentsProcessed++;
                        if (bCanContinue)
                        {
                            if (bCancelProcessing)
                            {
                                iResKitStatus = -10;
                                eventDescription = Resources.StopProcessing;
                            }
                            else if (eActionType == BulkUploadHelper.ItemActionOptions.Delete)
                            {
                                // Delete removes the whole attachment item, while
                                // DeleteAttachments removes only the list attachment through a
                                // different helper.
                                DeleteAttachmentItem(item);
                            }
                            else if (eActionType == BulkUploadHelper.ItemActionOptions.DeleteAttachments)
                            {
                                DeleteListAttachment(item);
                            }
                            else
                            {
                                try
                                {
                                    // Overwrite deletes the existing attachment item first, so
                                    // UpdateListItem below creates it again from scratch.
                                    if (eActionType == BulkUploadHelper.ItemActionOptions.OverwriteItem)
                                    {
                                        DeleteAttachmentItem(item);
                                    }
                                    // Status is reset before and after the update, so the update
                                    // and the checks that follow read the item's current state.
                                    item.ResetStatus();
                                    bRetVal = UpdateListItem(item, out kitExistingPath, out eventDetails);
                                    item.ResetStatus();
                                    if (eActionType == BulkUploadHelper.ItemActionOptions.OverwriteItem)
                                    {
                                        // Only the overwrite action gets a specific success or
                                        // failure description; the other actions keep whatever the
                                        // update set.
                                        eventDescription = bRetVal ? Resources.UpdateAttachmentSuccessMessage : Resources.UpdateAttachmentFailedMessage;
                                    }
                                    // External attachment files are added only for modify actions
                                    // with the attachment option on, and only when the target list
                                    // has an attachment column. Otherwise the message notes that
                                    // no attachment was available.
                                    if (uploadSettings.Metadata.AttachmentOption && strActionBasedOn == Resources.ModifyResources)
                                    {
                                        if (targetListInfo != null && targetListInfo.HasAttachmentColumn())
                                        {
                                            AddListAttachments(item);
                                        }
                                        else
                                        {
                                            strLogMessage = Resources.AttachmentFileNotAvailable;
                                            OperationsHelper.GetInstance().WriteToLog(Resources.ProcessAttachment, Resources.AttachmentColumnMissing, Resources.AttachmentFileNotAvailable);
                                        }
                                    }
                                    // Counts success with status 1 and the same counter increases
                                    // as the item path.
                                    if (bRetVal)
                                    {
                                        iResKitStatus = 1;
                                        intFilesProcessed += intKitStatusPercent;
                                        intUploadCount++;
                                        intBatchItemsProcessed++;
                                    }
                                    // This decrement follows the increment above. On success
                                    // intBatchItemsProcessed ends unchanged, for example 3 becomes
                                    // 4 and then 3 again; on failure a positive count drops by
                                    // one.
                                    if (intBatchItemsProcessed > 0)
                                    {
                                        intBatchItemsProcessed--;
                                    }
                                    ProcessingStatus.Refresh();
                                }
                                catch (Exception ex)
                                {
                                    bRetVal = false;
                                    iResKitStatus = -7;
                                    strLogMessage = ex.Message;
                                    // Any exception here is reported with the access-denied
                                    // description and status -7.
                                    eventDescription = Resources.UpdateItemAccessDenied;
                                    OperationsHelper.GetInstance().WriteToLog(Resources.ProcessItems, Resources.AttachmentActionException, ex.Message);
                                }
                                finally
                                {
                                    item.ResetStatus();
                                    kitExistingPath = item.TargetItemUrl.ToString();
                                }
                            }
                        }
                        else
                        {
                            bRetVal = false;
                            iResKitStatus = 20;
                            eventDescription = Resources.ServiceStopped;
                            intBatchItemsSkipped++;
                        }
                    }
                    catch (Exception ex)
                    {
                        bRetVal = false;
                        iResKitStatus = -7;
                        strLogMessage = ex.Message;
                        eventDescription = Resources.UpdateItemAccessDenied;
                        OperationsHelper.GetInstance().WriteToLog(Resources.ProcessItems, Resources.AttachmentEventRecordsException, ex.Message);
                    }
                    finally
                    {
                        // Unlike the item path, merged-report logging here also needs LogData to
                        // be non-empty, so attachments without log data write no header or event.
                        intCompletedPercentage += batchActionPercent;
                        if (bGenerateMergedReport && LogData != string.Empty)
                        {
                            if (!blnIsHeaderWritten && bEnableLogData)
                            {
                                blnIsHeaderWritten = true;
                                WriteLogEventHeader();
                            }
                            if (strLogMessage != string.Empty && !strLogMessage.EndsWith("."))
                                strLogMessage += ".";
                            strLogMessage = strLogMessage + Resources.LogDataErrorMessage + LogData;
                            LogEvents(eBatchLogEventRecord, LogData);
                        }
                        if (bGenerateDetailedReport)
                        {
                            if (strLogMessage != string.Empty && !strLogMessage.EndsWith("."))
                                strLogMessage += ".";
                            strLogMessage = strLogMessage + Resources.ExistingItem + existingItemPath;
                        }
                        if (existingPathNotFound != "")
                        {
                            strLogMessage = AppendMessage(strLogMessage, Resources.ExistingItemNotFoundInTextfile + existingPathNotFound);
                        }
                        // As in the item path, a positive status with a non-empty message adds the
                        // "see log file" hint.
                        if (iResKitStatus > 0 && strLogMessage.Trim() != string.Empty)
                        {
                            eventDescription = eventDescription + Resources.SeeLogFileToSeeDetails;
                        }
                        UpdateUserActions();
                        SendDataAfterProcessItem();
                    }
                }
            }
            else
            {
                isNeedToSkipFileData = true;
            }
        }
        /// <summary>
        /// Adds the files and directories given for the attachment to the list item
        /// </summary>
        /// <param name="item">Attachment item to perform action</param>
        private void AddListAttachments(ListItemAttachment item)
        {
            // Holds the paths of the most recent file and directory and a list of per-file errors.
            // All errors are written to the log together at the end.
            FileInfo attachmentFileInfo = null;
            DirectoryInfo directoryInfo = null;
            StringBuilder strLogAttachmentFiles = new StringBuilder();
            string strResult = "";
            string strTempFileResult = string.Empty;
            bool isFileSystemObject = false;
            try
            {
                // Nothing happens when there is no external attachment path, and the file system
                // object is not opened.
                if (!string.IsNullOrEmpty(strExternalAttachmentFileOrDirectoryPath))
                {
                    // Hidden files are included only for an item's initial version, and only when
                    // the option to add attachments regardless of version is off.
                    bool isIncludeHiddenFiles = (item.GetVersionInfo().IsInitialVersion() && !uploadSettings.FileOptions.AddAttachmentRegardlessOfVersions);
                    // The opened file system object is disposed in the finally block, and only if
                    // opening it succeeded.
                    isFileSystemObject = item.OpenFileSystemObject(isIncludeHiddenFiles);
                    if (isFileSystemObject)
                    {
                        // The path setting holds a semicolon-separated list, and empty entries are
                        // skipped. For example, "C:\a;;C:\b.txt" gives two entries, and the middle
                        // one is ignored.
                        string[] filePath = strExternalAttachmentFileOrDirectoryPath.Split(';');
                        foreach (string singleFile in filePath)
                        {
                            if (!string.IsNullOrEmpty(singleFile))
                            {
                                // Each entry is first tested as an existing directory. Any other
                                // entry is treated as a file, and DownloadCompleted reports it if
                                // it does not exist.
                                directoryInfo = new DirectoryInfo(singleFile);
                                if (directoryInfo != null && directoryInfo.Exists)
                                {
                                    GetAttachmentFileInfo(item, directoryInfo.FullName, out strResult);
                                    if (!string.IsNullOrEmpty(strResult))
                                    {
                                        strLogAttachmentFiles.AppendLine(strResult);
                                    }
                                }
                                else
                                {
                                    attachmentFileInfo = new FileInfo(singleFile);
                                    strTempFileResult = DownloadCompleted(item, attachmentFileInfo);
                                    if (!string.IsNullOrEmpty(strTempFileResult))
                                    {
                                        strLogAttachmentFiles.AppendLine(strTempFileResult);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // If the file system object cannot be opened, no entry is processed and
                        // only a message is added.
                        strLogMessage = AppendMessage(strLogMessage, Resources.FileSystemObjectNotOpened);
                    }

                    // All per-file errors collected above are added to the message and logged as a
                    // single entry.
                    if (strLogAttachmentFiles.Length > 0)
                    {
                        strLogMessage = AppendMessage(strLogMessage, Resources.DownloadAttachmentsMessage + strLogAttachmentFiles.ToString());
                        OperationsHelper.GetInstance().WriteToLog(Resources.ProcessAttachment, Resources.SPError, strLogMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are only logged and do not change strLogMessage or the caller's
                // status.
                OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, Resources.SPError, ex.Message);
            }
            finally
            {
                attachmentFileInfo = null;
                directoryInfo = null;
                if (isFileSystemObject)
                {
                    item.DisposeFileSystemobject();
                }
            }
        }
        /// <summary>
        /// Add attachment from directory
        /// </summary>
        /// <param name="item">List attachment item that need to perform an action</param>
        /// <param name="directoryPath">Attachment file directory path</param>
        private void GetAttachmentFileInfo(ListItemAttachment item, string directoryPath, out string result)
        {
            string[] filesPath = null;
            // This local variable hides the shared strLogMessage field, so per-file errors here
            // reach the caller only through result.
            string strLogMessage = string.Empty;
            FileInfo attachmentFileInfo = null;
            StringBuilder strLogAttachmentFiles = new StringBuilder();
            try
            {
                //Get file path from directory
                filesPath = Directory.GetFiles(directoryPath);
                // result is set after GetFiles. If GetFiles throws, the catch block sets result to
                // the exception message instead.
                result = string.Empty;

                // An empty directory returns the DirectoryNotContainsFile text as result, which
                // the caller treats as an error line.
                if (filesPath != null && filesPath.Length > 0)
                {
                    foreach (string singleFile in filesPath)
                    {
                        attachmentFileInfo = new FileInfo(singleFile);
                        strLogMessage = DownloadCompleted(item, attachmentFileInfo);
                        if (!string.IsNullOrEmpty(strLogMessage))
                        {
                            strLogAttachmentFiles.AppendLine(strLogMessage);
                        }
                    }
                    // result holds one line per failed file and is empty when every file uploaded.
                    result = strLogAttachmentFiles.ToString();
                }
                else
                {
                    result = Resources.DirectoryNotContainsFile;
                    OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, Resources.DirectoryContainsFile, Resources.DirectoryNotContainsFile, directoryPath, item.FileExternalId);
                }
            }
            catch (Exception ex)
            {
                result = ex.Message;
                OperationsHelper.GetInstance().WriteToLog(Resources.ProcessItems, Resources.DirectoryContainsFile, ex.Message);
            }
        }
        /// <summary>
        /// Add attachment from file, if file exist then will add else specified error message.
        /// </summary>
        /// <param name="item">List attachment item that need to perform an action</param>
        /// <param name="fileInfo">File details need to be attached</param>
        /// <returns></returns>
        private string DownloadCompleted(ListItemAttachment item, FileInfo fileInfo)
        {
            FileStream s = null;
            // An empty result means the file was attached; any other text is an error message for
            // the caller to collect.
            string strResult = string.Empty;
            byte[] by = null;
            try
            {
                // A missing file returns an error containing its HTML-encoded full path and does
                // not open any stream.
                if (fileInfo != null && fileInfo.Exists)
                {
                    // The file is opened read-only and shared for reading, so other readers are
                    // not blocked while it uploads.
                    using (s = File.Open(fileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.Read))
                    {
                        // With bRefeshMetaData set, files shorter than int.MaxValue bytes are read
                        // whole into memory and sent through listService.AddAttachment. The length
                        // check keeps the int cast in range. Other files are streamed through the
                        // file system object.
                        if (int.MaxValue > s.Length && bRefeshMetaData)
                        {
                            using (BinaryReader br = new BinaryReader(s))
                            {
                                by = br.ReadBytes((int)s.Length);
                                strResult = listService.AddAttachment(item, fileInfo.Name, by);
                                if (!string.IsNullOrEmpty(strResult))
                                {
                                    // A non-empty result is given the file name after a colon and
                                    // a closing bracket, so the caller's log shows which file
                                    // failed.
                                    strResult = strResult + Resources.Colon + fileInfo.Name + Resources.Closedbracket;
                                }
                                by = null;
                            }
                        }
                        else
                        {
                            // This streams the open FileStream directly instead of copying it into
                            // a byte array.
                            strResult = item.GetFileSystemObject().UploadFile(fileInfo.Name, s);
                            if (!string.IsNullOrEmpty(strResult))
                            {
                                strResult = strResult + Resources.Colon + fileInfo.Name + Resources.Closedbracket;
                            }
                        }
                    }
                    // Upload failures are logged with the full path and the item's external id.
                    if (!string.IsNullOrEmpty(strResult))
                    {
                        OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, Resources.UploadFailed, strResult, fileInfo.FullName, item.FileExternalId);
                    }
                }
                else
                {
                    strResult = Resources.File + fileInfo.FullName.EncodeHTMLText() + ".";
                    OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, Resources.UploadFailed, Resources.FileDoesnotExits, fileInfo.FullName, item.FileExternalId);
                }
            }
            catch (Exception ex)
            {
                // If an exception occurs, the result combines the encoded path, a failure prefix
                // and the exception text, ending with a period.
                strResult = Resources.FileUploadPrefix + fileInfo.FullName.EncodeHTMLText() + Resources.UploadFailedDetail + ex.Message + ".";
                OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, Resources.UploadFailed, ex.Message, fileInfo.FullName, item.FileExternalId);
            }
            finally
            {
                if (s != null)
                {
                    s.Dispose();
                    s.Close();
                    s = null;
                }
                fileInfo = null;
            }

            return strResult;
        }
        /// <summary>
        /// Delete list item attachements
        /// </summary>
        /// <param name="item">List item attachments need to delete</param>
        /// <param name="attachmentName">Name of the attachment to delete</param>
        private bool DeleteListItemAttachments(ListItem item, string attachmentName)
        {
            // Starts true, so an empty name or a rejected name reports no failure and sets no
            // failure status.
            bool bIsDeleted = true;
            string strError = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(attachmentName))
                {
                    // Names containing the BSCharacter resource are not deleted. A message naming
                    // them is passed to AppendMessage ahead of the current log message, and no
                    // failure status is set.
                    if (attachmentName.Contains(Resources.BSCharacter))
                    {
                        strLogMessage = AppendMessage(Resources.InvalidAttachmentFileDeletionSpecified + attachmentName.EncodeHTMLText() + Resources.ClosedBracket, strLogMessage);
                    }
                    else
                    {
                        // On success, the description names the deleted attachment.
                        bIsDeleted = item.DeleteItemAttachment(attachmentName);
                        if (bIsDeleted)
                        {
                            eventDescription = Resources.DeletedAttachement + attachmentName.EncodeHTMLText();
                        }
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapExecption)
            {
                // For SOAP faults, the detail element's text is used when present, and the fault
                // message otherwise.
                strError = soapExecption.Detail != null ? soapExecption.Detail.InnerText : soapExecption.Message;
                bIsDeleted = false;
            }
            catch (Exception ex)
            {
                strError = ex.Message;
                bIsDeleted = false;
            }
            finally
            {
                // A failed deletion sets status -705 and a failure description, and adds any
                // captured error text to the shared log message.
                if (!bIsDeleted)
                {
                    iResKitStatus = -705;
                    eventDescription = Resources.DeleteAttachmentFailed + attachmentName.EncodeHTMLText();
                    if (strError != string.Empty)
                    {
                        strLogMessage = AppendMessage(strLogMessage, strError);
                    }
                }
            }
            return bIsDeleted;
        }
        /// <summary>
        /// Delete list item attachements
        /// </summary>
        /// <param name="item">List item attachments need to delete</param>
        /// <param name="attachmentName">Name of the attachment to delete</param>
        private bool DeleteListItemAttachments(ListItemAttachment item, string attachmentName)
        {
            // Same flow as the ListItem overload, for an attachment item with its own resource
            // texts. Empty or rejected names still return true.
            bool bIsDeleted = true;
            string strError = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(attachmentName))
                {
                    if (attachmentName.Contains(Resources.BSCharacter))
                    {
                        strLogMessage = AppendMessage(Resources.InvalidItemAttachmentDeletionSpecified + attachmentName.EncodeHTMLText() + Resources.ClosedBracket, strLogMessage);
                    }
                    else
                    {
                        bIsDeleted = item.DeleteItemAttachment(attachmentName);
                        if (bIsDeleted)
                        {
                            eventDescription = Resources.DeletedItemAttachment + attachmentName.EncodeHTMLText();
                        }
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapExecption)
            {
                // Prefers the SOAP fault detail text over the fault message, as in the other
                // overloads.
                strError = soapExecption.Detail != null ? soapExecption.Detail.InnerText : soapExecption.Message;
                bIsDeleted = false;
            }
            catch (Exception ex)
            {
                strError = ex.Message;
                bIsDeleted = false;
            }
            finally
            {
                if (!bIsDeleted)
                {
                    iResKitStatus = -705;
                    eventDescription = Resources.DeleteItemAttachmentFailed + attachmentName.EncodeHTMLText();
                    if (strError != string.Empty)
                    {
                        strLogMessage = AppendMessage(strLogMessage, strError);
                    }
                }
            }
            return bIsDeleted;
        }
        /// <summary>
        /// Delete attachments
        /// </summary>
        /// <param name="item">Document item attachments need to delete</param>
        /// <param name="attachmentName">Name of the attachment to delete</param>
        private bool DeleteListItemAttachments(DocumentItem item, string attachmentName)
        {
            // Same flow for a document item. A failure sets status -705 and the document-specific
            // failure description.
            bool bIsDeleted = true;
            string strError = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(attachmentName))
                {
                    if (attachmentName.Contains(Resources.BSCharacter))
                    {
                        strLogMessage = AppendMessage(Resources.InvalidDocumentDeletionSpecified + attachmentName.EncodeHTMLText() + Resources.DocumentClosedBracket, strLogMessage);
                    }
                    else
                    {
                        bIsDeleted = item.DeleteItemAttachment(attachmentName);
                        if (bIsDeleted)
                        {
                            eventDescription = Resources.DeletedDocument + attachmentName.EncodeHTMLText();
                        }
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapExecption)
            {
                strError = soapExecption.Detail != null ? soapExecption.Detail.InnerText : soapExecption.Message;
                bIsDeleted = false;
            }
            catch (Exception ex)
            {
                strError = ex.Message;
                bIsDeleted = false;
            }
            finally
            {
                if (!bIsDeleted)
                {
                    iResKitStatus = -705;
                    eventDescription = Resources.DeleteDocumentFailed + attachmentName.EncodeHTMLText();
                    if (strError != string.Empty)
                    {
                        strLogMessage = AppendMessage(strLogMessage, strError);
                    }
                }
            }
            return bIsDeleted;
        }
        /// <summary>
        /// Sets the approval status to pending when required and checks out the list item
        /// </summary>
        /// <param name="item">List item to be checked out</param>
        /// <returns>True if success otherwise false</returns>
        private bool DisableVersionUpdateFlag(ListItem item)
        {
            // Returns true when the file does not exist or the user already has it checked out, so
            // ActionOnMetadata still goes on to the update.
            bool bRetVal = true;
            if (item.IsValidFileExists && !item.IsCheckedOutByUser)
            {
                // The approval status is set to pending only when the service supports content
                // approval, the target list has moderation enabled and the settings ask for an
                // approval status change. strApprovalComment is attached as the comment.
                if (listService != null && listService.IsContentApprovalSupported && targetListInfo.IsModerationEnabled() && uploadSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.NoChange)
                {
                    SPMetadataUpdateDetails updateDetails = new SPMetadataUpdateDetails();
                    updateDetails.UpdateType = SPMetadataUpdateType.UpdateApprovalStatus;
                    updateDetails.ApprovalStatusType = SPContentApprovalStatusType.Pending;
                    updateDetails.Comment = strApprovalComment;
                    listService.UpdateMetadata(item.FileExternalId, updateDetails);
                }
                // The result of SetMajorVersion becomes bRetry in ActionOnMetadata, so a false
                // here skips that item's whole update block.
                bRetVal = SetMajorVersion(item);
            }
            return bRetVal;
        }
        /// <summary>
        /// Resets the helper values
        /// </summary>
        private void ResetHelper()
        {
            // Turns off the continue flag and every reporting option, so nothing runs or logs
            // until they are set again.
            bCanContinue = false;
            bCancelProcessing = false;
            bCharacterMatched = false;
            bEnableLogData = false;
            bGenerateMergedReport = false;
            bGenerateDetailedReport = false;
            bEnableLogInformation = false;
            strImagePath = "";
            // The operation start time and per-file time are set to now; the batch-item and
            // file-action timers are set to DateTime.MinValue.
            timeOperationStarted = DateTime.UtcNow;
            timeTakenOnBatchItem = DateTime.MinValue;
            timeTakenOnFile = DateTime.UtcNow;
            timeTakenOnFileAction = DateTime.MinValue;
            // Both the previous and current version trackers go back to the initial-version
            // resource value.
            previousFVersion = Resources.InitialVersion;
            attachmentFileNames = string.Empty;
            currentFVersion = Resources.InitialVersion;
            enDocuments = string.Empty;
            LogData = "";
            existingItemPath = "";
            eBatchLogEventRecord = null;
            // A new list replaces the old one, so records from an earlier run are not kept.
            lstLogEventRecords = new List<LogEventRecord>();
            approvalStatusType = SPContentApprovalStatusType.Pending;
            strApprovalComment = "";
            existingPathNotFound = "";
        }
        /// <summary>
        /// Returns the master batch file rows that match the given text
        /// </summary>
        /// <param name="text">Worksheet column data</param>
        /// <returns>Matching rows if found otherwise null</returns>
        private DataRow[] GetBatchMasterDataFilter(string text)
        {
            // Stays null when no lookup table applies or the lookup fails; otherwise it holds the
            // matching rows.
            DataRow[] foundRows = null;
            try
            {
                if (dteFileDataForMasterBatchMatching != null)
                {
                    // In lookup-file mode, the first master row is returned for any text. If the
                    // table has no rows, the index throws, the error is logged and null is
                    // returned.
                    if (uploadSettings.IsBatchFileUsedAsLookupFile)
                    {
                        DataRow[] searchRow = new DataRow[1];
                        searchRow[0] = dteFileDataForMasterBatchMatching.Rows[0];
                        foundRows = searchRow;
                    }
                    else
                    {
                        // Rows are selected with the SearchBatchFile filter format filled in with
                        // the HTML-encoded text.
                        foundRows = dteFileDataForMasterBatchMatching.Select(string.Format(Resources.SearchBatchFile, text.EncodeHTMLText()));
                    }
                }
                else if (strActionBasedOn == Resources.CompleteResources && dteBachFileData != null && dteBachFileData.Rows.Count > 0)
                {
                    DataRow[] searchRow = new DataRow[1];
                    searchRow[0] = dteBachFileData.Rows[0];
                    foundRows = searchRow;
                }
            }
            catch (Exception ex)
            {
                // Lookup errors are logged together with the searched text, and null is returned
                // to the caller.
                OperationsHelper.GetInstance().WriteToLog(Resources.ProcessDocuments, "Error on looking master batch file for data !", ex.Message, text);
            }
            return foundRows;
        }
        # endregion
    }
}

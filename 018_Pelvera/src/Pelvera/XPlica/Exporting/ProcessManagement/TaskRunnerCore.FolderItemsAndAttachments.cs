/*
 * Finishes the export of files and list items during a migration run. WriteFolderItem copies the
 * metadata of a source list item, or of one of its versions, into the runner's shared action and
 * file fields. It then calls ImportFolderItem and queues alert, workflow and 2013 workflow data
 * keyed on the target item that comes back. EndFileExport looks up the uploaded file at the
 * destination and checks it out or in according to the task's document status option.
 * ExportAttachments hands an AttachmentExportHandler to the source request manager, and
 * MigrateAttachment passes one attachment stream to AddAttachment. These methods report through
 * instance fields such as _actionResult, _fileSize and _totalSize, and each catch block logs the
 * exception without rethrowing it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;

using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SPListManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

using FileOptions = Pelvera.XPlica.Exporting.Model.FileOptions;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Ends the in the file export.
        /// </summary>
        /// <param name="sourceFile">Represents the Source File Information.</param>
        /// <param name="destinationFolder">Represents the Destination Folder Information.</param>
        private void EndFileExport(XFile sourceFile, XFolder destinationFolder)
        {
            // isSuccess starts as true, so the finally block reports a failure only when CheckOut
            // or CheckIn returns false. An exception leaves it true and is only logged.
            bool isSuccess = true;
            XFile destinationFile = null;

            try
            {
                // The lookup below uses the name that GetUploadFileName returns, not
                // sourceFile.Name.
                string fileName =
                     GetUploadFileName(
                        sourceFile.Name);

                // The path is the folder's FullPath, then the value returned by
                // XPlicaListManagement15.br.ϊ(), then the file name. The returned object is
                // disposed in the finally block, so no reference to it may outlive this method.
                destinationFile =
                    _destinationList._GetFile(
                       fileName,
                        destinationFolder.FullPath +
                       XPlicaListManagement15.br.ϊ() +
                        fileName,
                        true);

                // If the file does not exist at the destination, nothing happens here, and control
                // reaches the return and the finally block with isSuccess still true.
                if (destinationFile.Exists)
                {
                    // Clears the shared action fields so that values from an earlier action do not
                    // carry into this status change.
                    _actionStatusIndex = 0;
                    _actionResult = 0;
                    _actionRemarks = "";
                    _actionStatus = "";
                    _actionInfo = string.Empty;
                    // A DocumentStatus other than CheckOut or CheckIn matches no case, and the
                    // file is left as it is.
                    switch (_taskSettings.FileOptions.DocumentStatus)
                    {
                        case FileOptions.DocumentStatusOptions.CheckOut:

                            // For a file that is already checked out, this return skips CheckOut.
                            // The finally block still disposes the file and reports no failure.
                            if (destinationFile.IsCheckedOut)
                                return;

                            isSuccess = CheckOut(destinationFile);
                            break;

                        case FileOptions.DocumentStatusOptions.CheckIn:

                            // In the same way, CheckIn runs only for a file that is currently
                            // checked out.
                            if (!destinationFile.IsCheckedOut)
                                return;

                            isSuccess = CheckIn(destinationFile);
                            break;
                    }
                }
                // Because this return is inside the try, the finally block still runs, so disposal
                // and failure tracking happen on every path.
                return;
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("EndFileExport", "", exception.Message);
            }
            finally
            {

                // destinationFile is still null when GetUploadFileName or _GetFile threw, so
                // disposal is guarded.
                if (destinationFile != null)
                {
                    ((IDisposable)destinationFile).Dispose();
                    destinationFile = null;
                }

                if (!isSuccess)
                {
                    // -6 marks a failed check-out or check-in. It is set just before
                    // TrackImportProcess is called.
                    _actionResult = -6;
                    TrackImportProcess();
                }
            }
        }

        /// <summary>
        /// Writes the File Item.
        /// </summary>
        /// <param name="destinationFolder">Destination Folder Information</param>
        /// <param name="sourceItem">Source File Information</param>
        /// <param name="targetItem">Destination File Information</param>
        /// <param name="targetFolder">Destination Folder Information</param>
        /// <returns> This method returns true when the specified file migrated successfully. Othwerwise it returns false.
        /// </returns>
        private bool WriteFolderItem(XFolder destinationFolder, object sourceItem, ref XListItem targetItem, ref XFolder targetFolder)
        {
            // Reset on every call and cleared only by the reimport check below, so a skip decision
            // for one item does not carry over to the next.
            _isElligleForFolderExport = true;
            bool isSucceeded = true;
            string sourceFolderPath = "";
            string folderName = "";
            XListItem sourceListItem = null;
            bool isVideoFile = false;
            try
            {
                if (sourceItem != null)
                {
                    _fileTimeCreatedUtc = DateTime.MinValue;
                    _fileTimeLastModifiedUtc = DateTime.MinValue;

                    // This is an exact type comparison, so an instance of a subclass of XListItem
                    // or XListItemVersion falls through to the failing else branch.
                    if (typeof(XListItem).Equals(sourceItem.GetType()))
                    {
                        sourceListItem = sourceItem as XListItem;



                        // On a reimport, the activity row for this FileRef, source index and
                        // version is fetched, and only the first row is checked. A row with the
                        // same sourceURL whose targetURL is the literal "_non_select_checkbox_"
                        // excludes the item.
                        if (this._isTaskReimport)
                        {
                            DataRow[] exportActivityRow = this._taskSettings.GetReimportActivityRow(sourceListItem.FileRef, this._sourceIndex.ToString(), sourceListItem.Version.ToString());
                            if (exportActivityRow.Length > 0)
                            {
                                DataRow result = exportActivityRow[0];
                                if (result["sourceURL"].ToString() == sourceListItem.FileRef && result["targetURL"].ToString() == "_non_select_checkbox_")
                                {
                                    _isElligleForFolderExport = false;
                                }
                            }
                        }
                        if (!_isElligleForFolderExport)
                        {
                            // An excluded current item returns true, with no fields or UI updated.
                            // An excluded version returns false instead.
                            return true;
                        }

                        sourceFolderPath = sourceListItem.FolderPath;
                        _fileName = sourceListItem.Name;
                        folderName = sourceListItem.FileRef;
                        isVideoFile = sourceListItem.IsVideoFile;
                        _actionName = XPlicaListManagement15.br.cac();
                        _actionSourceFileVersion = sourceListItem.Version.ToString();
                        // A minor number of 0 marks a major version: 3.0 is major, 3.2 is not.
                        _isMajorVersion = sourceListItem.Version.Minor == 0;
                        _fileTimeCreated = sourceListItem.Created;
                        _fileTimeLastModified = sourceListItem.Modified;
                        _fileCreatedBy = sourceListItem.CreatedBy;
                        _fileModifiedBy = sourceListItem.ModifiedBy;
                        _sourceFileCreatedById = sourceListItem.CreatedById;
                        _SourceFileModifiedById = sourceListItem.ModifiedById;
                        _fileContentType = sourceListItem.ContentType;
                        _fileApprovalStatus = sourceListItem.ApprovalStatus;
                        _fileApproverComments = sourceListItem.ApproverComments;

                        // The runner UI shows the action name before the import starts.
                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                    }
                    else if (typeof(XListItemVersion).Equals(sourceItem.GetType()))
                    {
                        XListItemVersion sourceVersion = sourceItem as XListItemVersion;

                        if (this._isTaskReimport)
                        {
                            DataRow[] exportActivityRow = this._taskSettings.GetReimportActivityRow(sourceVersion.ListItem.FileRef, this._sourceIndex.ToString(), sourceVersion.VersionNumber.ToString());
                            if (exportActivityRow.Length > 0)
                            {
                                DataRow result = exportActivityRow[0];
                                // Unlike the item case, an exclusion here also requires the row's
                                // fileVersion to match this version number.
                                if ((result["sourceURL"].ToString() == sourceVersion.ListItem.FileRef) && (result["targetURL"].ToString() == "_non_select_checkbox_") && (result["fileVersion"].ToString() == sourceVersion.VersionNumber.ToString()))
                                {
                                    _isElligleForFolderExport = false;
                                }
                            }
                        }

                        if (!_isElligleForFolderExport)
                        {
                            return false;
                        }

                        sourceFolderPath = sourceVersion.ListItem.FolderPath;
                        _fileName = sourceVersion.ListItem.Name;
                        folderName = sourceVersion.ListItem.FileRef;
                        // The action name puts the version number between two values returned by
                        // br.
                        _actionName = XPlicaListManagement15.br.cad() + sourceVersion.VersionNumber.ToString() + XPlicaListManagement15.br.bzp();
                        _actionSourceFileVersion = sourceVersion.VersionNumber.ToString();
                        _isMajorVersion = sourceVersion.VersionNumber.Minor == 0;
                        _fileTimeCreated = sourceVersion.ListItem.Created;
                        // For a version, the last-modified time and modifier come from the
                        // version's own creation time and author. The created time and creator
                        // still come from the parent item.
                        _fileTimeLastModified = sourceVersion.VersionCreated;
                        _fileCreatedBy = sourceVersion.ListItem.CreatedBy;
                        _fileModifiedBy = sourceVersion.CreatedBy;
                        _sourceFileCreatedById = sourceVersion.ListItem.CreatedById;
                        _SourceFileModifiedById = sourceVersion.CreatedById;
                        _fileContentType = sourceVersion.ContentType;
                        _fileApprovalStatus = sourceVersion.ApprovalStatus;
                        _fileApproverComments = sourceVersion.ApproverComments;

                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                    }
                    else
                    {
                        // Any other source type, like a null source, fails quietly: nothing is
                        // logged and the action fields are not set.
                        isSucceeded = false;
                    }
                }
                else
                {
                    isSucceeded = false;
                }

                if (isSucceeded)
                {
                    // RetrieveNewNameForFile receives the item's FileRef, which is also passed on
                    // to ImportFolderItem.
                    RetrieveNewNameForFile(folderName);

                    sourceFolderPath = GetUploadFileName(sourceFolderPath);
                    // targetItem and targetFolder come back by ref, and the alert and workflow
                    // steps below use the returned targetItem as their key.
                    ImportFolderItem(sourceListItem, destinationFolder, folderName, isVideoFile, ref targetItem, ref targetFolder);
                    //Migrate alerts
                    if (_taskSettings.SharePointContentOptions.AlertOption == SPContentOptions.AlertOptions.Migrate && typeof(XListItem).Equals(sourceItem.GetType()) && _itemIdTable != null && !_itemIdTable.ContainsKey(sourceListItem.Id))
                        _itemIdTable.Add(sourceListItem.Id, targetItem.Id);

                    //Migrate workflow
                    if (_taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.None && typeof(XListItem).Equals(sourceItem.GetType()) && _workflowInstances != null && !_workflowInstances.ContainsKey(targetItem) && sourceListItem.WorkflowInstances.Count > 0)
                    {
                        // Workflow instances are copied into a new list under the target item. The
                        // ContainsKey guard queues them at most once per target item, and only
                        // when the source has at least one instance.
                        List<XWorkflowInstance> xWorkflows = new List<XWorkflowInstance>();
                        foreach (XWorkflowInstance xWorkflow in sourceListItem.WorkflowInstances)
                            xWorkflows.Add(xWorkflow);

                        _workflowInstances.Add(targetItem, xWorkflows);
                    }

                    //Migrates workflow data for 2013 workflows in site migration option.
                    if (_isSiteLevelMigration && _taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.None && typeof(XListItem).Equals(sourceItem.GetType()) && sourceListItem.ParentList.ParentWeb.Version.GetVersionFamily() == SPVersionFamily.SharePoint2013 && targetItem.ParentList.ParentWeb.Version.GetVersionFamily() == SPVersionFamily.SharePoint2013 && _workflowInstances2013 != null && !_workflowInstances2013.ContainsKey(targetItem))
                    {
                        // 2013 workflow data is queued only in a site-level migration where the
                        // source and target webs both belong to the SharePoint 2013 family. An
                        // empty result adds no entry.
                        List<string> inprocessInstance = GetWorkflowInstances2013(sourceListItem);
                        if (inprocessInstance.Count > 0)
                        {
                            _workflowInstances2013.Add(targetItem, inprocessInstance);
                        }
                    }


                }

            }
            catch (Exception exception)
            {
                // An exception becomes a failed result, with status index -3, result -1 and the
                // exception message as remarks, instead of propagating to the caller.
                isSucceeded = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bzv(), exception.Message);
                _actionStatusIndex = -3;
                _actionResult = -1;
                _actionStatus = XPlicaListManagement15.br.lm();
                _actionRemarks = exception.Message;
            }

            return isSucceeded;
        }
        /// <summary>
        /// Migrates the attachment for the destination item.
        /// </summary>
        /// <param name="sourceItem">Source File Information</param>
        /// <param name="destinationItem">Destination File Information</param>
        /// <param name="attachmentPath">File Path</param>
        private void MigrateAttachment(XListItem sourceItem, XListItem destinationItem, string attachmentPath)
        {
            try
            {
                // The stream length is converted with GetSizeFromBytesToKB and added to _totalSize
                // before the destination is checked, so the size is counted even when no
                // attachment is added.
                Stream attachmentStream = sourceItem._GetAttachment(attachmentPath);
                _fileSize = GetSizeFromBytesToKB(attachmentStream.Length);
                _actionFileSize = _fileSize.ToString();
                _totalSize += _fileSize;
                if (attachmentStream != null)
                {
                    // The attachment is added only when the destination item is present and
                    // exists.
                    if (destinationItem != null && destinationItem.Exists)
                    {
                        // The attachment name is the part of attachmentPath after the last
                        // occurrence of the value returned by br.ϊ(). If that value does not
                        // occur, LastIndexOf gives -1, the substring starts at 0, and the whole
                        // path is used.
                        AddAttachment(attachmentStream, destinationItem, attachmentPath.Substring(attachmentPath.LastIndexOf(XPlicaListManagement15.br.ϊ()) + 1));
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.ayp(), XPlicaListManagement15.br.ªσ(), ex.Message);
            }
        }
        /// <summary>
        /// Gets the attachments and calls MigrateAttachment for each attachment.
        /// </summary>
        /// <param name="sourceItem">Source Item Information</param>
        /// <param name="destinationItem">Destination Item Information</param>
        private void ExportAttachments(XListItem sourceItem, XListItem destinationItem)
        {
            try
            {
                // Attachments are exported only when the destination list reports that it supports
                // them.
                if (_destinationList.Attachments())
                {
                    // This refreshes the _targetItem field, not the destinationItem parameter,
                    // before the handler is built.
                    _targetItem.Refresh();
                    // The handler receives this runner, the source item's web and list, the source
                    // item's Id as a string, and the destination item. _EndProcessing then runs it
                    // as an Export request.
                    AttachmentExportHandler handler = new AttachmentExportHandler(this, sourceItem.ParentWeb, sourceItem, destinationItem, sourceItem.ParentList, sourceItem.Id.ToString());
                    _sourceRequestManager._EndProcessing(RequestType.Export, handler, false,"");
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.ayp(), XPlicaListManagement15.br.cab(), exception.Message);
            }
        }
    }
}

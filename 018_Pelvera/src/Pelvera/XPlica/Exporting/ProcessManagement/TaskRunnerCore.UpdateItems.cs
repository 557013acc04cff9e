/*
 * Creates or updates destination list items and folders for one source entry, then records the
 * outcome in shared `_action*` fields and counters that `TrackImportProcess` logs. Each update
 * method first has to pass `PrepareListItem…` and then `Begin…Import`. Only after both pass does
 * it save or update metadata, set result codes and counters, and build `_actionRemarks` and
 * `_actionInfo` in a `finally` block. `AssignMetadata` fills the shared metadata, content-type and
 * content-approval error fields that those `finally` blocks later read. They are instance fields,
 * so the remarks reflect whatever the latest `AssignMetadata` call left in them. Batch mode on the
 * request manager is switched on and off within `CreateNewFolderItem` alone.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Data;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.Windows.Application;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using System.Collections;
using System.Web.Services;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.Taxonomy;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Creates a new item in `destinationFolder`, marks it as a folder, saves it and, on
        /// success, adds the matching folder to the destination list. The new item is returned
        /// through `targetItem`, which is overwritten as soon as it is created. The added folder is
        /// returned through `targetFolder`, which changes only on success. Note that
        /// `BeginFolderItemImport` is given the incoming `targetFolder`, not the new item.
        /// </summary>
        private void CreateNewFolderItem(string absoluteSourceFilePath, SPFolderOnline destinationFolder, ref SPListItemOnline targetItem, ref SPFolderOnline targetFolder, SPListItemOnline sourceItem)
        {
            // `isImportSuccess` starts false and becomes true only through `Save` and
            // `PersistSystemData`, so any skipped step counts as a failure.
            bool isImportSuccess = false;
            string exceptionMessage = string.Empty;
            // Starts true and turns false only once both gates pass. If `CreateItem`, preparation
            // or the begin step fails or throws, the `finally` block records nothing and the
            // exception is only logged.
            bool folderUpdateFailed = true;
            bool isBatchupdateEnabled = false;

            try
            {
                // The action time and name are set before the item exists, so the tracked record
                // carries the start of the attempt even when it fails.
                _actionTime = DateTime.Now;
                _actionName = XPlicaListManagement15.br.bqt();

                // The caller's reference is replaced here, so after a failure the caller still
                // holds this new, possibly unsaved item.
                targetItem = destinationFolder.CreateItem();

                if (PrepareListItemImport(targetItem, absoluteSourceFilePath, 1.0d))
                {
                    if (BeginFolderItemImport(targetFolder, 1.0d))
                    {
                        folderUpdateFailed = false;

                        // Update FSObjType to Folder after upload.
                        SetFSObjType(targetItem, XPlicaListManagement15.br.lb());

                        // Batch mode is switched on only for version families above Online. It is
                        // switched off again in both branches of the finally block, so a failed save
                        // does not leave it on.
                        if (targetItem.Context().Version.GetVersionFamily() > Pelvera.SharePoint.Remoting.SPVersionFamily.SPVersionFamily_Online)
                        {
                            targetItem.Context().RequestManager.SetBatchMode(true);
                            isBatchupdateEnabled = true;
                        }

                        // For Links lists, this field is filled from the source item name before
                        // the save, so it goes out with the first write.
                        if (_destinationList.BaseTemplate == (int)ListTemplateType.Links)
                        {
                            targetItem.SetFieldValue(XPlicaListManagement15.br.aci(), _actionSourceItemName);
                        }

                        // With batching active, system data is queued before `Save` so that it
                        // travels in the same batch. When `IsRomWSAccessible` is also true,
                        // `PersistSystemData` runs a second time after the save.
                        if (targetItem.Context().IsBatchEnabled())
                        {
                            PersistSystemData(targetItem, true);
                        }

                        // A checked-out item is not saved, which leaves `isImportSuccess` false
                        // and sends the `finally` block down the failure branch.
                        if (targetItem != null && !targetItem.IsCheckedOut())
                        {
                            isImportSuccess = targetItem.Save();
                        }

                        // The save result is replaced by the `PersistSystemData` result, so a
                        // failed persist turns a successful save into a failed import.
                        if (isImportSuccess && IsRomWSAccessible)
                        {
                            isImportSuccess = PersistSystemData(targetItem, true);
                        }

                        targetItem.ResetStatus();

                        // Any metadata error text is moved into the remarks here. The failure
                        // branch below overwrites the remarks with the exception message, so this
                        // text survives only on success.
                        if (_metadataErrorDescription != null)
                        {
                            _actionRemarks = _metadataErrorDescription;
                        }
                        // This step applies only to Online version families. It removes a field
                        // value and then sends the item through `_x64updater` for discussion-board
                        // and links lists, or when the item holds a BDC field. Other lists get no
                        // extra update.
                        if (IsRomWSAccessible && _destinationList.Context().Version.GetVersionFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SPVersionFamily_Online)
                        {
                            targetItem.RemoveFieldValue(XPlicaListManagement15.br.md());
                            if (targetItem != null && (_destinationList.BaseTemplate == (int)ListTemplateType.DiscussionBoard || _destinationList.BaseTemplate == (int)ListTemplateType.Links))
                            {
                                _x64updater.UpdateListItem(targetItem, true);
                            }
                            else if (_doesItemContainsBDCField == true)
                            {
                                _x64updater.UpdateListItem(targetItem, true);
                            }
                        }
                    }

                }

            }
            catch (Exception exc)
            {
                // An exception thrown after the gates passed leads to the failure record below,
                // with the exception message as remarks.
                isImportSuccess = false;
                exceptionMessage = exc.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.mh(), XPlicaListManagement15.br.bqu(), exc.Message);
            }
            finally
            {
                // Reporting happens only when both gates passed, whichever way the `try` block
                // ended.
                if (!folderUpdateFailed)
                {
                    if (!isImportSuccess)
                    {
                        // Batch mode is turned off before tracking, so the tracking calls are not
                        // queued into the batch.
                        if (isBatchupdateEnabled)
                        {
                            targetItem.Context().RequestManager.SetBatchMode(false);
                        }
                        // The failure outcome is status index -3 and result -800, and it counts
                        // against the folder error total.
                        _actionStatusIndex = -3;
                        _actionResult = -800;
                        _actionStatus = XPlicaListManagement15.br.lm();
                        _actionRemarks = exceptionMessage;
                        _entryFolderErrors++;
                        TrackImportProcess();
                    }
                    else
                    {

                        // Version and URL are read from the saved item before the folder is added,
                        // so they describe the item and not the new folder.
                        _actionDestinationFileVersion = targetItem.Version.ToString();
                        _actionDestinationBaseURL = targetItem.File().ServerRelativeUrl;
                        _actionResult = 1;

                        // The folder path is the destination folder URL, the `ϊ()` string and the
                        // item title. The result goes back to the caller through `targetFolder`.
                        targetFolder = _destinationList.AddFolder(destinationFolder.FolderUrl + XPlicaListManagement15.br.ϊ() + targetItem.Title);
                        // The link from the source path is pointed at the new item's
                        // server-relative URL, using both list contexts.
                        UpdateNavigationLink(_sourceList.Context(), _destinationList.Context(), absoluteSourceFilePath, targetItem.ServerRelativeUrl());

                        _actionDestinationItemName = GetItemName(targetItem);
                        _actionDestination = targetItem.ServerRelativeUrl();
                        // Each of the five error descriptions goes into `_actionRemarks` when its
                        // flag is set, and into `_actionInfo` otherwise. The `aad()` string is
                        // added only when the target is non-empty and does not already end with
                        // it. For example, remarks "A" plus description "B" give "A", `aad()`,
                        // "B", while empty remarks give just "B".
                        if (!string.IsNullOrEmpty(_createdByErrorDescription))
                        {
                            if (_isCreatedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _createdByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _createdByErrorDescription;
                            }
                        }

                        // Modified-by description, routed the same way.
                        if (!string.IsNullOrEmpty(_modifiedByErrorDescription))
                        {
                            if (_isModifiedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _modifiedByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _modifiedByErrorDescription;
                            }
                        }

                        // Created-date description, routed the same way.
                        if (!string.IsNullOrEmpty(_createdDateErrorDescription))
                        {
                            if (_isCreatedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _createdDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _createdDateErrorDescription;
                            }
                        }

                        // Modified-date description, routed the same way.
                        if (!string.IsNullOrEmpty(_modifiedDateErrorDescription))
                        {
                            if (_isModifiedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _modifiedDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _modifiedDateErrorDescription;
                            }
                        }

                        // Content-type description, routed to remarks or info by
                        // `_isContentTypeError`.
                        if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                        {
                            if (_isContentTypeError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.adt();
                                _actionRemarks += _contentTypeErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _contentTypeErrorDescription;
                            }
                        }

                        // Batch mode is switched off on the success path too, before tracking.
                        if (isBatchupdateEnabled)
                        {
                            targetItem.Context().RequestManager.SetBatchMode(false);
                        }

                        // A positive result that still has remarks gets the `bqn()` suffix on its
                        // status. For example, result 1 with remarks "late date" keeps the success
                        // status with that suffix added.
                        if (_actionResult > 0 && _actionRemarks.Trim() != string.Empty)
                        {
                            _actionStatus += XPlicaListManagement15.br.bqn();
                        }
                        // Each branch of the `finally` block calls `TrackImportProcess` once.
                        TrackImportProcess();
                    }
                }
            }
        }

        /// <summary>
        /// Updates an existing destination item from its source. If preparation fails, it sets both
        /// failure flags and returns without tracking. If the begin step fails, it returns with
        /// nothing recorded. Once both pass, the outer `finally` block runs on every path,
        /// including the early abort. That block advances `ProcessIndex`, builds the remarks,
        /// tracks the result and refreshes the UI.
        /// </summary>
        private void UpdateListItem(SPListItemOnline sourceItem, string absoluteSourceFilePath, double innerProcessIndex, bool hasUnique, bool isFolderItem, ref SPListItemOnline item)
        {
            string newTitle = string.Empty;
            // `metadataRemarks` receives the out value of `UpdateMetadataValues`.
            string metadataRemarks = string.Empty;
            // A false result here marks both the file and the item as failed, and no action record
            // is written.
            if (PrepareListItemUpdate(item, absoluteSourceFilePath, innerProcessIndex))
            {
                if (BeginListItemImport(item, innerProcessIndex))
                {
                    try
                    {
                        // When the rule does not allow import, the item is skipped with result 20
                        // and counted as ignored.
                        if (_doesRuleAllowToImport)
                        {
                            // When this is true, the method aborts with result -10 and an item
                            // error. The return still runs the outer `finally` block, so the abort
                            // is tracked and shown in the UI.
                            if (CanAllowToImport)
                            {
                                _actionResult = -10;
                                _actionStatus = XPlicaListManagement15.br.bqg();
                                _entryItemErrors++;
                                return; //Abort the process.
                            }

                            try
                            {
                                // This field value is removed and the status reset before the
                                // metadata update, so the update starts from a clean change state.
                                item.RemoveFieldValue(XPlicaListManagement15.br.bph());
                                item.ResetStatus();
                                // The version and file size come back through out parameters
                                // written straight into the action fields. The version is
                                // overwritten by the inner `finally` block from `item.Version`.
                                bool metadataUpdate = UpdateMetadataValues(item, sourceItem, absoluteSourceFilePath, hasUnique, false, out _actionDestinationFileVersion, out _actionFileSize, out metadataRemarks);
                                // The title is captured after the update, so the issue-tracking
                                // lookups match the new destination title.
                                newTitle = item.Title;
                                item.ResetStatus();
                                // Two things lead to the first branch: a successful metadata
                                // update, and the Overwrite option. A successful update without
                                // Overwrite takes the second branch, which records result 1; a
                                // failed update keeps the failure its update recorded.
                                if (metadataUpdate && _taskSettings.ItemOptions.Option == Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                                {
                                    // The Overwrite branch clears the remarks and counts the size
                                    // and version. It sets neither `_actionResult` nor the status.
                                    _actionRemarks = "";
                                    _actionDestinationBaseURL = item.File().ServerRelativeUrl;
                                    _exportedSize += _fileSize;
                                    _fileVersionsExported++;
                                    try
                                    {
                                        // For issue-tracking sources, every self-lookup handler
                                        // waiting on this title is marked as existing. Failures
                                        // here are only logged and do not change the item's
                                        // result.
                                        if (_sourceList.BaseTemplate == (int)ListTemplateType.IssueTracking)
                                        {
                                            IEnumerable<SelfLookupHandler> handlers =
                                                from SelfLookupHandler hdlr in _selfLookupHandler
                                                where hdlr.RequiredTitle == newTitle
                                                select hdlr;

                                            if (handlers != null && handlers.Count() > 0)
                                            {
                                                foreach (SelfLookupHandler handler in handlers)
                                                {
                                                    handler.IsItemExists = true;
                                                }
                                            }
                                        }
                                    }
                                    catch (System.Exception exc)
                                    {
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.bmc(), XPlicaListManagement15.br.bqo(), exc.Message);
                                    }
                                }
                                else if (metadataUpdate)
                                {
                                    _actionRemarks = "";

                                    // With versioning on the destination list, folders get status
                                    // index 3 and count as completed folders, and files get index
                                    // 5. Without versioning, only the status text changes and the
                                    // index keeps its earlier value.
                                    if (_destinationList.ConsidersVersions())
                                    {
                                        if (isFolderItem)
                                        {
                                            _actionStatusIndex = 3;
                                            _actionStatus = XPlicaListManagement15.br.bqi();
                                            _entryFolderCompleted++;
                                        }
                                        else
                                        {
                                            _actionStatusIndex = 5;
                                            _actionStatus = XPlicaListManagement15.br.bqp();
                                        }
                                    }
                                    else
                                    {
                                        if (isFolderItem)
                                        {
                                            _actionStatus = XPlicaListManagement15.br.bkn();
                                        }
                                        else
                                        {
                                            _actionStatus = XPlicaListManagement15.br.bqq();
                                        }
                                    }

                                    // Name and URL are set here, and the inner `finally` block
                                    // sets the name again through `GetItemName`.
                                    _actionDestinationItemName = item.Title;
                                    _actionDestinationBaseURL = item.File().ServerRelativeUrl;
                                    // Result 1 marks success. `_exportedSize` grows by this file's
                                    // `_fileSize` and one exported version is counted.
                                    _actionResult = 1;
                                    _exportedSize += _fileSize;
                                    _fileVersionsExported++;
                                    try
                                    {
                                        // Same handler marking as the Overwrite branch, with a
                                        // different log key on failure.
                                        if (_sourceList.BaseTemplate == (int)ListTemplateType.IssueTracking)
                                        {
                                            IEnumerable<SelfLookupHandler> handlers =
                                                from SelfLookupHandler hdlr in _selfLookupHandler
                                                where hdlr.RequiredTitle == newTitle
                                                select hdlr;

                                            if (handlers != null && handlers.Count() > 0)
                                            {
                                                foreach (SelfLookupHandler handler in handlers)
                                                {
                                                    handler.IsItemExists = true;
                                                }
                                            }
                                        }
                                    }
                                    catch (System.Exception exc)
                                    {
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.bmc(), XPlicaListManagement15.br.bqr(), exc.Message);
                                    }
                                }
                            }
                            catch (System.Exception exc)
                            {
                                // A failure inside the metadata step gives result -7, the
                                // exception message as remarks and one item error. The outer catch
                                // records the same values under a different log key.
                                _actionResult = -7;
                                _actionRemarks = exc.Message;
                                _actionStatus = XPlicaListManagement15.br.bqj();
                                _entryItemErrors++;
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bqk(), exc.Message);
                            }
                            finally
                            {
                                // These run on success and failure alike. The version read from
                                // the item replaces the value from the out parameter.
                                _actionDestinationItemName = GetItemName(item);
                                _actionDestinationFileVersion = item.Version.ToString();
                            }


                        }
                        else
                        {
                            // Rule-disallowed items here get result 20 and are counted as ignored.
                            _actionResult = 20;
                            _actionStatus = XPlicaListManagement15.br.bqs();
                            _filesIgnored++;
                        }
                    }
                    catch (System.Exception exc)
                    {
                        _actionResult = -7;
                        _actionRemarks = exc.Message;
                        _actionStatus = XPlicaListManagement15.br.bqj();
                        _entryItemErrors++;
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bql(), exc.Message);
                    }
                    finally
                    {
                        // Progress advances by the caller's share for this item, whatever the
                        // outcome. For example, 0.25 moves `ProcessIndex` from 3.0 to 3.25.
                        ProcessIndex += innerProcessIndex;
                        _actionDestination = item.ServerRelativeUrl();
                        // A metadata error sets `_doesContainMetadataExtractionError` the first
                        // time one is found with a metadata entry present. Task details are
                        // tracked only then, because the flag stays set afterwards. The prefixed
                        // description is added to the remarks every time, and the failing row is
                        // logged.
                        if (_isMetadataError)
                        {
                            if (!_doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
                            {
                                _doesContainMetadataExtractionError = true;
                                TrackTaskProcessDetails();
                            }
                            if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                _actionRemarks += XPlicaListManagement15.br.adt();
                            _actionRemarks += XPlicaListManagement15.br.bkp() + _metadataErrorDescription;
                            TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
                        }

                        // Created-by, modified-by, date and content-type descriptions are routed
                        // to remarks or info by their flags, exactly as in `CreateNewFolderItem`.
                        if (!string.IsNullOrEmpty(_createdByErrorDescription))
                        {
                            if (_isCreatedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _createdByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _createdByErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_modifiedByErrorDescription))
                        {
                            if (_isModifiedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _modifiedByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _modifiedByErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_createdDateErrorDescription))
                        {
                            if (_isCreatedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _createdDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _createdDateErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_modifiedDateErrorDescription))
                        {
                            if (_isModifiedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.aad();
                                _actionRemarks += _modifiedDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _modifiedDateErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                        {
                            if (_isContentTypeError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionRemarks += XPlicaListManagement15.br.adt();
                                _actionRemarks += _contentTypeErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(XPlicaListManagement15.br.aad()))
                                    _actionInfo += XPlicaListManagement15.br.aad();
                                _actionInfo += _contentTypeErrorDescription;
                            }
                        }


                        // Any content-approval error from `AssignMetadata` is appended through
                        // `AppendActionString` with the `bqm()` prefix.
                        if (_contentApprovalStatusErrorDescription != "")
                        {
                            _actionRemarks = AppendActionString(_actionRemarks, XPlicaListManagement15.br.bqm()+ _contentApprovalStatusErrorDescription);
                        }


                        // Successful results that carry remarks get the `bqn()` suffix on their
                        // status before tracking.
                        if (_actionResult > 0 && _actionRemarks.Trim() != string.Empty)
                        {
                            _actionStatus += XPlicaListManagement15.br.bqn();
                        }

                        // The action is tracked first and the runner UI is refreshed second, for
                        // the current `_index`.
                        TrackImportProcess();
                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                    }
                }
            }
            else
            {
                // Both failure flags are set so that later code sees the file and the item as not
                // imported.
                _isFileImportFailed = true;
                _isItemImportFailed = true;
            }
        }
        /// <summary>
        /// Updates an existing folder item, following the same gates and outer `finally` flow as
        /// `UpdateListItem`. A successful update without Overwrite adds the destination folder,
        /// when `IsRomWSAccessible`, at the folder URL, the `ϊ()` string and `_fileName`. A
        /// rule-disallowed folder gets result 2. The remarks include the metadata, content-type and
        /// content-approval errors, but not the created-by or modified-by and date descriptions.
        /// </summary>
        private void UpdateFolderItem(SPListItemOnline sourceItem, string absoluteSourceFilePath, SPFolderOnline destinationFolder, double innerProcessIndex, bool hasUnique, ref SPListItemOnline item, ref SPFolderOnline targetFolder)
        {
            if (PrepareListItemUpdate(item, absoluteSourceFilePath, innerProcessIndex))
            {
                if (BeginListItemImport(item, innerProcessIndex))
                {


                    try
                    {
                        if (_doesRuleAllowToImport)
                        {

                            if (CanAllowToImport)
                            {
                                _actionResult = -10;
                                _actionStatus = XPlicaListManagement15.br.bqg();
                                _entryItemErrors++;
                                return; //Abort the process.
                            }


                            try
                            {
                                // `UpdateMetadataValuesForFolderItem` returns success and writes
                                // the version and size straight into the action fields.
                                bool folderUpdate = UpdateMetadataValuesForFolderItem(item, sourceItem, absoluteSourceFilePath, hasUnique, out _actionDestinationFileVersion, out _actionFileSize);
                                // The Overwrite branch records status index 5, the `bqh()` status
                                // and result 1, adds the size and counts one version.
                                if (folderUpdate && _taskSettings.ItemOptions.Option == Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                                {
                                    _actionStatusIndex = 5;

                                    _actionRemarks = "";


                                    _actionStatus = XPlicaListManagement15.br.bqh();
                                    _actionDestination = item.ServerRelativeUrl();
                                    _actionDestinationBaseURL = item.File().ServerRelativeUrl;
                                    _actionResult = 1;
                                    _exportedSize += _fileSize;
                                    _fileVersionsExported++;
                                    _entryItemErrors++;
                                }
                                else if (folderUpdate)
                                {

                                    _actionRemarks = "";

                                    // The folder is added only when `IsRomWSAccessible`. Otherwise
                                    // `targetFolder` keeps the caller's value.
                                    if (IsRomWSAccessible)
                                    {
                                        targetFolder = _destinationList.AddFolder(destinationFolder.FolderUrl + XPlicaListManagement15.br.ϊ() + _fileName);
                                    }

                                    // The non-Overwrite success is recorded as status index 3 and
                                    // result 1, and counts one completed folder.
                                    _actionStatusIndex = 3;
                                    _actionStatus = XPlicaListManagement15.br.bqi();
                                    _actionDestination = item.ServerRelativeUrl();
                                    _actionDestinationBaseURL = item.File().ServerRelativeUrl;
                                    _actionResult = 1;
                                    _exportedSize += _fileSize;
                                    _fileVersionsExported++;
                                    _entryFolderCompleted++;



                                }
                            }
                            catch (System.Exception exc)
                            {
                                // An exception in the folder update also sets status index -5,
                                // together with result -7 and the message as remarks.
                                _actionStatusIndex = -5;
                                _actionResult = -7;
                                _actionRemarks = exc.Message;
                                _actionStatus = XPlicaListManagement15.br.bqj();
                                _entryItemErrors++;
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bqk(), exc.Message);
                            }
                            finally
                            {
                                // The status is reset whatever the outcome, and the version is
                                // then read back from the item, replacing the out value.
                                item.ResetStatus();
                                _actionDestinationFileVersion = item.Version.ToString();
                            }


                        }
                        else
                        {
                            // Rule-disallowed folders get result 2 and are counted as ignored.
                            _actionResult = 2;
                            _actionStatus = XPlicaListManagement15.br.bgq();
                            _filesIgnored++;
                        }
                    }
                    catch (System.Exception exc)
                    {
                        _actionResult = -7;
                        _actionRemarks = exc.Message;
                        _actionStatus = XPlicaListManagement15.br.bqj();
                        _entryItemErrors++;
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bql(), exc.Message);
                    }
                    finally
                    {
                        // Progress, destination URL, remarks, tracking and UI refresh run for
                        // every outcome once the begin step has passed.
                        ProcessIndex += innerProcessIndex;
                        _actionDestination = item.ServerRelativeUrl();
                        // Handled as in `UpdateListItem`: task details are tracked once per task
                        // and the row error is logged each time.
                        if (_isMetadataError)
                        {
                            if (!_doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
                            {
                                _doesContainMetadataExtractionError = true;
                                TrackTaskProcessDetails();
                            }

                            if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                _actionRemarks += XPlicaListManagement15.br.adt();
                            _actionRemarks += XPlicaListManagement15.br.bkp() + _metadataErrorDescription;
                            TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
                        }

                        // Content-type errors are appended with the `bkq()` prefix whenever the
                        // flag is set, whether or not the description is empty.
                        if (_isContentTypeError)
                        {
                            if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(XPlicaListManagement15.br.aad()))
                                _actionRemarks += XPlicaListManagement15.br.adt();
                            _actionRemarks += XPlicaListManagement15.br.bkq() + _contentTypeErrorDescription;
                        }


                        if (_contentApprovalStatusErrorDescription != "")
                        {
                            _actionRemarks = AppendActionString(_actionRemarks, XPlicaListManagement15.br.bqm()+ _contentApprovalStatusErrorDescription);
                        }

                        if (_actionResult > 0 && _actionRemarks.Trim() != string.Empty)
                        {
                            _actionStatus += XPlicaListManagement15.br.bqn();
                        }

                        TrackImportProcess();
                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                    }

                }
            }
            else
            {
                // Only the file failure flag is set here. `_isItemImportFailed` is left unchanged.
                _isFileImportFailed = true;
            }
        }
        /// <summary>
        /// Loads the metadata for one file and applies it to the destination item in a fixed order.
        /// The order is content type, metadata-row values, column values, specific values,
        /// attachment, system dates and users, and finally content-approval settings. Error text
        /// accumulates in `_metadataErrorDescription` and the error flags are only ever ORed, so
        /// nothing in this method clears an error flag.
        /// </summary>
        private void AssignMetadata(SPListItemOnline item, string absoluteSourceFilePath)
        {
            
            DataRow[] selectedRows = null;
            // The attachment value is reset on each call so that an earlier file's value cannot
            // carry over when this file has no row.
            _attachmentValue = "";

            selectedRows = GetMetadataRowForFile(absoluteSourceFilePath);
            
            // A checked-out item is released only before the pre-export action has run, and only
            // when either the existing-file option or the checked-out-user option is Overwrite.
            if(item.IsCheckedOut()==true && _isPreExportActionDone == false)
            {
                if (_taskSettings.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.Overwrite || _taskSettings.FileOptions.UserCheckedOutAction == Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Overwrite)
                {
                    item.UndoCheckOut();
                    
                }

            }

			// Only the first matching row is used. With no rows and a null `_metadataTable`, both
			// the flag and `_metadataRow` keep their previous values.
			if (selectedRows != null && selectedRows.Length > 0)
			{
				_isMetatdataEntryAvailable = true;
				_metadataRow = selectedRows[0];
			}
			else if (_metadataTable != null)
			{
				_isMetatdataEntryAvailable = false;
			}

			// The content type is assigned before any field values, so the values are set against
			// that content type's fields.
			AssignContentType(item);

			if (_isMetatdataEntryAvailable && _metadataRow != null)
			{
				// This assignment replaces the previous description rather than appending to it.
				// The mandatory-error flag is written through the out parameter.
				_metadataErrorDescription = SetMetadataValues(item, _metadataRow, out _isMandatoryMetadataError);
				_isMetadataError = _isMetadataError || (_metadataErrorDescription != string.Empty);
				
			}

			// Column and specific values append their errors and share the mandatory flag by
			// `ref`, so either call can raise it.
			_metadataErrorDescription = AppendActionString(_metadataErrorDescription, SetColumnValues(item, ref _isMandatoryMetadataError));
			_isMetadataError = _isMetadataError || (_metadataErrorDescription != string.Empty);

			_metadataErrorDescription = AppendActionString(_metadataErrorDescription, SetSpecificValues(item, ref _isMandatoryMetadataError));
			_isMetadataError = _isMetadataError || (_metadataErrorDescription != string.Empty);

            
            // Assign attachment value
            if (selectedRows != null && selectedRows.Length > 0 && !string.IsNullOrEmpty(_attachmentColumn))
            {
                // A `DBNull` cell becomes an empty string, and any other value is converted with
                // `ToString`.
                _attachmentValue = _metadataRow[_attachmentColumn] == System.DBNull.Value ? "" : _metadataRow[_attachmentColumn].ToString();
            }

			SetSystemDates(item);

			SetSystemUsers();

			// The description is cleared and then refilled from the service check. A non-empty
			// result skips all content-approval assignment below.
			_contentApprovalStatusErrorDescription = "";
			_contentApprovalStatusErrorDescription = CheckServiceStatusForContentApproval(true);

			if (_columnMappingSettings != null)
				SetFileApproverComments();
            if (_contentApprovalStatusErrorDescription == "")
            {
                string comment = "";
                switch (_columnMappingSettings.MetadataSettings.FileContentApprovalStatus)
                {
                    // `DoNotImport` leaves the item Pending, with no comment and no error.
                    case ContentApprovalStatusOptions.DoNotImport:
                        {
                            _contentApprovalStatusErrorDescription = "";
                            _contentApprovalStatus = XPlicaListManagement12.SPContentApprovalStatusType.Pending;
                            _contentApprovalStatusComment = "";
                            break;
                        }
                    // `FromSource` converts the source approval status and can return an error
                    // description. The comment text is built from the resulting status and the
                    // list history, and its macro is then replaced.
                    case ContentApprovalStatusOptions.FromSource:
                        {
                            _contentApprovalStatusErrorDescription = SetContentApprovalStatus(_fileApprovalStatus, false, item.ParentList.History());
                            comment = GetApprovalText(_contentApprovalStatus, item.ParentList.History());
                            ReplaceContentApprovalCommentMacro(comment);
                            break;
                        }
                    // Every other option maps straight to an approval status through
                    // `ToApprovalStatus`, with the comment built the same way as for `FromSource`.
                    default:
                        {
                            _contentApprovalStatusErrorDescription = "";
                            _contentApprovalStatus = _columnMappingSettings.MetadataSettings.FileContentApprovalStatus.ToApprovalStatus();
                            comment = GetApprovalText(_contentApprovalStatus, item.ParentList.History());
                            ReplaceContentApprovalCommentMacro(comment);

                            break;
                        }
                }
            }

			// Errors from the user, date and content-type steps are folded into
			// `_isMetadataError`, which the update methods read to decide on metadata remarks.
			_isMetadataError = _isMetadataError || _isCreatedByError || _isCreatedDateError || _isModifiedByError || _isModifiedDateError || _isContentTypeError;
            selectedRows = null;

		}
    }
}

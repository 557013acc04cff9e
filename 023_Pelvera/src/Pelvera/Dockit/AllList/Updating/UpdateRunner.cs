/*
 * Applies one batch row's action to a remote destination list and records the outcome in fields
 * shared across the class. GetParentObject turns a row's folder path into the list or one of its
 * folders and caches the last answer; in the Document module it can also widen _selectedAction
 * from the batch file's sub-category instruction. UpdateMetadataFromRow chooses the lookup folder
 * and the target, creating missing lookup folders through CreateNestedFolders. UpdateProgress then
 * hands a folder or list to UpdateFolder and a file to UpdateFile, and these set resultStatus, the
 * lookup* messages and the counters, publishing them through UpdateBatchSettingsEvent and
 * UpdateProgressBar. RunTask backs up settings, runs UpdateMethod and maps updateResult to a
 * RunTaskResult; ReleaseResources saves results and disposes the remote objects, and CancelTask
 * raises the cancel flags.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Pelvera.DocKIT;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class UpdateRunner : UpdateTaskBase, ITaskRunner
    {

        #region Helper Functions

        /// <summary>
        /// Resolves a row's folder path to the destination list itself or to a folder in it, and
        /// reports which one through oType. The last path, object and type are cached, so
        /// consecutive rows in the same folder skip the remote lookup. When _destinationList is
        /// null it returns null and leaves oType as the caller passed it. Besides returning the
        /// parent, it can rewrite _selectedAction and _folderPathForSCI, which later steps of the
        /// row read.
        /// </summary>
        private object GetParentObject(string folderPath, DataRow row, ref RemoteObjectType oType)
        {

            object parentOBJ = null;
            // Trimming spaces and trailing slashes makes "/sites/a/Docs/" and "/sites/a/Docs"
            // compare and cache as the same path.
            folderPath = folderPath.Trim().TrimEnd('/');
            if (_destinationList != null)
            {
                // Starts from None; every branch below then overwrites it, from the lookup on a
                // cache miss or from the cached type on a hit.
                oType = RemoteObjectType.None;
                // A cache miss happens when nothing is cached yet or the path differs ignoring
                // case, so "/Sites/A/Docs" after "/sites/a/docs" counts as a hit.
                // CreateNestedFolders empties _recentCalculatedFolderPath after creating a folder,
                // which forces the next call back through the lookup.
                if (_recentCalculatedFolderPath == string.Empty || string.Compare(_recentCalculatedFolderPath, folderPath, true, CultureInfo.InvariantCulture) != 0)
                {
                    // folderPath has already lost its trailing slashes, and only the list URL is
                    // trimmed here, so a path equal to the list URL maps to the list object rather
                    // than to its root folder.
                    if (string.Equals(_destinationList.GetServerRelativeUrl().Trim(), folderPath.Trim().TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase))
                    {
                        oType = RemoteObjectType.List;
                        _recentCalculatedFolderPath = folderPath;
                        parentOBJ = _destinationList;
                        // The type is cached beside the path and object so a later hit can restore
                        // all three together.
                        _oTypeForrecentCalculatedFolderPath = oType;
                        _recentParentObject = parentOBJ;
                    }
                    else
                    {
                        _recentCalculatedFolderPath = folderPath;
                        // GetFolder fills oType through the ref argument. Whatever it returns,
                        // including a not-found type, is cached, so a repeat of the same path
                        // gives the same answer until the cache is cleared.
                        parentOBJ = _destinationList.GetFolder(folderPath, ref oType);
                        _oTypeForrecentCalculatedFolderPath = oType;
                        _recentParentObject = parentOBJ;
                    }
                }
                else
                {
                    // Cache hit: the object and type from the previous call are reused without
                    // contacting the destination.
                    parentOBJ = _recentParentObject;
                    oType = _oTypeForrecentCalculatedFolderPath;
                }
                // Only in the Document module, and only when the parent is a folder or the list,
                // may the batch file's sub-category instruction (_batchFileSCI) change the action.
                if (_currentModule == MigrationSettings.Constants.ModuleEnum.Document)
                {
                    if (oType == RemoteObjectType.Folder || oType == RemoteObjectType.List)
                    {
                        // Skipped when no instruction is given or the action is CreateNew, so
                        // CreateNew is never widened. _folderPathForSCI is the value
                        // UpdateProgress later passes to UpdateFile.
                        if ((!string.IsNullOrEmpty(_batchFileSCI)) && _selectedAction != ItemActionOptions.CreateNew)
                        {
                            _folderPathForSCI = folderPath;
                            // UpdateItems turns any action except Delete into UpdateAll; a Delete
                            // stays a plain Delete.
                            if (_batchFileSCI == MigrationSettings.LocalizedResStrings.Current.BatchFileFields.SubCategoryInstructionOptionValues.UpdateItems)
                            {
                                if (_selectedAction != ItemActionOptions.Delete)
                                    _selectedAction = ItemActionOptions.UpdateAll;
                            }
                            else if (_batchFileSCI == MigrationSettings.LocalizedResStrings.Current.BatchFileFields.SubCategoryInstructionOptionValues.DeleteAllItems)
                            {
                                // DeleteAllItems turns Delete into DeleteAll and every other
                                // action into UpdateAll. The change is written to the shared
                                // field, so the rest of the row's processing sees the widened
                                // action.
                                if (_selectedAction == ItemActionOptions.Delete)
                                    _selectedAction = ItemActionOptions.DeleteAll;
                                else
                                    _selectedAction = ItemActionOptions.UpdateAll;
                            }
                        }
                    }
                }
            }
            // Null when _destinationList is null; otherwise whatever the list lookup or the cache
            // supplied.
            return parentOBJ;
        }

        /// <summary>
        /// Replaces item with the folder's own item and forces oT to File, but only when the folder
        /// is non-null and exists in the destination. Otherwise, or when the lookup throws (the
        /// error is logged), item and oT keep their incoming values.
        /// </summary>
        private bool ResolveFolderItem(RemoteFolder folder, ref object item, ref RemoteObjectType oT)
        {
            try
            {
                if (folder != null && folder.ExistsInDestination())
                {
                    item = folder.GetFolderItem();
                    oT = RemoteObjectType.File;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorReadingFolderItem, ex.Message);
            }

            // Always true; UpdateMetadataFromRow ignores the result and reads the ref values
            // instead.
            return true;
        }

        /// <summary>
        /// Handles one row once its parent object is known: it picks a lookup folder from the
        /// passed object, optionally moves into a subfolder named by _lookupPropertyName, finds the
        /// target and hands it to UpdateProgress. It returns false only when that subfolder is
        /// missing and cannot be created; every other path that completes returns true, even when
        /// the item itself failed, and sets updateResult.
        /// </summary>
        internal bool UpdateMetadataFromRow(Object objectPassed, RemoteObjectType oType)
        {
            RemoteObjectType objType = oType;
            Object updatedObj = null;

            RemoteFolder lookupFolder = null;
            // The progress display shows the sub-category instruction here until
            // CreateNestedFolders swaps in folder names.
            lookupFolderCurrentPath = _batchFileSCI;
            // For a list, its root folder is the starting point for lookups and its URL becomes
            // the recently processed path.
            if (objType == RemoteObjectType.List)
            {
                RemoteList objList = objectPassed as RemoteList;
                lookupFolder = objList.GetRootFolder();
                _recentProcessedFolderPath = lookupFolder.GetServerRelativeUrl();
            }
            else if (objType == RemoteObjectType.Folder)
            {
                lookupFolder = objectPassed as RemoteFolder;
                _recentProcessedFolderPath = lookupFolder.GetServerRelativeUrl();
            }
            else if (objType == RemoteObjectType.File)
            {
                // For a file, the lookup starts at the root folder of the list holding the item,
                // not at the item's own folder.
                lookupFolder = (objectPassed as RemoteItem).GetParent().GetRootFolder();
                _recentProcessedFolderPath = lookupFolder.GetServerRelativeUrl();
            }

            #region File Path Mapping
            // With a lookup property name set, the lookup moves one level down: the name is joined
            // to the folder's relative URL with the WebRelativeUrl separator and that folder is
            // fetched from the list.
            if (!string.IsNullOrEmpty(_lookupPropertyName))
            {
                string folderPath = string.Empty;
                folderPath = string.Concat(lookupFolder.RelativeUrl, MigrationSettings.XmlAttributeParameter.WebRelativeUrl, _lookupPropertyName);
                lookupFolder = _destinationList.GetFolder(folderPath);
                // The || short-circuits, so CreateNestedFolders runs only for a missing folder and
                // replaces lookupFolder through ref with the last folder it fetched. If creation
                // fails the row is reported with status -2, the folder is disposed and false is
                // returned, leaving updateResult untouched.
                if (!(lookupFolder.ExistsInDestination() || CreateNestedFolders(ref lookupFolder)))
                {
                    resultStatus = -2;
                    lookupErrorMessage = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.LookupFolderNotPresent;
                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Incomplete;
                    UpdateBatchSettingsEvent();
                    lookupFolder.Dispose();
                    lookupFolder = null;
                    return false;
                }
            }
            #endregion

            // In the Folder module the passed object is itself the target and keeps the caller's
            // type; other modules look the target up inside lookupFolder.
            if (_currentModule == MigrationSettings.Constants.ModuleEnum.Folder)
            {
                updatedObj = objectPassed;
            }
            else
            {
                // Reset so that GetItem alone decides the type; a None left behind means nothing
                // matched.
                objType = RemoteObjectType.None;
                // The name to look up comes from the parameter column and the sub-category
                // instruction, and GetItem searches lookupFolder with the default view scope.
                string parameter = EvaluateParameterColumnValue(_strParameterColumnName, _batchFileSCI);
                updatedObj = lookupFolder.GetItem(parameter, ref objType, SPViewScope.Default);
            }

            // Falls back to the lookup folder's own item when nothing was found, and always tries
            // it for CreateNew even after a match. If that folder does not exist, objType stays
            // None and UpdateProgress records a not-found row.
            if (objType == RemoteObjectType.None || _selectedAction == ItemActionOptions.CreateNew)
                ResolveFolderItem(lookupFolder, ref updatedObj, ref objType);
            // Does the actual work for the row; it catches and logs its own errors, so the result
            // checks below always run.
            UpdateProgress(objType, updatedObj);

            // The checks are ordered: a stop from _canContinue outranks cancellation, which
            // outranks the evaluation limit, and only when none applies is the result Complete.
            // Single item failures do not change this; ReleaseResources later downgrades Complete
            // when _failureCount is positive.
            if (!_canContinue)
            {
                updateResult = UpdateResult.CouldntContinue;
            }
            else if (cancellationOccurred)
            {
                updateResult = UpdateResult.InCompleteByCancellation;
            }
            else if (!EvalRestrictor.CanAllowFileImport)
            {
                updateResult = UpdateResult.InCompleteByEvalLimit;
            }
            else
            {
                updateResult = UpdateResult.Complete;
            }

            return true;
        }

        /// <summary>
        /// Routes the target by type: folders and lists to UpdateFolder, files to UpdateFile, and a
        /// None type to a not-found status. Other type values do nothing. Any exception is logged
        /// and not rethrown.
        /// </summary>
        private void UpdateProgress(RemoteObjectType uType, object updatedObj)
        {
            RemoteItem lookupFile = null;

            try
            {
                if (uType == RemoteObjectType.Folder || uType == RemoteObjectType.List)
                {
                    // For a list the passed object is not cast; the list's root folder is fetched
                    // afresh and processed, both its own status step and its contents.
                    RemoteFolder updatedFolder = uType == RemoteObjectType.List ? _destinationList.GetRootFolder() : updatedObj as RemoteFolder;

                    // Both flags true: the folder's own step runs, and its top-level items may be
                    // processed depending on the task's folder options.
                    UpdateFolder(_selectedAction, updatedFolder, true, true);
                    if (updatedFolder != null)
                    {
                        // The folder, which for a Folder type is the very object passed in, is
                        // disposed once processing ends, so callers must not use it afterwards.
                        updatedFolder.Dispose();
                        updatedFolder = null;
                    }
                }
                else if (uType == RemoteObjectType.File)
                {
                    lookupFile = updatedObj as RemoteItem;
                    // The folder path recorded by GetParentObject for sub-category instructions
                    // goes to UpdateFile, which hands it to IsValidUpdation.
                    UpdateFile(_selectedAction, lookupFile, _folderPathForSCI);

                    if (lookupFile != null)
                    {
                        // The item passed in is disposed after use, as with folders above.
                        lookupFile.Dispose();
                        lookupFile = null;
                    }
                }
                else if (uType == RemoteObjectType.None)
                {
                    // Status -702 marks a row whose file, folder or list was not found; it is
                    // reported and the progress refreshed, but no counter changes.
                    resultStatus = -702;
                    lookupErrorMessage = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.RequiredFileFolderList;
                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.NotFound;
                    UpdateBatchSettingsEvent();
                    UpdateProgressBar();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog,
                MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorInUpdationProgress, ex.Message);
            }
        }

        /// <summary>
        /// Makes sure each folder on the path from the list root down to lookupFolder exists,
        /// creating missing ones one level at a time. Example: list URL "/sites/a/Docs" and folder
        /// "/sites/a/Docs/X/Y" leave "/X/Y", split into "", "X" and "Y"; the empty part is skipped,
        /// then root plus X and root plus X plus Y are checked and created if absent. It stops at
        /// the first failed creation, returns false on any failure, and leaves lookupFolder
        /// pointing at the last folder fetched.
        /// </summary>
        private bool CreateNestedFolders(ref RemoteFolder lookupFolder)
        {
            bool ret = true;

            string strFolderPath = string.Empty;
            string nestedPaths = string.Empty;
            // destFolder is the root folder's relative URL, where the walk starts; parentFolder is
            // the list's server-relative URL, which is stripped from the target path.
            string destFolder = _destinationList.GetRootFolder().RelativeUrl;
            string parentFolder = _destinationList.GetServerRelativeUrl();
            string[] nestedParents = null;

            try
            {
                // The status fields are cleared first, so created-folder reports carry only this
                // walk's results.
                lookupProcessingStartTime = DateTime.Now;
                resultStatus = 0;
                lookupErrorMessage = string.Empty;
                lookupExceptionMessage = string.Empty;
                lookupIncompleteStatus = string.Empty;

                strFolderPath = lookupFolder.GetServerRelativeUrl();
                // Backslashes become the web separator before the list URL is stripped, so both
                // notations split the same way.
                strFolderPath = strFolderPath.Replace(MigrationSettings.XmlAttributeParameter.BackWardSlash, MigrationSettings.XmlAttributeParameter.WebRelativeUrl);
                // Regex.Escape makes the list URL match literally, and the match ignores case,
                // leaving the part of the path below the list.
                nestedPaths = Regex.Replace(strFolderPath, Regex.Escape(parentFolder), "", RegexOptions.IgnoreCase);
                nestedParents = nestedPaths.Trim().Split(new char[] { '/' });
                strFolderPath = destFolder;

                #region Creating required folder
                // The ret test ends the loop after the first failure, so deeper folders are not
                // attempted once a parent could not be created.
                for (int i = 0; ret && i < nestedParents.Length; i++)
                {
                    string currentFolderName = nestedParents[i].Trim();

                    // Empty parts come from the leading slash or doubled separators and are
                    // skipped.
                    if (!string.IsNullOrEmpty(currentFolderName))
                    {
                        lookupFolderCurrentPath = currentFolderName;
                        // Set before the current name is appended, so progress shows the parent
                        // under which the folder is being created.
                        recentLookupSourcePath = string.Concat(lookupFolder.GetParentWeb().GetRelativeUrl(), strFolderPath);
                        _recentProcessedFolderPath = string.Concat(lookupFolder.GetParentWeb().GetRelativeUrl(), strFolderPath);

                        #region Checks whether the folder exists.if not, contine with the creation and checks the processing status.
                        // The path grows by one segment per pass, and the folder object is fetched
                        // fresh for each level.
                        strFolderPath = string.Concat(strFolderPath, MigrationSettings.XmlAttributeParameter.WebRelativeUrl, currentFolderName);
                        lookupFolder = _destinationList.GetFolder(strFolderPath);
                        // Folders that already exist are passed over without changing status or
                        // counters.
                        if (!lookupFolder.ExistsInDestination())
                        {
                            lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.CreatingFolder;
                            UpdateProgressBar();

                            try
                            {
                                // An exception here is swallowed, and ret is set to false.
                                ret = lookupFolder.CreateInDestination(MigrationSettings.XmlAttributeParameter.dirParam);
                                // Only reached when CreateInDestination did not throw; the status
                                // reset applies to the newly created folder object.
                                lookupFolder.ResetStatus();
                            }
                            catch (Exception)
                            {
                                ret = false;
                            }

                            if (ret)
                            {
                                // Status 5 with the created-dummy text marks an automatically
                                // created folder; it counts both as a success and as a created
                                // folder.
                                resultStatus = 5;
                                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.CreatedDummy;
                                lookupSuccessCount++; lookupFoldersCreatedCount++;
                                // Clears the cached path, so the next row's GetParentObject looks
                                // up its parent afresh.
                                _recentCalculatedFolderPath = string.Empty;

                                // Each created folder is reported as its own event before the next
                                // level is checked.
                                UpdateBatchSettingsEvent();
                                UpdateProgressBar();
                            }
                        }
                        #endregion
                    }

                }
                #endregion
            }
            catch (Exception ex)
            {
                // Errors outside the creation call, such as reading URLs, end the walk with false
                // and are logged with the path reached so far.
                ret = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorCreatingRequiredFolderInBatch, new object[] { ex.Message, strFolderPath });
            }

            return ret;
        }

        /// <summary>
        /// Handles a folder or the list root: it may update or delete the folder itself, reports
        /// that outcome, and then processes subfolders or items according to the action and the
        /// task's folder options. Nothing happens unless _bDocProcessing and processFolder are both
        /// true. The contents step runs even when the folder's own step failed or the folder was
        /// missing. Exceptions are logged and swallowed; one thrown before the report means no
        /// status event for the folder.
        /// </summary>
        private void UpdateFolder(ItemActionOptions iAO, RemoteFolder lookupFolder, bool processTopLevelItems, bool processFolder)
        {

            bool ret = true;
            string exceptionMessage = string.Empty;
            string strMessage = string.Empty;

            try
            {
                if (_bDocProcessing)
                {
                    if (processFolder)
                    {
                        // The per-row status fields are reset and shown before any remote work.
                        lookupProcessingStartTime = DateTime.Now;
                        lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.ReadingFolderDetails;
                        recentLookupSourcePath = lookupFolder.GetServerRelativeUrl();
                        resultStatus = 0;
                        lookupErrorMessage = string.Empty;
                        lookupExceptionMessage = string.Empty;
                        lookupIncompleteStatus = string.Empty;
                        UpdateProgressBar();

                        // The ordinal, case-sensitive comparison sends the list's root folder to
                        // the else branch below with status -5, so the list itself gets no
                        // metadata update or deletion, while its contents are still processed
                        // further down.
                        if (!string.Equals(_destinationList.GetServerRelativeUrl(), lookupFolder.GetServerRelativeUrl()))
                        {
                            // If CreateDefaultFoldersIfNotExisting returns false, no branch sets a
                            // status, and the row is reported with the reset values.
                            if (CreateDefaultFoldersIfNotExisting(lookupFolder))
                            {
                                if (lookupFolder.ExistsInDestination())
                                {
                                    // Actions with no case here, such as CreateNew or
                                    // OverwriteItem, leave the folder's own status at the reset
                                    // values.
                                    switch (iAO)
                                    {
                                        case ItemActionOptions.Update:
                                        case ItemActionOptions.UpdateOrCreate:
                                        case ItemActionOptions.UpdateAll:
                                            lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.UpdatingFolder;
                                            UpdateProgressBar();

                                            try
                                            {
                                                // SetMetadata reports problems through
                                                // exceptionMessage as well as its result; the
                                                // pending value goes to SetVercity and is cleared
                                                // only when SetMetadata succeeded.
                                                ret = lookupFolder.SetMetadata(ref exceptionMessage);
                                                if (ret)
                                                {
                                                    SetVercity(lookupFolder, _pendingMetadataValue);
                                                    _pendingMetadataValue = string.Empty;
                                                }
                                                // Attachments are processed whether or not
                                                // SetMetadata succeeded, as long as nothing threw.
                                                UpdateFolderAttachments(lookupFolder);

                                            }
                                            catch (Exception ex)
                                            {
                                                ret = false;
                                                exceptionMessage = ex.Message;
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorUpdatingFolderMetadata, new object[] { strMessage, exceptionMessage });
                                            }
                                            if (ret)
                                            {
                                                // Success gives status 1 and one success count;
                                                // failure gives -800 and appends the exception
                                                // message to any earlier error text.
                                                resultStatus = 1;
                                                lookupSuccessCount++;
                                                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatedMetadata;
                                                // When an earlier step left an error message, the
                                                // success text gets the referring label so the
                                                // report points at it.
                                                if (resultStatus > 0 && lookupErrorMessage.Trim() != string.Empty)
                                                    lookupIncompleteStatus += MigrationSettings.LocalizedResStrings.Current.LogMessages.LabelReferingText;
                                            }
                                            else
                                            {
                                                resultStatus = -800;
                                                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.FailureReadMetadata;
                                                if (!string.IsNullOrEmpty(exceptionMessage))
                                                    lookupErrorMessage = AppendMessage(exceptionMessage, lookupErrorMessage);
                                            }

                                            break;
                                        case ItemActionOptions.Delete:
                                        case ItemActionOptions.DeleteAll:
                                            lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeletingFolder;
                                            UpdateProgressBar();

                                            try
                                            {
                                                // The folder itself is deleted only in the Document
                                                // module or when no folder delete option is chosen;
                                                // otherwise the switch leaves it, and the option
                                                // block below deals with its contents.
                                                if (_currentModule == MigrationSettings.Constants.ModuleEnum.Document || _folderDeleteOption == FolderDeleteOption.None)
                                                {
                                                    // Success counts one success and one deleted folder
                                                    // and clears the messages; a false result counts a
                                                    // folder failure with status -800.
                                                    ret = lookupFolder.Delete();
                                                    if (ret)
                                                    {
                                                        lookupSuccessCount++;
                                                        lookupFoldersDeletedCount++;
                                                        lookupErrorMessage = string.Empty;
                                                        lookupExceptionMessage = string.Empty;
                                                        lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeletedFolder;
                                                    }
                                                    else
                                                    {
                                                        lookupFolderFailureCount++;
                                                        resultStatus = -800;
                                                        lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeleteFolderFailed;
                                                        lookupErrorMessage = exceptionMessage;
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                exceptionMessage = ex.Message;
                                                lookupFolderFailureCount++;
                                                resultStatus = -800;
                                                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeleteFolderFailed;
                                                lookupErrorMessage = exceptionMessage;
                                            }
                                            break;
                                        case ItemActionOptions.None:
                                            // No action: status -7, a not-processed text naming
                                            // the selected action, and one folder failure.
                                            resultStatus = -7;
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.FolderNotProcessed;
                                            lookupErrorMessage = string.Concat(MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNameText, _selAction, MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNotSupportedForFolder);
                                            lookupFolderFailureCount++;
                                            break;
                                    }
                                }
                                else
                                {
                                    // Missing folder: the message depends on the action, and every
                                    // action ends with status -7 and one folder failure; actions
                                    // other than delete, update or none get no message.
                                    if (iAO == ItemActionOptions.DeleteAll || iAO == ItemActionOptions.Delete)
                                    {
                                        lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeleteFolderFailed;
                                        lookupErrorMessage = MigrationSettings.LocalizedResStrings.Current.LogMessages.FolderDoesNotExistText;
                                    }
                                    else if (iAO == ItemActionOptions.UpdateAll || iAO == ItemActionOptions.Update || iAO == ItemActionOptions.UpdateOrCreate)
                                    {
                                        lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Failed;
                                        lookupErrorMessage = MigrationSettings.LocalizedResStrings.Current.LogMessages.FolderDoesNotExistText;
                                    }
                                    else if (iAO == ItemActionOptions.None)
                                    {
                                        lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.FolderNotProcessed;
                                        lookupErrorMessage = string.Concat(MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNameText, _selAction, MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNotSupported);
                                    }
                                    resultStatus = -7;
                                    lookupFolderFailureCount++;
                                }
                            }
                        }
                        else
                        {
                            // List root: status -5, the restricted-by-settings text and one folder
                            // failure.
                            resultStatus = -5;
                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.RestrictedByFolderSettings;
                            lookupFolderFailureCount++;
                        }

                        // The folder's own outcome is reported once, before its contents are
                        // processed.
                        UpdateBatchSettingsEvent();
                        UpdateProgressBar();

                        #region Processing the folder based on the radio button options.
                        // Delete actions reach the contents only with one of the three
                        // item-removing folder delete options; other options do nothing more here.
                        if (iAO == ItemActionOptions.DeleteAll || iAO == ItemActionOptions.Delete)
                        {
                            if (_folderDeleteOption != FolderDeleteOption.None)
                            {
                                if (_folderDeleteOption == FolderDeleteOption.DeleteFolderItems
                                     || _folderDeleteOption == FolderDeleteOption.DeleteItemButKeepFoldersIntact
                                     || _folderDeleteOption == FolderDeleteOption.DeleteTopLevelItemsOnly)
                                {
                                    ProcessFolderItems(lookupFolder, string.Empty, true);
                                }
                            }
                        }
                        else if (iAO == ItemActionOptions.UpdateAll || iAO == ItemActionOptions.Update || iAO == ItemActionOptions.UpdateOrCreate)
                        {

                            // Update actions: with both top-level options set, only this folder's
                            // items are processed. Otherwise subfolders come first, with
                            // ProcessAllFolders passed to ProcessSubFolders, and then this
                            // folder's items.
                            if (_taskSettings.FolderOptions.ProcessTopLevelFolderOnly && _taskSettings.FolderOptions.ProcessTopLevelOnly)
                                ProcessFolderItems(lookupFolder, string.Empty, true);
                            else
                            {

                                if (_taskSettings.FolderOptions.ProcessAllFolders)
                                    ProcessSubFolders(lookupFolder, true);
                                else
                                    ProcessSubFolders(lookupFolder, false);

                                // Items are processed at most once, either as allowed top-level
                                // items or under the ProcessFolderItems option.
                                if (processTopLevelItems && _taskSettings.FolderOptions.ProcessTopLevelOnly)
                                    ProcessFolderItems(lookupFolder, string.Empty, true);
                                else if (_taskSettings.FolderOptions.ProcessFolderItems)
                                    ProcessFolderItems(lookupFolder, string.Empty, true);
                            }
                        }
                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged to the client batch error log; status fields may be left
                // partly filled.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorProcessingFolder, ex.Message);
            }

        }

        /// <summary>
        /// Applies the action to one file or list item: delete its attachments, delete it,
        /// overwrite, update or create it, recording status, counters and messages and publishing
        /// one report at the end. It runs only when _bDocProcessing is set, and rows that fail
        /// IsValidUpdation get only the earlier progress refresh, no report. Exceptions that escape
        /// the inner handlers are logged without a report.
        /// </summary>
        private void UpdateFile(ItemActionOptions iAO, RemoteItem lookupFile, string folderPath)
        {

            bool ret = true;
            string exceptionMessage = string.Empty;

            try
            {
                if (_bDocProcessing)
                {
                    // The reset fields below start each item from a clean status before any remote
                    // call.
                    lookupProcessingStartTime = DateTime.Now;
                    lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.ReadingDetails;
                    recentLookupSourcePath = lookupFile.GetServerRelativeUrl();
                    resultStatus = 0;
                    lookupErrorMessage = string.Empty;
                    lookupExceptionMessage = string.Empty;
                    lookupIncompleteStatus = string.Empty;
                    UpdateProgressBar();

                    if (IsValidUpdation(lookupFile, folderPath))
                    {
                        if (lookupFile.ExistsInDestination())
                        {
                            #region Attachment Processing
                            // DeleteAttachments on an existing item deletes either the named
                            // attachments or all of them. A non-empty string returned by a delete
                            // is an error and goes into sb; per-name exceptions are only logged,
                            // so they do not change the status. Any collected text gives status
                            // -50, otherwise 4. No counter changes in this branch.
                            if (iAO == ItemActionOptions.DeleteAttachments)
                            {
                                lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeletingAllAttachments;
                                UpdateProgressBar();

                                StringBuilder sb = new StringBuilder();
                                ReadOnlyCollection<string> attachments = null;
                                try
                                {
                                    // The list is semicolon-separated: "a.txt; b.pdf;" yields
                                    // "a.txt", " b.pdf" and an empty part, which is skipped, and
                                    // names are trimmed before deletion.
                                    if (!string.IsNullOrEmpty(_tidyUpListedAttachments))
                                    {
                                        foreach (string tidyupAttchName in _tidyUpListedAttachments.Split(new char[] { ';' }))
                                        {
                                            try
                                            {
                                                if (!string.IsNullOrEmpty(tidyupAttchName))
                                                {
                                                    // Inside the migration planner the helper performs
                                                    // the delete; otherwise the item's attachment
                                                    // collection does.
                                                    if (_fromMigrationPlanner)
                                                    {
                                                        exceptionMessage = _migrationHelper.DeleteAttachment(lookupFile, tidyupAttchName.Trim());
                                                        if (!string.IsNullOrEmpty(exceptionMessage))
                                                            sb.AppendLine(MigrationSettings.XmlAttributeParameter.strTemp + tidyupAttchName + MigrationSettings.XmlAttributeParameter.strTemp1 + exceptionMessage + MigrationSettings.XmlAttributeParameter.strTemp2);
                                                    }
                                                    else
                                                    {
                                                        exceptionMessage = lookupFile.GetAttachmentCollection().Delete(tidyupAttchName.Trim());

                                                        if (!string.IsNullOrEmpty(exceptionMessage))
                                                            sb.AppendLine(MigrationSettings.XmlAttributeParameter.strTemp + tidyupAttchName + MigrationSettings.XmlAttributeParameter.strTemp1 + exceptionMessage + MigrationSettings.XmlAttributeParameter.strTemp2);
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                // Per-name failures are logged together with the
                                                // full attachment list.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorInDeletingAttachments, new object[] { MigrationSettings.LocalizedResStrings.Current.LogMessages.AttachmentToDelete, ex.Message, _tidyUpListedAttachments });
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Without a list, the names are read once, and each is
                                        // then deleted through a freshly fetched collection.
                                        attachments = lookupFile.GetAttachmentCollection().GetAttachments();
                                        foreach (string attachmentName in attachments)
                                        {
                                            try
                                            {
                                                if (!string.IsNullOrEmpty(attachmentName))
                                                {
                                                    exceptionMessage = lookupFile.GetAttachmentCollection().Delete(attachmentName.Trim());

                                                    if (!string.IsNullOrEmpty(exceptionMessage))
                                                        sb.AppendLine(MigrationSettings.XmlAttributeParameter.strTemp + attachmentName + MigrationSettings.XmlAttributeParameter.strTemp1 + exceptionMessage + MigrationSettings.XmlAttributeParameter.strTemp2);
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorInDeletingAttachments, new object[] { MigrationSettings.LocalizedResStrings.Current.LogMessages.EntireAttachmentsToDelete, ex.Message });
                                            }

                                        }
                                    }

                                }
                                catch (Exception ex)
                                {
                                    // A failure reading the collection also counts as an
                                    // attachment error through sb.
                                    sb.AppendLine(ex.Message + MigrationSettings.XmlAttributeParameter.strDeletingAttachments);
                                }
                                if (sb.Length > 0)
                                {
                                    resultStatus = -50;
                                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeleteAttachmentsFailed;
                                    lookupErrorMessage = AppendMessage(lookupErrorMessage, string.Concat(MigrationSettings.LocalizedResStrings.Current.LogMessages.LabelReferingTextDueToOperation, sb.ToString()));
                                }
                                else
                                {
                                    resultStatus = 4;
                                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeletedAttachments;
                                }
                            }
                            #endregion
                            else if (iAO == ItemActionOptions.Delete || iAO == ItemActionOptions.DeleteAll)
                            {
                                lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Deleting;
                                UpdateProgressBar();

                                try
                                {
                                    // An exception counts as a false result, and its message
                                    // becomes the error text.
                                    ret = lookupFile.Delete();
                                }
                                catch (Exception ex)
                                {
                                    exceptionMessage = ex.Message;
                                    ret = false;
                                }

                                if (!ret)
                                {
                                    lookupFailureCount++;
                                    resultStatus = -800;
                                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.DeleteFailed;
                                    lookupErrorMessage = exceptionMessage;
                                }
                                else
                                {
                                    lookupDeletedCount++;
                                    _totalProcessedCount++;
                                    lookupErrorMessage = string.Empty;
                                    lookupExceptionMessage = string.Empty;
                                    resultStatus = 3;
                                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Deleted;
                                }

                            }
                            #region Update Overwrite
                            else if (iAO == ItemActionOptions.OverwriteItem || iAO == ItemActionOptions.OverwriteVersion || iAO == ItemActionOptions.Update || iAO == ItemActionOptions.UpdateAll || iAO == ItemActionOptions.UpdateOrCreate)
                            {
                                lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Updating;
                                UpdateProgressBar();


                                // OverwriteItem first deletes the existing item, and only if that
                                // worked is it written again through UpdateMetadata.
                                // OverwriteVersion and the update actions skip the delete.
                                if (iAO == ItemActionOptions.OverwriteItem)
                                {
                                    try
                                    {
                                        ret = lookupFile.Delete();
                                    }
                                    catch (Exception ex)
                                    {
                                        exceptionMessage = ex.Message;
                                        ret = false;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.LogDeletingItem, ex.Message);
                                    }

                                }
                                if (ret)
                                {
                                    try
                                    {
                                        // UpdateMetadata reports its own problems through
                                        // exceptionMessage as well as its result; an exception
                                        // counts as a failure.
                                        ret = UpdateMetadata(lookupFile, ref exceptionMessage);
                                    }
                                    catch (Exception ex)
                                    {
                                        ret = false;
                                        exceptionMessage = ex.Message;
                                    }
                                    if (!ret)
                                    {
                                        resultStatus = -800;
                                        // The failure text depends on the action: UpdateOrCreate
                                        // gets create-failed, Update and UpdateAll update-failed,
                                        // the overwrite actions overwrite-failed; all get -800 and
                                        // one failure.
                                        if (iAO == ItemActionOptions.CreateNew || iAO == ItemActionOptions.UpdateOrCreate)
                                        {
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.CreateFailed;
                                        }
                                        else if (iAO == ItemActionOptions.Update || iAO == ItemActionOptions.UpdateAll)
                                        {
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.UpdateFailed;
                                        }
                                        else if (iAO == ItemActionOptions.OverwriteItem || iAO == ItemActionOptions.OverwriteVersion)
                                        {
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.OverwriteFailed;
                                        }
                                        if (exceptionMessage != string.Empty)
                                        {
                                            lookupErrorMessage = AppendMessage(lookupErrorMessage, exceptionMessage);
                                        }
                                        lookupFailureCount++;
                                    }
                                    else
                                    {
                                        // On an existing item UpdateOrCreate reports Created with
                                        // status 1; Update and UpdateAll report Updated with
                                        // status 2 and are counted in lookupCreatedCount; the
                                        // overwrite actions give status 3 and one overwritten
                                        // count.
                                        if (iAO == ItemActionOptions.CreateNew || iAO == ItemActionOptions.UpdateOrCreate)
                                        {
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Created;
                                            resultStatus = 1;
                                            lookupCreatedCount++;
                                        }
                                        else if (iAO == ItemActionOptions.Update || iAO == ItemActionOptions.UpdateAll)
                                        {
                                            lookupCreatedCount++;
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Updated;
                                            resultStatus = 2;
                                        }
                                        else if (iAO == ItemActionOptions.OverwriteItem || iAO == ItemActionOptions.OverwriteVersion)
                                        {
                                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Overwritten;
                                            lookupOverwrittenCount++;
                                            resultStatus = 3;
                                        }

                                        // Attachments follow a successful write only in the
                                        // Document module with the attachment option on; if the
                                        // list has attachments disabled, a note is appended to the
                                        // message instead.
                                        if (_taskSettings.Metadata.AttachmentOption && _currentModule == MigrationSettings.Constants.ModuleEnum.Document)
                                        {
                                            if (_destinationList != null && _destinationList.EnableAttachments())
                                            {
                                                UpdateAttachments(lookupFile);
                                            }
                                            else
                                            {
                                                lookupErrorMessage = AppendMessage(lookupErrorMessage, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.AttachmentOptionNotSelectedText);
                                            }
                                        }
                                        // Appends the referring label when an earlier step, such
                                        // as the attachment check, left a message.
                                        if (resultStatus > 0 && lookupErrorMessage.Trim() != string.Empty)
                                            lookupIncompleteStatus += MigrationSettings.LocalizedResStrings.Current.LogMessages.LabelReferingText;
                                        // After success the item's status is reset and its source
                                        // item id is kept as the most recently processed file.
                                        lookupFile.ResetStatus();
                                        recentlyProcessedFileID = lookupFile.CorrespondingSrcItemId().ToString();
                                        _totalProcessedCount++;
                                    }
                                }
                                else
                                {
                                    // The pre-delete of an overwrite failed: status -200 with the
                                    // overwrite-failed text and the exception message, and no
                                    // counter changes here.
                                    resultStatus = -200;
                                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.OverwriteFailed;
                                    lookupErrorMessage = exceptionMessage;
                                }
                            }
                            #endregion
                            else
                            {
                                // Any other action on an existing item, CreateNew included, is not
                                // processed: status -7 and one failure.
                                lookupFailureCount++;
                                resultStatus = -7;
                                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.ItemNotProcessed;
                                lookupErrorMessage = string.Concat(MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNameText, _selAction, MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNotSupported);
                            }
                        }

                        else if (iAO == ItemActionOptions.DeleteAttachments || iAO == ItemActionOptions.Delete || iAO == ItemActionOptions.DeleteAll)
                        {
                            // The item is missing and the action needs an existing one: status -10
                            // and one failure.
                            lookupFailureCount++;
                            resultStatus = -10;
                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.ItemNotProcessed;
                            lookupErrorMessage = MigrationSettings.LocalizedResStrings.Current.LogMessages.DoesNotExistDestinationText;
                        }

                        else if (iAO == ItemActionOptions.OverwriteItem || iAO == ItemActionOptions.OverwriteVersion || iAO == ItemActionOptions.Update || iAO == ItemActionOptions.UpdateAll || iAO == ItemActionOptions.CreateNew || iAO == ItemActionOptions.UpdateOrCreate)
                        {
                            // Missing item with a write action: UpdateMetadata creates it.
                            // Attachments are handled right after, even if UpdateMetadata returned
                            // false, as long as it did not throw.
                            try
                            {
                                lookupCurrentActivity = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Creating;
                                UpdateProgressBar();

                                ret = UpdateMetadata(lookupFile, ref exceptionMessage);

                                if (_taskSettings.Metadata.AttachmentOption && _currentModule == MigrationSettings.Constants.ModuleEnum.Document)
                                {
                                    if (_destinationList != null && _destinationList.EnableAttachments())
                                    {
                                        UpdateAttachments(lookupFile);
                                    }
                                    else
                                    {
                                        lookupErrorMessage = AppendMessage(lookupErrorMessage, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.AttachmentOptionNotSelectedText);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ret = false;
                                exceptionMessage = ex.Message;
                            }
                            if (!ret)
                            {
                                resultStatus = -800;
                                // Only CreateNew and UpdateOrCreate set the create-failed text;
                                // for other actions the status text stays empty beside -800.
                                if (iAO == ItemActionOptions.CreateNew || iAO == ItemActionOptions.UpdateOrCreate)
                                {
                                    lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.CreateFailed;
                                }
                                if (exceptionMessage != string.Empty)
                                {
                                    lookupErrorMessage = AppendMessage(lookupErrorMessage, exceptionMessage);
                                }
                                lookupFailureCount++;
                            }
                            else
                            {
                                // Every successful create here is reported as Created with status
                                // 1, even when the action was Update or an overwrite.
                                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.Created;
                                resultStatus = 1;
                                lookupCreatedCount++;
                                _totalProcessedCount++;

                                if (resultStatus > 0 && lookupErrorMessage.Trim() != string.Empty)
                                    lookupIncompleteStatus += MigrationSettings.LocalizedResStrings.Current.LogMessages.LabelReferingText;
                                lookupFile.ResetStatus();
                                recentlyProcessedFileID = lookupFile.CorrespondingSrcItemId().ToString();
                            }
                        }
                        else if (iAO == ItemActionOptions.None)
                        {
                            lookupFailureCount++;
                            resultStatus = -7;
                            lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.ItemNotProcessed;
                            lookupErrorMessage = string.Concat(MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNameText, _selAction, MigrationSettings.LocalizedResStrings.Current.LogMessages.ActionNotSupported);
                        }

                        // One report for each item that passed IsValidUpdation.
                        UpdateBatchSettingsEvent();
                        UpdateProgressBar();
                    }

                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, ex.Message);
            }

        }

        #endregion Helper Functions

        # region TaskRunner Members

        /// <summary>
        /// Ends a run: while the destination list is still open, its external settings are removed,
        /// results saved and the config file updated, and only then is the list disposed. The url
        /// provider is disposed after SaveResults has used it. Finally a Complete result becomes
        /// Incomplete when any failure was counted.
        /// </summary>
        internal override void ReleaseResources()
        {

            // All of the cleanup and saving is skipped when no list was opened.
            if (_destinationList != null)
            {
                DestroyExternalSettings(_destinationList);
                SaveResults(urlCollectionProvider, credential);
                UpdateConfigFile();
                _destinationList.Dispose();
                _destinationList = null;
            }

            if (urlCollectionProvider != null)
            {
                urlCollectionProvider.Dispose();
                urlCollectionProvider = null;
            }
            try
            {
                // The lookup connection is closed only in the Document module when the batch file
                // doubles as the lookup file; errors are logged, not thrown.
                if (_currentModule == MigrationSettings.Constants.ModuleEnum.Document && _taskSettings.IsBatchFileUsedAsLookupFile)
                {
                    _taskSettings.Lookup.CloseConnection();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorDisposingMethod, ex.Message);
            }

            if (updateResult == UpdateResult.Complete && _failureCount > 0)
                updateResult = UpdateResult.Incomplete;
        }

        /// <summary>
        /// Runs a whole task: prepares the backup folder, loads settings, backs up the task, result
        /// and mapping-template files, runs UpdateMethod and maps updateResult to the returned
        /// value. Any exception is logged and the result stays CouldntContinue.
        /// </summary>
        public RunTaskResult RunTask(string taskName, bool isScheduledRun)
        {
            RunTaskResult result = RunTaskResult.CouldntContinue;
            try
            {
                TaskRunnerEventSource.FilePoll(MigrationSettings.LocalizedResStrings.Current.LogMessages.RunningTask, string.Empty, string.Empty, 0, 0, string.Empty, string.Empty, string.Empty, string.Empty);

                // The backup folder must exist before the File.Copy calls below write into it.
                if (!Directory.Exists(_backupAppDataFolder))
                {
                    Directory.CreateDirectory(_backupAppDataFolder);
                }

                // Settings are loaded for the _taskName field and the current module.
                _taskSettings = Pelvera.DocKIT.AllList.Updating.Model.TaskSettings.GetSettings(_taskName, _currentModule);

                // Stored credentials are read only for scheduled runs whose settings save them;
                // otherwise the credential fields keep their current values.
                if (isScheduledRun && _taskSettings.DestinationSite.SaveCredential)
                {
                    credential = WebCredentialProvider.GetCredentialFromConfiguration(_taskSettings.DestinationSite.UserContextName);
                    cred = credential;
                }
                // Runs after settings and credentials are in place and before the backups.
                IntializeResultAndFilter();
                File.Copy(_taskSettings.GetTaskSettingsPath(), string.Concat(_backupAppDataFolder, MigrationSettings.Constants.FileNames.Task));

                // The result file is backed up only when one exists.
                if (File.Exists(_taskSettings.GetResultSettingsPath()))
                {
                    File.Copy(_taskSettings.GetResultSettingsPath(), string.Concat(_backupAppDataFolder, MigrationSettings.Constants.FileNames.Result));
                }

                // With a template mapping, the files directly inside the template folder are
                // copied into a backup folder of the same name, overwriting older copies;
                // subfolders are not copied.
                if (_taskSettings.Lookup.MappingOption == MappingOptions.UseTemplate && !string.IsNullOrEmpty(_taskSettings.Lookup.TemplateName))
                {
                    string templatePath = Path.Combine(string.Concat(AppInfo.GetAppDataFolderPathOfCurrentUser(), MigrationSettings.Constants.FileNames.AppDataLinkMappingFolder), _taskSettings.Lookup.TemplateName);
                    if (Directory.Exists(templatePath))
                    {
                        string backupTemplatePath = Path.Combine(_backupAppDataFolder, _taskSettings.Lookup.TemplateName);
                        Directory.CreateDirectory(Path.Combine(_backupAppDataFolder, _taskSettings.Lookup.TemplateName));
                        FileInfo info = null;
                        foreach (string fileName in Directory.GetFiles(templatePath))
                        {
                            info = new FileInfo(fileName);
                            // The target joins the backup folder and the file name with the
                            // BackWardSlash constant.
                            File.Copy(info.FullName, backupTemplatePath + MigrationSettings.XmlAttributeParameter.BackWardSlash + info.Name, true);
                            info = null;
                        }
                    }
                }

                // UpdateMethod performs the batch and sets updateResult, which is logged before
                // mapping.
                UpdateMethod();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.LogRunTask, updateResult.ToString());

                // Complete becomes Success; CouldntContinue and Incomplete become CouldntContinue;
                // the eval limit and cancellation map to their own results; any other value keeps
                // the initial CouldntContinue.
                if (updateResult == UpdateResult.Complete)
                {
                    result = RunTaskResult.Success;
                }
                else if (updateResult == UpdateResult.CouldntContinue || updateResult == UpdateResult.Incomplete)
                {
                    result = RunTaskResult.CouldntContinue;
                }
                else if (updateResult == UpdateResult.InCompleteByEvalLimit)
                {
                    result = RunTaskResult.EvalLimitReached;
                }
                else if (updateResult == UpdateResult.InCompleteByCancellation)
                {
                    result = RunTaskResult.UserCancelled;
                }

                // The progress bar is set to full only when no exception occurred.
                prBarValue = 100;
                UpdateProgressBar();

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.LogRunTask, new object[] { _taskName, ex.Message });
            }
            // The final result is logged on both the normal and the exception path.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.BatchUpdatingLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.LogRunTask, result.ToString());
            return result;
        }

        /// <summary>
        /// Accepts every task unconditionally.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(TaskBase taskBase)
        {
            return RunTaskResult.Success;
        }

        /// <summary>
        /// Requests cancellation by setting isUserCancelled, calling IsCancellationRequested(false)
        /// on cancellationToken, and cancelling pending UploadFile requests on _siteUpdater when
        /// one exists. Errors are logged. It returns false in every case.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                isUserCancelled = true;
                cancellationToken.IsCancellationRequested(false);

                if (_siteUpdater != null)
                {
                    _siteUpdater.CancelOperation(RequestType.UploadFile);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.LogMessages.ErrorCancellingTask, ex.Message);
            }
            return false;
        }

        #endregion
    }
}

/*
 * Imports files into a destination document list and updates the metadata of files and folders
 * that already exist there. FileProcess handles one source item: it picks a free target name when
 * needed, prepares the item with PrepareProcess, runs FileImportProcess, and then either passes
 * the result to FileUpdateProcess or records the outcome itself. UpdateProcess handles a
 * metadata-only update: it finds the existing file, or else the folder, at the destination,
 * gathers values with RetrieveMetadataValues, and hands them to UpdateRemoteObject.
 * UpdateRemoteObject prepares the item and calls Update, which checks the file out, writes the
 * metadata and checks it back in. All four methods share the runner's counters, the _exportResult
 * field and the _isTaskValidationRun flag; a validation run tracks and counts items without
 * changing the destination.
 */
using System;
using System.Data;
using System.Security.Cryptography;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.IO;
using System.Web.Services;
using System.Web.Services.Protocols;

using Pelvera.Windows.Forms.FolderSelectionDialog;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Scheduling;
using Pelvera.Windows.Application.Usage;

using Pelvera.SharePoint.Remoting;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.DMS.DocumentSets;
using Pelvera.DMS.Diagnostics;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.Dockit.Importing.Properties;
using Pelvera.Dockit.Importing.ProcessManagement.v10CustomSetSourceTasks;


namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Encapsulates FileMigration Migration Task
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, Pelvera.Dockit.Importing.ProcessManagement.ICheckSumUpdater
    {
        #region Private/Methods 
        /// <summary>
        /// Imports one file item end to end. It never throws: any exception is logged and tracked
        /// as a FileImportFailure entry. The ClientFile and DestinationList it opens are disposed
        /// at the end unless it returns early at the evaluation check.
        /// </summary>
        private void FileProcess(ItemDetails item)
        {
            // Locals are declared before the try so that the catch block and the disposal steps
            // after it can still reach the file, the list, the entry index and the size.
            int myEntryIndex = 0;
            double mySize = 0;
            string mySource = string.Empty;
            string myRelativeSource = string.Empty;
            string myDestination = string.Empty;
            ClientFile myClientFile = null;
            DestinationList myStrategies = null;
            ItemDetails myItem = null;
            ActivityLogData myLog = null;
            DestinationItemDetails myProcessReturn = null;

            try
            {
                myItem = item;
                myEntryIndex = myItem.EntryIndex;
                Dictionary<string, object> metadataValues = myItem.Values;
                IRemoteObject myRemoteObject = myItem.RemoteObject;
                mySize = myItem.Size;
                mySource = myItem.SourcePath;
                myRelativeSource = myItem.RelativePath;

                myDestination = myItem.DestinationPath;
                myClientFile = myRemoteObject as ClientFile;
                // GetStrategies gives the destination list behind the file. It is used for the
                // counters, the version checks and new-name lookups, and it is disposed after the
                // catch block.
                myStrategies = myClientFile.GetStrategies();
               
                // When CanProceed is false, the method records whether the evaluation import limit
                // has expired, logs EvalLimitExpired with the source and entry index, and returns
                // at once. No activity record is tracked for the item in that case.
                if (!this.CanProceed)
                {
                    _IsEvaluationExpired = !Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                           ErrorID.EvalLimitExpired,
                            new object[]{mySource,myEntryIndex,ApplicationConstants.EvalLimitExpiryMessage});
                    return;
                }

                // Only the CreateNewFile option may rename the target. Any other option keeps the
                // ClientFile that came with the item.
                if (_fileOption == ExistingFileSettingsOptions.CreateNewFile)
                {
                    string mySuffixes = string.Empty;
                    string myName = string.Empty;
                    // The relative path is split at its last separator. For
                    // A<sep>B<sep>report.pdf, the file name is report.pdf and the folder is
                    // A<sep>B. A path with no separator makes the folder Substring throw, and the
                    // outer catch then records the item as failed.
                    string myFileName = myRelativeSource.Substring(myRelativeSource.LastIndexOf(ApplicationConstants.FileSeperator) + 1);
                    string myFileFolder = myRelativeSource.Substring(0, myRelativeSource.LastIndexOf(ApplicationConstants.FileSeperator));

                    // A new name is only searched for when folder overwrite is off, a file
                    // already sits at the destination and a prefix or suffix text can change the
                    // name. Otherwise the original ClientFile is kept; PrepareProcess skips an
                    // existing file that no text can rename.
                    if (!_isFolderOverWrite && myClientFile.Exists && (!string.IsNullOrEmpty(_appendText) || !string.IsNullOrEmpty(_prepandText)))
                    {
                        // The extension is split off at the last dot, so that prefix and suffix
                        // text go around the base name only. For report.v2.pdf, the suffix is .pdf
                        // and the base name is report.v2. A name with no dot keeps an empty
                        // suffix.
                        string myActualName = myFileName;
                        int counter = 0;
                        if (myFileName.IndexOf('.') >= 0)
                        {
                            mySuffixes = myFileName.Substring(myFileName.LastIndexOf('.'));
                            myFileName = myFileName.Substring(0, myFileName.LastIndexOf('.'));
                            myActualName = myFileName;
                        }
                        // The loop tries names until GetNewEntry returns an entry that does not
                        // exist yet. The counter goes up by one on every pass, starting at 1.
                        do
                        {
                            myFileName = myActualName;
                            counter++;
                            // If either text holds the count placeholder, the placeholder is
                            // replaced with the counter on each pass, starting again from the
                            // original base name. The first pass therefore uses 1, the second 2,
                            // and so on, until a free name is found.
                            if (_prepandText.Contains(ApplicationConstants.MigrationCountPlaceHolder) ||
                                _appendText.Contains(ApplicationConstants.MigrationCountPlaceHolder))
                            {
                                myFileName = string.Format(ApplicationConstants.PREPEND_APPEND_FORMAT, _prepandText.Replace(ApplicationConstants.MigrationCountPlaceHolder,
                                    counter.ToString()), myFileName, _appendText.Replace(ApplicationConstants.MigrationCountPlaceHolder,
                                    counter.ToString()));
                            }
                            else
                            {
                                // Without a placeholder, the formatted result becomes the new
                                // base. Each further pass wraps the previous name in the prefix
                                // and suffix again, so the name grows by both texts on every
                                // collision.
                                myFileName = string.Format(ApplicationConstants.PREPEND_APPEND_FORMAT, _prepandText, myFileName, _appendText);
                                myActualName = myFileName;
                            }
                            // The name is trimmed before the extension goes back on, so blank
                            // prefix or suffix text leaves no spaces around the name.
                            myFileName = string.Concat(myFileName.Trim(), mySuffixes);
                            myName = string.Concat(myFileFolder, ApplicationConstants.FileSeperator, myFileName);
                            myClientFile = myStrategies.GetNewEntry(myFileName, myName, true);
                        }
                        while (myClientFile.Exists);
                    }
                }

                // The chosen file, renamed or not, is stored back on the item. PrepareProcess and
                // the later import steps then work on that target.
                myItem.RemoteObject = myClientFile;

                bool checkout = true;

                // checkout stays true whenever something has to be written after the upload. That
                // covers any mapped column, any created or modified by or date option that is not
                // zero, an approval status other than DoNotUpdate, and a document or folder
                // content type with a source. A null mapping counts as nothing to write, as long
                // as neither content type has a source either.
                if (((_mappingSettings) == null || ((_mappingSettings.ColumnMapping.Columns.Count < 1) &&
                    (_mappingSettings.MetadataSettings.FileCreatedByOptions == 0) &&
                    (_mappingSettings.MetadataSettings.FileModifiedByOptions == 0 &&
                    (_mappingSettings.MetadataSettings.FileCreatedDateOptions == 0 &&
                    (_mappingSettings.MetadataSettings.FileModifiedDateOptions == 0 &&
                    (_mappingSettings.MetadataSettings.FileContentApprovalStatus == ContentApprovalStatusOptions.DoNotUpdate)))))) &&
                    (_taskSettings.DocumentContentType == null || string.IsNullOrEmpty(_taskSettings.DocumentContentType.Source)) &&
                    (_taskSettings.FolderContentType == null || string.IsNullOrEmpty(_taskSettings.FolderContentType.Source)))
                {
                    checkout = false;
                }

                // PrepareProcess builds the destination details, including DefaultFields and the
                // tracker. When it does not report SUCCESS, nothing below runs apart from the UI
                // update and disposal.
                myProcessReturn = PrepareProcess(myItem);
                _isSubfile = false;
                if (myProcessReturn.SUCCESS)
                {
                    // In a validation run the upload is skipped. The prepared tracker is recorded
                    // and the item is counted as imported with its source size.
                    if (!_isTaskValidationRun)
                    {
                        bool result = !myClientFile.Exists;
                        // Metadata schema URLs, compared without regard to case, are never checked
                        // out or given system users.
                        if (checkout && (!myClientFile.GetUrl().EndsWith(ApplicationConstants.MetadataSchema, StringComparison.InvariantCultureIgnoreCase)))
                        {
                            // Created-by comes from DefaultFields entry 5 and modified-by from
                            // entry 6 of the prepared details. Both are turned into strings, so
                            // those entries must hold values.
                            string createdBy = myProcessReturn.DefaultFields[5].value.ToString();
                            string modifiedBy = myProcessReturn.DefaultFields[6].value.ToString();

                            result = PersistSystemUser(myClientFile, createdBy, modifiedBy) && result;
                            // The file is checked out before import only when versioning is on and
                            // the version family is CheckOutEnabledLibrary or Unversioned.
                            if (myStrategies.IsVersioningEnabled() && myStrategies.GetRequestManager().GetVersion().GetVersionFamily() == SPVersionFamily.CheckOutEnabledLibrary)
                                CheckOut(myClientFile);
                            else if (myStrategies.IsVersioningEnabled() && myStrategies.GetRequestManager().GetVersion().GetVersionFamily() == SPVersionFamily.Unversioned)
                                CheckOut(myClientFile);
                        }
                        else
                        {
                            result = false;
                        }
                        // The details returned by FileImportProcess replace the prepared ones.
                        // Their SUCCESS flag and tracker decide what is recorded next.
                        myProcessReturn = FileImportProcess(myProcessReturn);

                        // The result goes to FileUpdateProcess when metadata must be written, or
                        // when NTFS permissions come from the mapping and the version family
                        // number is above 1. Otherwise the outcome is recorded right here.
                        if (checkout || (_ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && ((int)myClientFile.GetRequestManager().GetVersion().GetVersionFamily() > 1)))
                            FileUpdateProcess(myProcessReturn);
                        else
                        {
                            myLog = myProcessReturn.Tracker;
                            if (myProcessReturn.SUCCESS)
                            {
                                try
                                {
                                    // A successful import adds a task-history entry and increments
                                    // the imported counter before the statistics are saved.
                                    AddImportedItems(myClientFile.GetPath(), myProcessReturn.SourcePath, myLog.ActivtyDate, this._taskHistoryPath);
                                    IncrementFileImported(myEntryIndex, myStrategies.GetPath(), myProcessReturn.SourceSize);
                                    UpdateRunnerUI(MessageConstants.FINALIZING, 0, UIUpdateState.Migration);
                                    try
                                    {
                                        // The source size is multiplied by 1024 before it goes to
                                        // the statistics; a SourceSize of 2.5 is passed as 2560.
                                        // Failures here are only logged, so statistics never turn
                                        // a successful import into an error.
                                        double size = (myProcessReturn.SourceSize) * 1024;
                                        ProductStatisticsManager.IncrementFileCount(this._taskName, this._taskType, size, 1, _createdOn);
                                        ProductStatisticsManager.Save();
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, ErrorID.GenericFailure, MessageConstants.ProductStatisticsTracking, ex.Message);
                                    }

                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, ErrorID.GenericFailure, MessageConstants.ProductStatisticsTracking, ex.Message);
                                }
                                // The tracker takes the version, size and final path of the file
                                // as it now stands in the destination.
                                myLog.Version = myClientFile.GetVersion().ToString();
                                myLog.Size = myProcessReturn.SourceSize;
                                myLog.DestinationPath = myClientFile.GetPath();
                                // The checks run in this order: an export that cannot continue
                                // wins over a soft cancel, and either of them wins over Complete.
                                if (!this.CanContinueExport)
                                    _exportResult = ExportResult.CouldntContinue;
                                else if (this.IsTaskSoftCancelSignaled)
                                    _exportResult = ExportResult.InCompleteByCancellation;
                                else
                                    _exportResult = ExportResult.Complete;
                            }
                            else
                            {
                                // On failure the version becomes NA, the size becomes zero and
                                // Info is cleared. The result code and status are then rebuilt
                                // from the remarks that the import left on the tracker.
                                myLog.Version = ApplicationConstants.NA;
                                myLog.Size = 0d;

                                myLog.Info = "";

                                string myRemarks = "";
                                int myResult = -1;
                                double mySizeRecr = 0d;
                                myRemarks = myLog.Remarks;
                                myResult = myLog.Result;
                                mySizeRecr = myLog.Size;
                                // Remarks beginning with the upload-error text are classed as
                                // ChunkingFailure with status ERROR.
                                if (myRemarks.StartsWith(MessageConstants.ERROR_WHILE_UPLOADING))
                                {
                                    myLog.Result = ErrorID.ChunkingFailure.ToInt32();
                                    myLog.Remarks = myRemarks;
                                    myLog.Status = MessageConstants.ERROR;
                                }
                                else if (myRemarks.Equals(MessageConstants.ReadBlockedErrorMessage))
                                {
                                    string lockedBy = myClientFile.LockedBy();
                                    myLog.Result = ErrorID.ReadFailed.ToInt32();

                                    if (!string.IsNullOrEmpty(lockedBy))
                                    {
                                        myLog.Remarks = string.Concat(myRemarks, ApplicationConstants.Space, lockedBy);
                                    }
                                    else
                                    {
                                        myLog.Remarks = myRemarks;
                                    }
                                }
                                else
                                {
                                    myLog.Remarks = myRemarks;
                                    // A result of 0 would read as no error, so it is replaced with
                                    // GenericFailure. Any other code is kept. A reimport task
                                    // marks the entry TASK_REIMPORT instead of ERROR.
                                    if (myResult == 0)
                                    {
                                        myLog.Result = ErrorID.GenericFailure.ToInt32();
                                    }
                                    else
                                    {
                                        myLog.Result = myResult;
                                    }
                                    if (this._isTaskReimport)
                                    {
                                        myLog.Status = MessageConstants.TASK_REIMPORT;
                                    }
                                    else
                                    {
                                        myLog.Status = MessageConstants.ERROR;
                                    }
                                }
                                // The error counter is raised once for every failed file on this
                                // path.
                                IncrementFileError(myEntryIndex, myStrategies.GetPath(), mySizeRecr);
                            }
                            if (myLog != null)
                            {
                                TrackProcess(myLog);
                            }
                            UpdateRunnerUI(MessageConstants.FINALIZING, 0, UIUpdateState.Migration);
                        }
                    }
                    else
                    {
                        TrackProcess(myProcessReturn.Tracker);
                        IncrementFileImported(myEntryIndex, myStrategies.GetPath(), item.Size);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception in the steps above produces a fresh tracker with
                // FileImportFailure. Its status is VALIDATION_FAILED in a validation run and ERROR
                // otherwise, and the exception text becomes the remarks.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, ErrorID.FileImportFailure, ex.Message);
                myLog = new ActivityLogData();
                myLog.ActivtyDate = System.DateTime.Now;
                myLog.SourcePath = item.SourcePath;
                myLog.DestinationPath = item.DestinationPath;

                myLog.Result = (int)ErrorID.FileImportFailure;
                if (_isTaskValidationRun)
                    myLog.Status = MessageConstants.VALIDATION_FAILED;
                else
                    myLog.Status = MessageConstants.ERROR;

                myLog.Remarks = ex.Message;
                TrackProcess(myLog);
                IncrementFileError(myEntryIndex, myStrategies.GetPath(), mySize);
            }
            // A validation run reports progress with the item's entry index, while an import
            // reports 0.
            if (_isTaskValidationRun)
            {
                UpdateRunnerUI(MessageConstants.FINALIZING_VALIDATION, item.EntryIndex, UIUpdateState.Migration);
            }
            else
            {
                UpdateRunnerUI(MessageConstants.FINALIZING, 0, UIUpdateState.Migration);
            }

            // The file and its list are disposed and cleared here, after the try and catch, so
            // both are released on every path except the early evaluation return.
            if (myClientFile != null)
            {
                myClientFile.Dispose();
                myClientFile = null;
            }

            if (myStrategies != null)
            {
                myStrategies.Dispose();
                myStrategies = null;
            }
        }

        /// <summary>
        /// Updates the metadata of an item that already exists at the destination, without
        /// uploading anything. The destination path is first looked up as a file and, if no file
        /// exists there, as a folder. Errors are only logged, and the file or folder handles are
        /// always disposed.
        /// </summary>
        private void UpdateProcess(SourceItemDetails item)
        {
            string myName = string.Empty;
            string myDestinationPath = string.Empty;
            string destSiteRelativeUrl = string.Empty;
            ClientFile myExistingFile = null;
            ClientFolder folder = null;
            DestinationList myDestinationList = null;
            SourceItemDetails myItem = null;
            Dictionary<string, object> metaData = null;

            try
            {
                myItem = item;
                myName = myItem.NewName;
                // The runner's shared _list is used as the destination. It is not disposed here,
                // because it outlives this call.
                myDestinationList = this._list;
                myDestinationPath = myItem.DestinationPath;
                destSiteRelativeUrl = GetSiteRelativeURL(myDestinationList, myDestinationPath);
                // The destination path is passed both as the source path and as the entry path,
                // with the folder flag set. The metadata lookup therefore tries the folder-style
                // keys for it.
                metaData = RetrieveMetadataValues(myDestinationPath, myDestinationPath, myItem.EntryIndex, true);
                myExistingFile = myDestinationList.GetFile(destSiteRelativeUrl);
                // A missing file means the path is treated as a folder.
                if (!myExistingFile.Exists)
                {
                    try
                    {
                        folder = myDestinationList.GetFolder(destSiteRelativeUrl);
                        // A root folder cannot be updated when the option is UpdateTopFolderOnly.
                        // The item is tracked as FolderCannotUpdate, the library is marked as a
                        // failed location, the folder error counter is raised, and the method
                        // returns; the finally block still disposes the handles.
                        if (string.Equals(myDestinationList.GetRootFolder(), destSiteRelativeUrl, StringComparison.InvariantCultureIgnoreCase) &&
                            myItem.FolderUpdateOption == Pelvera.Dockit.Importing.ProcessManagement.TaskRunner.FolderOption.UpdateTopFolderOnly)
                        {
                            // Folder Update Failed
                            ActivityLogData updateTracker = new ActivityLogData();
                            updateTracker.ActivtyDate = System.DateTime.Now;
                            updateTracker.DestinationPath = myItem.DestinationPath;
                            updateTracker.EntryIndex = myItem.EntryIndex;
                            updateTracker.Remarks = "";
                            updateTracker.Result = (int)ErrorID.FolderCannotUpdate;
                            // Both branches set the same status. Only a validation run also copies
                            // that text into the remarks.
                            if (_isTaskValidationRun)
                            {
                                updateTracker.Status = MessageConstants.FOLDER_UPDATE_NOT_SUPPORTED;
                                updateTracker.Remarks = MessageConstants.FOLDER_UPDATE_NOT_SUPPORTED;
                            }
                            else
                                updateTracker.Status = MessageConstants.FOLDER_UPDATE_NOT_SUPPORTED;
                            UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, myDestinationList.GetPath(), _siteRelativeDestinationPath);
                            TrackProcess(updateTracker);
                            IncrementFolderError(item.EntryIndex, myDestinationList.GetPath(), string.Empty, folder.GetPath(), string.Empty);
                            return;
                        }
                        // The new name, the collected metadata and the folder option are passed
                        // on, so the folder option controls how far the update reaches below this
                        // folder.
                        UpdateRemoteObject(folder, myItem.EntryIndex, metaData, myName, myItem.FolderUpdateOption);
                    }
                    catch (Exception ex)
                    {
                        // A folder that cannot be located or updated is only logged. No activity
                        // record or counter is written for it here.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, MessageConstants.LOCATING_FOLDER, myDestinationPath, ex.Message);
                    }
                }
                else
                {
                    try
                    {
                        UpdateRemoteObject(myExistingFile, myItem.EntryIndex, metaData, myName, myItem.FolderUpdateOption);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, MessageConstants.LOCATING_FOLDER1, myDestinationPath, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, MessageConstants.FOLDER_IMPORT_FAILURE, ex.Message);
            }
            finally
            {
                // The finally block releases the file and folder handles whichever path was taken,
                // including the early return for the root folder.
                if (myExistingFile != null)
                {
                    myExistingFile.Dispose();
                    myExistingFile = null;
                }
                if (folder != null)
                {
                    folder.Dispose();
                    folder = null;
                }
            }
        }

        /// <summary>
        /// Prepares and applies a metadata update to one file or folder and then sets
        /// _exportResult. Every path returns true, including the one where an exception is caught
        /// and logged, so the return value carries no outcome.
        /// </summary>
        private bool UpdateRemoteObject(IRemoteObject remoteObject, int entryIndex, Dictionary<string, object> metadata, string newName, TaskRunner.FolderOption folderOption)
        {
            ClientFile forProcessFile = null;
            ClientFolder forProcessFolder = null;
            Dictionary<string, object> metaData = null;
            try
            {
                metaData = metadata;
                
                // Nothing is prepared or updated when CanProceed is false, and _exportResult is
                // left unchanged in that case.
                if (CanProceed)
                {
                    // A temporary ItemDetails carries the entry index, target, metadata and the
                    // do-not-import-with-errors setting into PrepareProcess, the same preparation
                    // step the import path uses.
                    ItemDetails localItemHolder = new ItemDetails();
                    localItemHolder.EntryIndex = entryIndex;
                    localItemHolder.RemoteObject = remoteObject;
                    localItemHolder.Values = metaData;
                    localItemHolder.DoNotImportWithErrors = this._isDonotImportWithError;
                    DestinationItemDetails process = PrepareProcess(localItemHolder);

                    // The exact runtime type is compared, so only objects whose type is exactly
                    // ClientFile or ClientFolder are handled. Any other type skips straight to the
                    // export-result step.
                    if (typeof(ClientFile).Equals(remoteObject.GetType()))
                    {
                        forProcessFile = remoteObject as ClientFile;
                        // The file is updated only when preparation succeeded and
                        // CanAllowPrepareMetadata accepts it with empty extra text.
                        if (process.SUCCESS && CanAllowPrepareMetadata(forProcessFile, string.Empty, "", entryIndex))
                        {
                            if (_isTaskValidationRun)
                            {
                                TrackProcess(process.Tracker);
                                IncrementFileImported(entryIndex, forProcessFile.GetStrategies().GetPath(), 0);
                            }
                            else
                            {
                                // Rename takes the file by reference and may hand back a different
                                // object. That object is put on the prepared details before Update
                                // runs, so the metadata goes to the renamed file.
                                this.Rename(ref forProcessFile, newName);
                                process.remoteObject = forProcessFile;
                                this.Update(process);
                            }
                        }
                    }
                    else if (typeof(ClientFolder).Equals(remoteObject.GetType()))
                    {
                        forProcessFolder = remoteObject as ClientFolder;
                        // Folders are checked with a space as the text argument and with flags
                        // that pass on whether the prepared details are an entry.
                        if (process.SUCCESS && CanAllowPrepareMetadata(forProcessFolder, ApplicationConstants.Space, "", entryIndex, true, process.IsEntry, true))
                        {
                            if (_isTaskValidationRun)
                            {
                                TrackProcess(process.Tracker);
                                IncrementFolderImported(entryIndex, forProcessFolder.GetStrategies().GetPath(), false);
                            }
                            else
                                this.Update(process);
                        }

                        // The recursion below does not depend on whether this folder's own update
                        // went ahead. UpdateAllFilesAndFolders walks the files and then the
                        // subfolders, while UpdateAllFolders walks only the subfolders. Both reuse
                        // the same metadata and entry index.
                        if (folderOption == TaskRunner.FolderOption.UpdateAllFilesAndFolders)
                        {
                            this.EnumerateFiles(forProcessFolder, entryIndex, metaData, folderOption);
                            this.EnumerateFolders(forProcessFolder, entryIndex, metaData, folderOption);
                        }
                        else if (folderOption == TaskRunner.FolderOption.UpdateAllFolders)
                        {
                            this.EnumerateFolders(forProcessFolder, entryIndex, metaData, folderOption);
                        }

                    }

                    // The export result is decided in this order: the export cannot continue; a
                    // soft cancel, which leaves TaskNotStarted as it is and otherwise marks the
                    // run incomplete; the evaluation import limit is reached; or the run is
                    // complete.
                    if (!this.CanContinueExport)
                        _exportResult = ExportResult.CouldntContinue;
                    else if (this.IsTaskSoftCancelSignaled)
                    {
                        if (_exportResult == ExportResult.TaskNotStarted)
                            _exportResult = ExportResult.TaskNotStarted;
                        else
                            _exportResult = ExportResult.InCompleteByCancellation;
                    }
                    else if (!Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport)
                        _exportResult = ExportResult.InCompleteByEvalLimit;
                    else
                        _exportResult = ExportResult.Complete;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory, ErrorID.GenericFailure, ex.Message);
            }

            return true;
        }

        /// <summary>
        /// Writes the prepared metadata to one existing file or folder and records the outcome. For
        /// a file, it checks the file out when needed, sets the metadata, checks the file in and
        /// persists system fields. The tracker is recorded once at the end, except on the early
        /// returns in the folder branch.
        /// </summary>
        private void Update(DestinationItemDetails item)
        {
            int result = 0;
            int entrynumber = 0;
            string myLog = string.Empty;
            string myRemarks = string.Empty;
            string status = string.Empty;
            string checkInResult = string.Empty;
            string versionTag = string.Empty;

            DestinationItemDetails myItem = null;
            ClientFile remFile = null;
            ClientFolder remFolder = null;
            DestinationList myList = null;
            ActivityLogData myActivityLog = null;
            FieldValues[] myActions = null;

            try
            {
                // The outcome starts from the tracker's current result, status and remarks. Those
                // values stand unless a later step replaces them.
                myItem = item;
                entrynumber = myItem.Index;
                myActions = myItem.DefaultFields;
                myActivityLog = myItem.Tracker;
                result = myActivityLog.Result;
                status = myActivityLog.Status;
                myRemarks = myActivityLog.Remarks;

                if (typeof(ClientFile).Equals(myItem.remoteObject.GetType()))
                {
                    remFile = myItem.remoteObject as ClientFile;
                    myList = remFile.GetStrategies();
                    myLog = MessageConstants.PREPARING;

                    // DefaultFields entry 7 holds the version tag, turned into a string, so that
                    // entry must hold a value.
                    versionTag = ((myActions[7].value).ToString());
                    try
                    {
                        // The file is checked out when versioning is on or a version tag is given,
                        // and also when the version family number is at most 1 and version
                        // suppression is required. The IsCheckedOut guards keep a file that is
                        // already checked out from being checked out again. A checkout failure is
                        // logged, and the update still goes ahead.
                        if ((myList.IsVersioningEnabled() && (!remFile.IsCheckedOut)) ||
                            (!String.IsNullOrEmpty(versionTag) && (!remFile.IsCheckedOut)))
                            CheckOut(remFile);
                        if ((int)myList.RequestManager.GetVersionFamily() <= 1 && _versionSuppressRequired && (!remFile.IsCheckedOut))
                            CheckOut(remFile);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                               ErrorID.GenericFailure,
                                 MessageConstants.Metadata_Update_Failure,
                                 remFile.GetPath(),
                                 ex.Message);
                    }
                    try
                    {
                        // With version suppression required, false is passed for the first
                        // argument, together with the version tag.
                        remFile.SetProcessMetadata(!_versionSuppressRequired, versionTag);
                        item.remoteObject.ResetStatus();
                        if (remFile.IsCheckedOut)
                        {
                            if (_versionSuppressRequired)
                            {
                                // OverwriteCheckIn is tried first when versions are suppressed. An
                                // empty string means it worked; any other text triggers a normal
                                // CheckIn, and that call's text is kept.
                                checkInResult = OverwriteCheckIn(remFile, versionTag);
                                if (checkInResult != String.Empty)
                                    checkInResult = CheckIn(remFile, versionTag);
                            }
                            else
                            {
                                checkInResult = CheckIn(remFile, versionTag);
                            }
                        }
                        //File Metadata Set is successful.
                        this.PersistSystemData(myList, remFile, myActions);
                        result = (int)ErrorID.SetMetadataSucceeded;
                        status = MessageConstants.SUCCESS;
                        this.IncrementFileImported(entrynumber, myList.GetPath(), 0);
                    }
                    catch (Exception ex)
                    {
                        //File metadata update is unsuccessful.
                        result = (int)ErrorID.SetMetadataFailed;
                        status = MessageConstants.FAILURE;
                        myRemarks = ex.Message;
                        this.IncrementFileError(entrynumber, myList.GetPath(), 0);
                    }
                    try
                    {
                        // A second check-in pass covers a file left checked out, for example when
                        // setting the metadata threw before the first check-in. It follows the
                        // same overwrite-then-normal order, and its failures are only logged.
                        item.remoteObject.ResetStatus();
                        if (_versionSuppressRequired && remFile.IsCheckedOut)
                        {
                            checkInResult = OverwriteCheckIn(remFile, versionTag);
                            if (checkInResult != String.Empty)
                                checkInResult = CheckIn(remFile, versionTag);
                        }
                        else if (remFile.IsCheckedOut)
                        {
                            checkInResult = CheckIn(remFile, versionTag);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                                        ErrorID.GenericFailure,
                                          MessageConstants.CHECKIN_FAILED,
                                          remFile.GetPath(),
                                          ex.Message);
                    }
                    // Any check-in message is appended to the remarks, so a successful update can
                    // still carry check-in text.
                    myRemarks = myRemarks + checkInResult;

                    item.remoteObject.ResetStatus();
                    // The final size is converted from bytes to KB, and the version is read back
                    // from the file after check-in.
                    myActivityLog.Size = GetSizeFromBytesToKB(Convert.ToInt64(remFile.GetSize()));
                    myActivityLog.Version = remFile.GetVersion().ToString();
                    myActivityLog.Status = status;
                    myActivityLog.Remarks = myRemarks;
                    myActivityLog.Result = result;
                }
                else if (typeof(ClientFolder).Equals(myItem.remoteObject.GetType()))
                {
                    remFolder = myItem.remoteObject as ClientFolder;
                    myList = remFolder.GetStrategies();
                    myLog = MessageConstants.UPDATING;
                    // A folder missing from the destination is tracked and counted as an error
                    // right here, and the method returns before the shared TrackProcess at the
                    // end, so it is recorded only once.
                    if (!remFolder.Exists)
                    {
                        myActivityLog.Result = (int)(ErrorID.FolderNotMoved);
                        myActivityLog.Remarks = MessageConstants.FOLDER_NOT_EXIST_IN_SITE;
                        myActivityLog.Status = MessageConstants.FAILURE;
                        //If folder does not exist in destination site, then, treat it as error.
                        UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, myList.GetPath(), _siteRelativeDestinationPath);
                        TrackProcess(myActivityLog);
                        IncrementFolderError(entrynumber, myList.GetPath(), string.Empty, remFolder.GetPath(), string.Empty);

                        remFolder.Dispose();
                        remFolder = null;
                        return;

                    }
                    try
                    {
                        //Only for destination
                        if (string.Equals(myList.GetRootFolder(), remFolder.RelativeUrl, StringComparison.InvariantCultureIgnoreCase) &&
                            string.Equals(myList.GetPath(), remFolder.GetPath(), StringComparison.InvariantCultureIgnoreCase))
                            return;

                        // SetProcessMetadata reports success as a bool and leaves any message in
                        // checkInResult. That message becomes the remarks when the update fails.
                        if (remFolder.SetProcessMetadata(ref checkInResult))
                        {
                            this.PersistSystemData(myList, remFolder, myActions);
                            IncrementFolderImported(entrynumber, myList.GetPath(), false);
                            //Process update is successful.
                            myActivityLog.Result = (int)ErrorID.SetMetadataSucceeded;
                            myActivityLog.Status = MessageConstants.SUCCESS;
                        }
                        else
                        {
                            myActivityLog.Result = (int)ErrorID.FolderUpdateFailure;
                            myActivityLog.Remarks = checkInResult;
                            myActivityLog.Status = MessageConstants.FOLDER_NOT_UPDATED;
                            IncrementFolderError(entrynumber, myList.GetPath(), string.Empty, remFolder.GetPath(), string.Empty);
                        }
                    }
                    catch (Exception ex)
                    {

                        myActivityLog.Result = (int)ErrorID.FolderNotMoved;
                        myActivityLog.Status = MessageConstants.FOLDER_NOT_UPDATED;
                        myActivityLog.Remarks = ex.Message;
                        IncrementFolderError(entrynumber, myList.GetPath(), string.Empty, remFolder.GetPath(), string.Empty);
                    }

                }
            }
            catch (Exception ex)
            {
                // An unexpected exception stores the negated UnexpectedCompletion code. The status
                // is prefixed with the stage label: PREPARING for a file, UPDATING for a folder,
                // or empty if the failure came before either branch.
                myActivityLog.Result = -(int)(ErrorID.UnexpectedCompletion);
                myActivityLog.Status = myLog + MessageConstants.FAILED;
                myActivityLog.Remarks = ex.Message;
            }
            // Every path that reaches this point records the tracker exactly once.
            this.TrackProcess(myActivityLog);
        }

        /// <summary>
        /// Returns the metadata for one entry as column names in lower case mapped to the values of
        /// the first matching row. An unsupported task type or no match gives an empty dictionary.
        /// Columns whose lower-case names clash throw on Add; each such column is logged and
        /// skipped, so the first one keeps its value.
        /// </summary>
        private Dictionary<string, object> RetrieveMetadataValues(string sourceFilePath, string entryPath, int entryIndex, bool isFolder)
        {
            Dictionary<string, object> localMetadataValues = new Dictionary<string, object>();
            string fileSource = sourceFilePath;
            string dirSource = entryPath;
            DataRow itemRow = null;
            DataRow[] itemRows = null;
            bool isValidationRequired = isFolder;
            try
            {
                // The task type chooses where metadata comes from: the metadata table for package
                // and CSV tasks, the first row of the task's content table for batch and
                // self-contained tasks, and nothing for any other type.
                switch (_taskType)
                {
                    case ApplicationConstants.ExportFolderMatchMigration:
                    case ApplicationConstants.PackageAllMigrationv10:
                    case ApplicationConstants.PackageMigrationv10:
                        // Rows are looked up only when a metadata table is loaded. The lookup
                        // stops at the first key that finds rows. A null result from
                        // GetMetadataRows also ends the chain, because every later step requires a
                        // non-null, empty result.
                        if (_metadataTable != null) //CSVorSourceOnly
                        {
                            itemRows = this.GetMetadataRows(fileSource);
                            if ((itemRows != null) && (itemRows.Length == 0))
                            {
                                // The second key is the source path with the validation text
                                // removed, trailing backslashes included, or with that text added,
                                // depending on whether the trimmed path already ends with it.
                                if (fileSource.Trim().EndsWith(ApplicationConstants.MetadataFileValidationString))
                                {
                                    itemRows = this.GetMetadataRows(fileSource.Trim().TrimEnd('\\'));
                                }
                                else
                                {
                                    itemRows = this.GetMetadataRows(fileSource.Trim() + ApplicationConstants.MetadataFileValidationString);
                                }
                            }
                            if ((itemRows != null) && (itemRows.Length == 0))
                            {
                                // Next come keys built from the entry path: first the
                                // metadata-file suffix, then, for folders, the old suffix, and the
                                // directory suffix when the source and entry paths are the same.
                                // For a non-folder, the directory suffix follows the metadata-file
                                // suffix directly.
                                string key1 = dirSource + ApplicationConstants.MetaDataFileSuffix;
                                itemRows = this.GetMetadataRows(key1);
                                if ((itemRows != null) && (itemRows.Length == 0))
                                {
                                    if (isValidationRequired == true)
                                    {
                                        string key2 = dirSource + ApplicationConstants.OldMetaDataFileSuffix;
                                        itemRows = this.GetMetadataRows(key2);
                                        if ((itemRows != null) && (itemRows.Length == 0) &&
                                            String.Equals(fileSource, dirSource, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            string key3 = dirSource + ApplicationConstants.DirectoryMetaDataFileSuffix;
                                            itemRows = this.GetMetadataRows(key3);
                                        }
                                    }
                                    else
                                    {
                                        if ((String.Equals(dirSource, fileSource, StringComparison.InvariantCultureIgnoreCase)) || (!isValidationRequired))
                                        {
                                            string key3 = dirSource + ApplicationConstants.DirectoryMetaDataFileSuffix;
                                            itemRows = this.GetMetadataRows(key3);
                                        }
                                    }
                                }
                            }
                        }
                        if (itemRows != null && itemRows.Length != 0)
                        {
                            // Only the first matching row is used. A column that fails to copy is
                            // logged and skipped, and the remaining columns are still read.
                            itemRow = itemRows[0];

                            foreach (DataColumn itemColumn in itemRow.Table.Columns)
                            {
                                try
                                {
                                    string itemColumnName = itemColumn.ColumnName;
                                    object itemColumnValue = itemRow[itemColumnName];
                                    localMetadataValues.Add(itemColumnName.ToLower(), itemColumnValue);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                                        MessageConstants.METADATA_PREPARE_FAILURE,
                                        itemColumn.ColumnName,
                                        ex.Message);
                                }
                            }
                        }
                        break;
                    case ApplicationConstants.CSVMigration:
                    case ApplicationConstants.CSVMigrationv10:
                    case ApplicationConstants.CustomSourceMigration:
                    case ApplicationConstants.CustomSourceMigrationv10:
                        // When the batch serves as metadata, the single row comes from the first
                        // row of the content table. It is used when the source and entry paths
                        // match, or when that row's CustomSource value equals the entry path plus
                        // one of the known suffixes, compared without regard to case.
                        if (_isBatchUsedAsMetadata)
                        {
                            if (string.Equals(dirSource, fileSource, StringComparison.InvariantCultureIgnoreCase))
                            {
                                itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                            }
                            else
                            {
                                // Reading Rows[0] on an empty content table throws
                                // IndexOutOfRangeException. That exception lands in the method's
                                // catch, and the dictionary is returned empty.
                                string source = ((IReadPage)this._taskSettings).ContentTable.Rows[0][ApplicationConstants.CustomSourceColumns.CustomSource].ToString();
                                if (string.Equals(source, dirSource + ApplicationConstants.MetaDataFileSuffix, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                                }
                                else if (isValidationRequired == true)
                                {
                                    if (string.Equals(source, dirSource + ApplicationConstants.OldMetaDataFileSuffix, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                                    }
                                    if ((itemRows != null) && (itemRows.Length == 0) &&
                                        String.Equals(fileSource, dirSource, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        string dirMetaDataValuesSource = string.Concat(dirSource, ApplicationConstants.DirectoryMetaDataFileSuffix);
                                        itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                                    }
                                }
                                else
                                {
                                    // For a non-folder entry, the directory suffix and the copy
                                    // suffix both select the batch row.
                                    if (string.Equals(source, dirSource + ApplicationConstants.DirectoryMetaDataFileSuffix, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                                    }
                                    else if (string.Equals(source, dirSource + ApplicationConstants.CopyMetaDataFileSuffix, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                                    }
                                }
                            }
                        }
                        else if (_metadataTable != null) //CSVorSourceOnly
                        {
                            itemRows = this.GetMetadataRows(fileSource);
                            if ((itemRows != null) && (itemRows.Length == 0))
                            {
                                if (fileSource.Trim().EndsWith(ApplicationConstants.MetadataFileValidationString))
                                {
                                    itemRows = this.GetMetadataRows(fileSource.Trim().TrimEnd('\\'));
                                }
                                else
                                {
                                    itemRows = this.GetMetadataRows(fileSource.Trim() + ApplicationConstants.MetadataFileValidationString);
                                }
                            }
                            if ((itemRows != null) && (itemRows.Length == 0))
                            {
                                string key1 = dirSource + ApplicationConstants.MetaDataFileSuffix;
                                itemRows = this.GetMetadataRows(key1);
                                if ((itemRows != null) && (itemRows.Length == 0))
                                {
                                    if (isValidationRequired == true)
                                    {
                                        string key2 = dirSource + ApplicationConstants.OldMetaDataFileSuffix;
                                        itemRows = this.GetMetadataRows(key2);
                                    }
                                    else
                                    {
                                        if (string.Equals(dirSource, fileSource, StringComparison.InvariantCultureIgnoreCase) || (!isValidationRequired))
                                        {
                                            string key3 = dirSource + ApplicationConstants.DirectoryMetaDataFileSuffix;
                                            itemRows = this.GetMetadataRows(key3);
                                        }
                                    }
                                }
                            }
                        }
                        if (itemRows != null && itemRows.Length != 0)
                        {
                            itemRow = itemRows[0];

                            foreach (DataColumn itemColumn in itemRow.Table.Columns)
                            {
                                try
                                {
                                    string itemColumnName = itemColumn.ColumnName;
                                    object itemColumnValue = itemRow[itemColumnName];
                                    localMetadataValues.Add(itemColumnName.ToLower(), itemColumnValue);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                                        MessageConstants.METADATA_PREPARE_FAILURE,
                                        itemColumn.ColumnName,
                                        ex.Message);
                                }
                            }
                        }
                        break;
                    case ApplicationConstants.SelfContainedPackageMigration:
                    case ApplicationConstants.SelfContainedPackageMigrationv10:
                        // Self-contained packages always take the first row of the content table,
                        // whatever the paths are.
                        itemRows = new DataRow[] { ((IReadPage)this._taskSettings).ContentTable.Rows[0] };
                        if (itemRows != null && itemRows.Length != 0)
                        {
                            itemRow = itemRows[0];

                            foreach (DataColumn itemColumn in itemRow.Table.Columns)
                            {
                                try
                                {
                                    string itemColumnName = itemColumn.ColumnName;
                                    object itemColumnValue = itemRow[itemColumnName];
                                    localMetadataValues.Add(itemColumnName.ToLower(), itemColumnValue);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                                        MessageConstants.METADATA_PREPARE_FAILURE,
                                        itemColumn.ColumnName,
                                        ex.Message);
                                }
                            }
                        }
                        break;
                    // Any other task type gives no metadata at all.
                    default:
                        break;
                }

            }
            catch (Exception ex)
            {
                // A failure outside the column loop, such as a missing content row, is logged as
                // FileMetadataFailure. The values gathered so far are still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstants.ExceptionCategory,
                     ErrorID.FileMetadataFailure,
                      ex.Message);
            }

            return localMetadataValues;
        }
        #endregion
    }
}

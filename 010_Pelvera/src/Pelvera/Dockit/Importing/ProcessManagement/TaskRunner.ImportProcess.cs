/*
 * Imports one source path into the remote list held in _list and, for a directory, walks its
 * contents by calling itself. A file gets its upload name and metadata, any configured folder
 * chain, a remote item, and then FileProcess. A directory gets a folder plus metadata through
 * FolderProcess, then its files and subdirectories are turned into new SourceItemDetails and fed
 * back into ImportProcess, with ClearFilePropertyContainers after each child. An empty or
 * whitespace path builds only the configured folder chain, and any other path is recorded as a
 * failure through TrackProcess. Most stages sit in their own try/catch, which logs through
 * ActiveErrorLogWriter and lets the later stages still run. Shared instance state links the calls:
 * _actionTime, _isSubfile, _isSubFolder, _isNewFolderCreated, _docSetFolder and
 * _lastCapturedFolder.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Security;
using System.Windows.Forms;
using System.Xml.Linq;
using Pelvera.DMS;
using Pelvera.DMS.Forms;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.Importing;
using Pelvera.Dockit.Importing.ConsoleApplication.Controls;
using Pelvera.Windows.Application.Usage;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Logging.ActivityLog;
using Pelvera.SharePoint.Remoting.Search;
using SPClient = Microsoft.SharePoint.Client;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.FileSystem.Folders;
using Pelvera.Windows.FileSystem.Files;
using Pelvera.Windows.FileSystem.Operations;
using Pelvera.XPlica.Exporting;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client;
using Pelvera.Dockit.Importing.Model;
using Pelvera.SharePoint.Remoting.Exception;
using Pelvera.Windows.Application.Settings;
using ex = Pelvera.Dockit.Importing.ExceptionMessages;
using CE = Pelvera.XPlica.Exporting.ConstantValues;
using AST = Pelvera.Dockit.Importing.ApplicationStringConstants;
using UConst = Pelvera.DMS.Controls.UpdateConstants;
using VIO = Pelvera.Dockit.Importing.Model.IO;
using Pelvera.EncryptDecryptHelper;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Instances of this class can be used to run a migration job.
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Handles one item and recurses for directories. isGivenLevel tells whether folder rules
        /// apply at this depth, and the directory branch can recompute it. doesContainerCreated is
        /// passed negated as the third argument to every GetOrCreateFolder and GetOrCreateItem call
        /// made here. No value is returned: outcomes are reported through TrackProcess, the error
        /// and ignore counters, and the error log.
        /// </summary>
        private void ImportProcess(SourceItemDetails details, bool isGivenLevel, bool doesContainerCreated)
        {
            // Every local starts empty or null before the try. If reading from details throws (for
            // example when details is null), the outer catch can still log, with sourcePath still
            // empty.
            string sourcePath = string.Empty;
            bool createTopLevelFolder = false;
            bool canAllowMetadataUpdate = true;
            bool proceed = false;
            bool isEntry = false;
            int entryIndex = 0;
            string entryPath = string.Empty;
            string destinationPath = string.Empty;
            string relativePath = string.Empty;
            string newName = string.Empty;
            string newFolder = string.Empty;
            string linkName = string.Empty;
            string docVersion = string.Empty;
            string reason = string.Empty;
            string status = string.Empty;
            string message = string.Empty;
            ItemDetails itemDetails = null;
            SourceItemDetails sourceDetails = null;
            ActivityLogData tracker = null;
            RemoteObjects.RemoteFolder folder = null;
            // Stays at AllFilesAndFolders only until it is overwritten from details a few lines
            // below. The traversal checks further down compare against this copied value.
            FolderTraversalOption folderImportOption = FolderTraversalOption.AllFilesAndFolders;
            Dictionary<string, object> metadataValue = null;
            try
            {
                // Fields are copied into locals because relativePath and folder move deeper as
                // folder levels are created. The incoming details object is left unchanged by that
                // walk.
                sourceDetails = details;
                entryPath = sourceDetails.EntryPath;
                sourcePath = sourceDetails.SourcePath;
                destinationPath = sourceDetails.DestinationPath;
                createTopLevelFolder = sourceDetails.IsCreateTopLevelFolder;
                entryIndex = sourceDetails.EntryIndex;
                relativePath = sourceDetails.RelativePath;
                folderImportOption = sourceDetails.FolderImportOption;
                isEntry = sourceDetails.IsEntry;
                folder = sourceDetails.ParentFolder;
                newName = sourceDetails.NewName;
                newFolder = sourceDetails.NewFolder;
                linkName = sourceDetails.LinkName;
                docVersion = sourceDetails.DocumentVersion;
                // One tracker per call. The failure paths hand it to TrackProcess, and the file
                // path passes it on to FileProcess through itemDetails.Tracker.
                tracker = new ActivityLogData();
                tracker.ActivtyDate = System.DateTime.Now;
                tracker.SourcePath = sourcePath;
                tracker.DestinationPath = destinationPath;
                tracker.EntryIndex = entryIndex;
                tracker.IsEntry = isEntry;
                metadataValue = new Dictionary<string, object>();
                // Instance field, reset at the start of every call, including each recursive one.
                // After a directory finishes, it holds the start time of the last item processed
                // beneath it.
                _actionTime = DateTime.Now;
                // Branch order matters. An existing file is tried first, then an existing
                // directory, then an empty or whitespace path. Anything else is reported as a
                // source that does not exist.
                if (VIO.File.Exists(sourcePath))
                {
                    // On a reimport, a file whose key in _entryAcitivityRows maps to a value above
                    // zero is skipped at once, with no tracking and no counter change. For
                    // example, an entry of 2 for this exact path returns here.
                    if (_isTaskReimport && _entryAcitivityRows != null && _entryAcitivityRows.ContainsKey(sourcePath) && _entryAcitivityRows[sourcePath] > 0)
                    {
                        return;
                    }
                    // The item is recorded as taken before the system-file and CanProceed checks.
                    // A system file that is rejected just below has therefore still been tracked
                    // as taken.
                    TrackItemsTakenActivityDetails(entryIndex, sourcePath, destinationPath, DateTime.Now);
                    string uploadFileName = string.Empty;
                    string itemUrl = string.Empty;
                    double fileSize = 0;
                    RemoteObjects.RemoteFile docLib = null;
                    //Copy file to share point site

                    #region "Check System file"
                    try
                    {
                        // The size in KB feeds IncrementFileError and itemDetails.Size. If reading
                        // the length throws, the catch logs it, fileSize stays 0, the system-file
                        // check is skipped, and the import carries on.
                        fileSize = GetSizeFromBytesToKB(VIO.File.GetFileLength(sourcePath));
                        //Check whether given source path is system file
                        if (VIO.File.IsSystemFile(sourcePath))
                        {
                            // System files are logged and dropped. They raise no error counter and
                            // produce no TrackProcess entry.
                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, entryIndex, sourcePath, AST.SystemFile);
                            return;
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.FileSystemObjectInformationFailed, sourcePath, ex.Message);
                    }
                    #endregion
                    // When CanProceed is false, the file is abandoned after setting
                    // _IsEvaluationExpired to the negation of EvalRestrictor.CanAllowFileImport.
                    // The directory branch makes the same check but does not touch that flag.
                    if (!CanProceed)
                    {
                        _IsEvaluationExpired = !EvalRestrictor.CanAllowFileImport;
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.ProceedFailed, ex.TaskProceedExistsErrorMessage, entryIndex);
                        return;
                    }

                    #region "Item Creation"
                    try
                    {
                        // itemDetails is created first, so it exists for the URL stage even if
                        // naming fails. The file name is the text after the last AST.BackSlash;
                        // with none present, LastIndexOf gives -1, and -1 + 1 keeps the whole
                        // path.
                        itemDetails = new ItemDetails();
                        //Get File Property Container
                        CreateInstanceForFilePropertyContainers(sourcePath);
                        //To check and update document name
                        string fileName = sourcePath.Substring(sourcePath.LastIndexOf(AST.BackSlash) + 1);

                        // The final argument is false here and true in the directory branch. The
                        // returned dictionary is used both to build the upload name and as
                        // itemDetails.Values.
                        metadataValue = RetrieveMetadataValues(sourcePath, entryPath, entryIndex, false);

                        // proceed and reason come back by ref. proceed starts as false, so the
                        // result depends entirely on what GetUploadFileName assigns.
                        uploadFileName = GetUploadFileName(sourcePath, fileName, newName, linkName, metadataValue,
                                      ref proceed, ref reason);
                        // A rejected upload name stops this file. The tracker gets result -41, a
                        // status chosen by whether this is a validation run, and the reason text;
                        // then the file error counter is raised with the list name and size, and
                        // the record is written.
                        if (proceed == false)
                        {

                            tracker.Result = -41;
                            if (_isTaskValidationRun)
                            {
                                tracker.Status = AST.ItemValidationFailed;
                            }
                            else
                            {
                                tracker.Status = AST.ItemCreationFailed;
                            }
                            tracker.Remarks = reason;
                            IncrementFileError(entryIndex, _list.Name, fileSize);
                            TrackProcess(tracker);
                            return;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        // A failure while naming is only logged. Processing goes on with whatever
                        // uploadFileName and itemDetails hold at that point.
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.UploadNameFailed, sourcePath, ex.Message);
                    }
                    #endregion

                    #region "Check for folder level"
                    try
                    {
                        //Create folders for given folder levels
                        if (_taskType == _settings.ImportDocuments || _taskType == _settings.Import || _taskType == _settings.RepeatLastTask || _taskType == _settings.Reimport)
                        {
                            if (!string.IsNullOrEmpty(newFolder))
                            {
                                int counter = 1;
                                bool createDocumentSet = false;
                                // Empty segments are dropped, so "A//B/" becomes ["A","B"]. A
                                // whitespace-only segment such as " " is kept by Split and skipped
                                // below without advancing counter. With "A/ ", the count is 2,
                                // counter never reaches it, and no level becomes a document set.
                                string[] folderLevels = newFolder.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                                foreach (string folderLevel in folderLevels)
                                {
                                    if (!string.IsNullOrWhiteSpace(folderLevel))
                                    {
                                        // Only the last counted level is created as a document
                                        // set. For "A/B", A has counter 1 of 2 and becomes a plain
                                        // folder, while B has counter 2 and is flagged as a
                                        // document set.
                                        if (counter == folderLevels.Count())
                                        {
                                            createDocumentSet = true;
                                        }
                                        // Level names go through GetUploadFolderName with no
                                        // metadata and an empty new name. The shared proceed and
                                        // reason locals are overwritten by this call.
                                        string folderName = GetUploadFolderName(sourcePath, folderLevel, string.Empty, true, null,
                                                     ref proceed, ref reason, true);
                                        string parentUrl = relativePath;
                                        // A candidate URL is formed as relativePath +
                                        // VIO.Path.Separator2 + name. GetValidName gets both the
                                        // candidate and the parent, and may return a different
                                        // name. The URL is then rebuilt from parentUrl so that it
                                        // matches the adjusted name.
                                        string relUrl = relativePath + VIO.Path.Separator2 + folderName;

                                        folderName = GetValidName(true, folderName, relUrl, relativePath);

                                        relUrl = parentUrl + VIO.Path.Separator2 + folderName;

                                        // Fetches or creates the level folder. FolderProcess then
                                        // handles it as a new folder with no metadata update,
                                        // parented to the previous level held in folder.
                                        RemoteObjects.RemoteFolder tFolder = _list.GetOrCreateFolder(folderName, relUrl, doesContainerCreated == false);
                                        FolderDetails FolderDetails = new FolderDetails();
                                        FolderDetails.SourcePath = sourcePath;
                                        FolderDetails.EntryPath = entryPath;
                                        FolderDetails.ParentFolder = folder;
                                        FolderDetails.ParentList = _list;
                                        FolderDetails.Folder = tFolder;
                                        FolderDetails.EntryIndex = entryIndex;
                                        FolderDetails.IsCreateAsDocumentSet = createDocumentSet;
                                        FolderDetails.IsNewFolder = true;
                                        FolderDetails.IsUpdateMetadata = false;
                                        // If a level cannot be processed, the file is not
                                        // uploaded. The tracker records result -31 with the
                                        // folder-creation message, the file error counter rises,
                                        // and the method returns.
                                        if (FolderProcess(FolderDetails) == false)
                                        {
                                            tracker.Result = -31;
                                            tracker.Remarks = ex.FolderCreationFailedErrorMessage;
                                            if (_isTaskValidationRun)
                                            {
                                                tracker.Status = AST.ItemValidationFailed;
                                            }
                                            else
                                            {
                                                tracker.Status = AST.ItemCreationFailed;
                                            }

                                            IncrementFileError(entryIndex, _list.Name, fileSize);
                                            TrackProcess(tracker);
                                            return;
                                        }
                                        // Descending one level means the next level and the file
                                        // itself are placed inside this folder. relativePath only
                                        // advances after FolderProcess succeeds.
                                        folder = tFolder;
                                        relativePath = tFolder.RelativeUrl;
                                        counter++;
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // If an exception cuts the chain short, relativePath still points at the
                        // last level that succeeded. The file is then created there.
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.CreatingFolderLevelFailed, sourcePath, ex.Message);
                    }
                    #endregion

                    #region "Folder Url Creation"
                    try
                    {
                        // The item URL is built, logged, passed through GetValidName with false
                        // for non-folder naming, rebuilt, and logged again. Only the second form
                        // is used to create or fetch the remote item.
                        itemUrl = relativePath + VIO.Path.Separator2 + uploadFileName;
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.NewDocumentRperesentativePath, itemUrl);
                        uploadFileName = GetValidName(false, uploadFileName, itemUrl, relativePath);
                        itemUrl = relativePath + VIO.Path.Separator2 + uploadFileName;
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.NewDocumentNameDuplicated, itemUrl);
                        docLib = _list.GetOrCreateItem(uploadFileName, itemUrl, doesContainerCreated == false);
                        // itemDetails gathers everything FileProcess needs: paths, the remote
                        // object, tracker, size, metadata values, error-handling mode, parent
                        // folder and version.
                        itemDetails.SourcePath = sourcePath;
                        itemDetails.DestinationPath = destinationPath;
                        itemDetails.RelativePath = itemUrl;
                        itemDetails.EntryPath = entryPath;
                        itemDetails.EntryIndex = entryIndex;
                        itemDetails.RemoteObject = docLib;
                        itemDetails.Tracker = tracker;
                        itemDetails.Size = fileSize;
                        itemDetails.Values = metadataValue;
                        itemDetails.DoNotImportWithErrors = _isDonotImportWithError;
                        itemDetails.ParentFolder = folder;
                        itemDetails.IsEntry = isEntry;
                        itemDetails.DocumentVersion = docVersion;
                    }
                    catch (Exception ex)
                    {
                        // If this stage throws, itemDetails may be only partly filled and docLib
                        // may still be null. The copy stage below still runs.
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.DocumentFullUrlCreationFailed, sourcePath, ex.Message);
                    }
                    #endregion

                    #region "File copy to Share point"
                    try
                    {
                        //Copy file as item
                        bool isForContentType = false;
                        // By operator precedence, this is (mapping settings present with any
                        // column mapping or any non-None created/modified user, date or approval
                        // option) OR (a document content type with a Source) OR (a folder content
                        // type with a Source). The content-type tests apply even when
                        // _mappingSettings is null.
                        if (_mappingSettings != null && (_mappingSettings.ColumnMapping.Columns.Count > 0 || _mappingSettings.MetadataSettings.FileCreatedByOptions != SystemUserUpdateOptions.None ||
                            _mappingSettings.MetadataSettings.FileModifiedByOptions != SystemUserUpdateOptions.None || _mappingSettings.MetadataSettings.FileCreatedDateOptions != SystemDateUpdateOptions.None
                            || _mappingSettings.MetadataSettings.FileModifiedDateOptions != SystemDateUpdateOptions.None || _mappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.None) ||
                            (_taskSettings.DocumentContentType != null && !string.IsNullOrEmpty(_taskSettings.DocumentContentType.Source)
                                 || (_taskSettings.FolderContentType != null && !string.IsNullOrEmpty(_taskSettings.FolderContentType.Source))))
                        {
                            isForContentType = true;
                        }

                        // Timestamps around item processing are logged in AST.LongDateTimeFormat,
                        // so the cost of FileProcess can be read from the log.
                        ActiveErrorLogWriter.WriteToLog(AST.ItemProcessLogSource, AST.BeforeItemProcess, System.DateTime.Now.ToString(AST.LongDateTimeFormat));

                        // CanAllowPrepareMetadata is consulted only when content-type or mapping
                        // work, an import condition, or incremental migration is in effect;
                        // short-circuiting skips it otherwise. When it is consulted and returns
                        // false, the empty branch leaves the file unprocessed. Every other case
                        // runs FileProcess.
                        if ((isForContentType || _taskSettings.Rule.ApplyImportCondition || _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration) && !CanAllowPrepareMetadata(docLib, sourcePath, entryPath, entryIndex))
                        {
                        }
                        else
                        {
                            FileProcess(itemDetails);
                        }
                        ActiveErrorLogWriter.WriteToLog(AST.ItemProcessLogSource, AST.AfterItemProcess, System.DateTime.Now.ToString(AST.LongDateTimeFormat));
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.FileImportFromEFSToSPOFailed, sourcePath, ex.Message);
                    }
                    finally
                    {
                        // The finally block runs whether or not processing threw. When
                        // _isSetUploadLimit is set, it passes _actualUploadLimit back through
                        // _x64updater. Its own catch keeps a failure there away from the outer
                        // handler.
                        try
                        {
                            if (_isSetUploadLimit)
                                _x64updater.SetMaximumFileUploadLimit(_actualUploadLimit);
                        }
                        catch (Exception ex) { ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SetUploadLimitFailed, sourcePath, ex.Message); }
                    }
                    #endregion

                    #region "Capture set version"
                    try
                    {
                        // _docSetFolder is instance state read after each file. If it allows
                        // capture, or is flagged as a document-set import, a version is captured,
                        // with isLatest false for the import case, and its URL is stored in
                        // _lastCapturedFolder.
                        if (_docSetFolder != null)
                        {
                            if (_docSetFolder.DocSet.CanbeCaptured || _docSetFolder.DocSet.IsDocumentSetImportDocument)
                            {
                                bool isLatest = true;
                                string responnseMessage = string.Empty;
                                if (_docSetFolder.DocSet.IsDocumentSetImportDocument)
                                {
                                    isLatest = false;
                                }
                                _x64updater.CaptureDocumentSetVersion(_docSetFolder.DocSet, _docSetFolder.DocSet.CaptureVersion, _docSetFolder.RelativeUrl, isLatest, "", ref responnseMessage);
                                _lastCapturedFolder = _docSetFolder.RelativeUrl;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.CaptureDocumentSetVersionFailed, sourcePath, ex.Message);
                    }
                    #endregion
                }
                else if (VIO.Directory.Exists(sourcePath))
                {
                    // Cleared for each directory before its children run. The current value is
                    // later handed to every child file as doesContainerCreated; this method itself
                    // only assigns false to it.
                    _isNewFolderCreated = false;
                    // A directory already recorded on a reimport is not skipped, unlike a file. It
                    // loses taken-tracking, the system-folder check, name processing and the
                    // top-level metadata update, but its children are still traversed.
                    if (_isTaskReimport && _isTaskReimport && _entryAcitivityRows != null && _entryAcitivityRows.ContainsKey(sourcePath) && _entryAcitivityRows[sourcePath] > 0) {
                        canAllowMetadataUpdate = false;
                    }

                    // This CanProceed check logs and returns without changing
                    // _IsEvaluationExpired.
                    if (!CanProceed)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.FolderProceedFailed, ex.TaskProceedExistsErrorMessage, entryIndex);
                        return;
                    }
                    if (canAllowMetadataUpdate)
                    {
                        TrackItemsTakenActivityDetails(entryIndex, sourcePath, destinationPath, DateTime.Now);
                    }

                    string processedName = string.Empty;
                    string uploadFolderName = string.Empty;
                    string relativeUrl = string.Empty;
                    RemoteObjects.RemoteFolder tFolder = null;

                    #region "Check System Folder"
                    // The system-folder test runs only while metadata updates are allowed. When it
                    // matches, the folder is logged and none of its contents are imported.
                    try
                    {
                        //Check whether given source path is system folder
                        if (canAllowMetadataUpdate && VIO.Directory.IsSystemDirectory(sourcePath))
                        {
                            if (!VIO.Directory.IsSystemDirectory(sourcePath))
                            {
                                IncrementFolderIgnored(entryIndex, _list.Name, sourcePath, "", "");
                            }
                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, entryIndex, sourcePath, AST.SystemFolder);
                            return;
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.DirectoryInformationFailed, sourcePath, ex.Message);
                    }
                    #endregion

                    #region "Folder Name Duplicate Check"
                    try
                    {
                        // Trailing backslashes are trimmed before the name is taken, so
                        // C:\data\docs\ is passed as C:\data\docs. The final argument true
                        // requests folder metadata.
                        processedName = VIO.Directory.GetDirectoryName(sourcePath.TrimEnd('\\'));
                        metadataValue = RetrieveMetadataValues(sourcePath, entryPath, entryIndex, true);
                        if (canAllowMetadataUpdate)
                        {
                            // With metadata updates allowed, the name goes through
                            // GetUploadFolderName with the metadata and newName. Its last argument
                            // is false here, whereas level folders pass true. Otherwise the raw
                            // directory name is used.
                            uploadFolderName = GetUploadFolderName(sourcePath, processedName, newName, true,
                                        metadataValue, ref proceed, ref reason, false);
                        }
                        else
                        {
                            uploadFolderName = processedName;
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.UploadFolderNameFailed, sourcePath, ex.Message);
                    }
                    #endregion

                    #region "Check for folder level"
                    try
                    {
                        //Create folders for given folder levels
                        if (_taskType == _settings.ImportDocuments || _taskType == _settings.Import || _taskType == _settings.RepeatLastTask || _taskType == _settings.Reimport)
                        {
                            if (!string.IsNullOrEmpty(newFolder))
                            {
                                int counter = 1;
                                string[] folderLevels = newFolder.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                                foreach (string folderLevel in folderLevels)
                                {
                                    if (!string.IsNullOrWhiteSpace(folderLevel))
                                    {
                                        string folderName = GetUploadFolderName(sourcePath, folderLevel, string.Empty, true, null, ref proceed, ref reason, true);
                                        string parentUrl = relativePath;
                                        relativeUrl = relativePath + VIO.Path.Separator2 + folderName;

                                        folderName = GetValidName(true, folderName, relativeUrl, relativePath);

                                        relativeUrl = parentUrl + VIO.Path.Separator2 + folderName;

                                        RemoteObjects.RemoteFolder mFolder = _list.GetOrCreateFolder(folderName, relativeUrl, doesContainerCreated == false);
                                        FolderDetails FolderDetails = new FolderDetails();
                                        FolderDetails.SourcePath = sourcePath;
                                        FolderDetails.EntryPath = entryPath;
                                        FolderDetails.ParentFolder = folder;
                                        FolderDetails.ParentList = _list;
                                        FolderDetails.Folder = mFolder;
                                        FolderDetails.EntryIndex = entryIndex;
                                        FolderDetails.IsCreateAsDocumentSet = false;
                                        FolderDetails.IsNewFolder = true;
                                        FolderDetails.IsUpdateMetadata = false;
                                        if (FolderProcess(FolderDetails) == false)
                                        {
                                            tracker.Result = -32;
                                            tracker.Remarks = ex.FolderCreationFailedErrorMessage;
                                            if (_isTaskValidationRun)
                                            {
                                                tracker.Status = AST.FolderValidationFailed;
                                            }
                                            else
                                            {
                                                tracker.Status = AST.FolderCreationFailed;
                                            }
                                            IncrementFolderError(entryIndex, _list.Name, sourcePath, mFolder.Name, "");
                                            TrackProcess(tracker);
                                            return;
                                        }
                                        // The walk descends into the new level only during a
                                        // validation run, or when the level's content type is
                                        // absent or does not start with
                                        // CE.SPContentTypeId_DocumentSet. For "A/B" with A a
                                        // document set, B and this directory are created beside A
                                        // under the original relativePath.
                                        if (_isTaskValidationRun || mFolder.ContentType == null || (mFolder.ContentType != null && !mFolder.ContentType.StringValue.StartsWith(CE.SPContentTypeId_DocumentSet, StringComparison.InvariantCultureIgnoreCase)))
                                        {
                                            folder = mFolder;
                                            relativePath = mFolder.RelativeUrl;
                                        }
                                        counter++;
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.CreatingFolderLevelFailed, sourcePath, ex.Message);
                    }
                    #endregion

                    #region "Folder Url Creation"
                    // The directory's own folder goes under the last level reached. If this stage
                    // throws, tFolder stays null, and later steps that read it fail into their own
                    // catches.
                    try
                    {
                        relativeUrl = relativePath + VIO.Path.Separator2 + uploadFolderName;
                        uploadFolderName = GetValidName(true, uploadFolderName, relativeUrl, relativePath);
                        relativeUrl = relativePath + VIO.Path.Separator2 + uploadFolderName;
                        tFolder = _list.GetOrCreateFolder(uploadFolderName, relativeUrl, doesContainerCreated == false);
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.UploadFullNameFailed, sourcePath, ex.Message);
                    }
                    #endregion
                    try
                    {
                        #region "Diabling application of rules to folder level"
                        // When folder rules are not applied to every folder, the passed-in
                        // isGivenLevel is replaced. The new value comes from the entry path, this
                        // path and FolderRule.Level.
                        if (!_taskSettings.FolderRule.ApplyToAll)
                        {
                            isGivenLevel = IsGivenLevelFolderToApplyRules(sourceDetails.EntryPath, sourceDetails.SourcePath, _taskSettings.FolderRule.Level);
                        }
                        #endregion
                        // This gate covers everything that follows, including recursion. When it
                        // returns false, neither folder metadata nor any child file or folder is
                        // processed.
                        if (CanAllowPrepareMetadata(tFolder, sourcePath, entryPath, entryIndex, canAllowMetadataUpdate, details.IsEntry, isGivenLevel))
                        {
                            #region "Allow folder upload with metadata"
                            try
                            {
                                // The folder's metadata is applied only on a first import that
                                // creates a top-level folder. If the list's BaseType compares
                                // above SPClient.BaseType.Unused, the document-set choice comes
                                // from details; otherwise it is forced to true.
                                if (canAllowMetadataUpdate && createTopLevelFolder)
                                {
                                    FolderDetails FolderDetails = new FolderDetails();
                                    FolderDetails.SourcePath = sourcePath;
                                    FolderDetails.EntryPath = entryPath;
                                    FolderDetails.ParentFolder = folder;
                                    FolderDetails.ParentList = _list;
                                    FolderDetails.Folder = tFolder;
                                    FolderDetails.EntryIndex = entryIndex;
                                    if (tFolder.Library.ClientList.BaseType > SPClient.BaseType.Unused)
                                    {
                                        FolderDetails.IsCreateAsDocumentSet = details.CanAllowDocumentSet;
                                    }
                                    else
                                    {
                                        FolderDetails.IsCreateAsDocumentSet = true;
                                    }
                                    FolderDetails.IsNewFolder = false;
                                    FolderDetails.IsUpdateMetadata = true;
                                    FolderDetails.MetadaValues = metadataValue;
                                    FolderDetails.IsEntry = isEntry;
                                    // A failure here returns before any child is traversed,
                                    // without a tracker entry. On success, tFolder is read back
                                    // from FolderDetails, so any folder FolderProcess stored there
                                    // is the one used from here on.
                                    if (FolderProcess(FolderDetails) == false)
                                    {
                                        return;
                                    }
                                    tFolder = FolderDetails.Folder;
                                }
                                // Reset after the metadata step, whether or not the step ran.
                                _isdocumentset = false;
                            }

                            catch (Exception ex)
                            {
                                ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.FolderUploadFailed, sourcePath, ex.Message);
                            }
                            #endregion

                            #region "Sub Folders and File Upload - Recursion"

                            #region "Sub files and folder traverse"
                            try
                            {
                                //Get Files and any relative folder if nothing is given
                                if (folderImportOption == default(FolderTraversalOption) || folderImportOption == FolderTraversalOption.FilesOnly || folderImportOption == FolderTraversalOption.TopLevelFilesOnly)
                                {
                                    string[] files = null;
                                    string parentPath = string.Empty;
                                    try
                                    {
                                        // Paths past the length limit go straight to
                                        // VIO.File.GetFiles. If the standard call throws
                                        // PathTooLongException, SecurityException or
                                        // UnauthorizedAccessException, the same fallback runs and
                                        // a long-path note is logged. Any other exception leaves
                                        // files null, the loop below then throws, and the outer
                                        // catch skips the reimport pass as well.
                                        if (!VIO.Directory.IsExitsPathMaxLimit(sourcePath))
                                        {
                                            files = System.IO.Directory.GetFiles(sourcePath);
                                        }
                                        else
                                        {
                                            long size = 0;
                                            files = VIO.File.GetFiles(sourcePath, System.IO.SearchOption.TopDirectoryOnly, true, out size).ToArray();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        if (ex is PathTooLongException || ex is SecurityException || ex is UnauthorizedAccessException)
                                        {
                                            long size = 0;
                                            files = VIO.File.GetFiles(sourcePath, System.IO.SearchOption.TopDirectoryOnly, true, out size).ToArray();
                                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SubFileTraversalIncompleted, AST.EnableLongPath, sourcePath, ex.Message);
                                        }
                                        else
                                        {
                                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SubFileTraversalIncompleted, sourcePath, ex.Message);
                                        }
                                    }
                                    // Files go into the new folder when a top-level folder is
                                    // created, and otherwise straight into the parent path.
                                    if (createTopLevelFolder)
                                    {
                                        parentPath = tFolder.RelativeUrl;
                                    }
                                    else
                                    {
                                        parentPath = relativePath;
                                    }
                                    // Each child file receives the same entry path, index and
                                    // traversal option. IsCreateTopLevelFolder is false only for
                                    // FilesOnly, and the parent folder passed on is folder rather
                                    // than tFolder. ClearFilePropertyContainers runs after each
                                    // call to release the containers that the child's
                                    // CreateInstanceForFilePropertyContainers set up.
                                    foreach (string file in files)
                                    {
                                        SourceItemDetails childDetails = new SourceItemDetails();
                                        childDetails.SourcePath = file;
                                        childDetails.DestinationPath = destinationPath;
                                        childDetails.EntryPath = entryPath;
                                        childDetails.IsCreateTopLevelFolder = folderImportOption == FolderTraversalOption.FilesOnly ? false : true; ;
                                        childDetails.EntryIndex = entryIndex;
                                        childDetails.RelativePath = parentPath;
                                        childDetails.FolderImportOption = folderImportOption;
                                        childDetails.ParentFolder = folder;
                                        childDetails.IsEntry = false;
                                        _isSubfile = true;
                                        ImportProcess(childDetails, isGivenLevel, _isNewFolderCreated);
                                        ClearFilePropertyContainers();
                                    }


                                    // On reimport, files marked ImportFinished that sit directly
                                    // in this directory are dispatched again. For C:\d, the key
                                    // C:\d\x.txt leaves "x.txt" after the slicing and is included,
                                    // while C:\d\s\y.txt leaves "s\y.txt", which contains a
                                    // backslash, and is excluded. ToArray snapshots the keys, so
                                    // recursive calls cannot disturb this loop.
                                    if (_isTaskReimport)
                                    {
                                        try
                                        {
                                            foreach (string filePath in _entryAcitivityRows.Where((entry) => entry.Value == (int)Importing.ProcessManagement.FileStatus.ImportFinished && entry.Key.StartsWith(sourcePath.TrimEnd('\\') + @"\", StringComparison.InvariantCultureIgnoreCase) && !entry.Key.Remove(0, sourcePath.Length).Trim().Substring(1).Contains(@"\")).Select(entry => entry.Key).ToArray())
                                            {
                                                SourceItemDetails childDetails = new SourceItemDetails();
                                                childDetails.SourcePath = filePath;
                                                childDetails.DestinationPath = destinationPath;
                                                childDetails.EntryPath = entryPath;
                                                childDetails.IsCreateTopLevelFolder = folderImportOption == FolderTraversalOption.FilesOnly ? false : true;
                                                childDetails.EntryIndex = entryIndex;
                                                childDetails.RelativePath = parentPath;
                                                childDetails.FolderImportOption = folderImportOption;
                                                childDetails.ParentFolder = folder;
                                                childDetails.IsEntry = false;
                                                ImportProcess(childDetails, isGivenLevel, _isNewFolderCreated);
                                                ClearFilePropertyContainers();
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.ReImportFilesFailed, sourcePath, ex.Message);
                                        }
                                    }


                                }
                            }
                            catch (Exception ex)
                            {
                                ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SubFileProcessFailed, sourcePath, ex.Message);
                            }
                            #endregion

                            #region "Sub folders and file recursion"
                            try
                            {
                                // Subdirectories are walked for FoldersOnly, FilesOnly and the
                                // default value. TopLevelFilesOnly stops after this directory's
                                // files.
                                if (folderImportOption == FolderTraversalOption.FoldersOnly || folderImportOption == FolderTraversalOption.FilesOnly || folderImportOption == default(FolderTraversalOption))
                                {
                                    string parentPath = string.Empty;
                                    bool canAllowDocSetToFolder = true;
                                    string[] directories = null;
                                    try
                                    {
                                        // Enumeration mirrors the file listing: the long-path
                                        // branch and the three listed exception types fall back to
                                        // VIO.Directory.GetFolders. Other failures leave
                                        // directories null, which is then caught by the
                                        // surrounding handler.
                                        if (!VIO.Directory.IsExitsPathMaxLimit(sourcePath))
                                        {
                                            directories = System.IO.Directory.GetDirectories(sourcePath);
                                        }
                                        else
                                        {
                                            directories = VIO.Directory.GetFolders(sourcePath, System.IO.SearchOption.TopDirectoryOnly, true).ToArray();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        if (ex is PathTooLongException || ex is SecurityException || ex is UnauthorizedAccessException)
                                        {
                                            directories = VIO.Directory.GetFolders(sourcePath, System.IO.SearchOption.TopDirectoryOnly, true).ToArray();
                                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SubFolderTraversalIncompleted, AST.EnableLongPath, sourcePath, ex.Message);
                                        }
                                        else
                                        {
                                            ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SubFolderTraversalIncompleted, sourcePath, ex.Message);
                                        }
                                    }
                                    // During validation, subfolders follow createTopLevelFolder
                                    // alone. In a real run, they go inside tFolder unless it is,
                                    // or is typed through _folderCType as, a document set; in that
                                    // case they go beside it under relativePath.
                                    if (_isTaskValidationRun)
                                    {
                                        if (createTopLevelFolder)
                                        {
                                            parentPath = tFolder.RelativeUrl;
                                        }
                                        else
                                        {
                                            parentPath = relativePath;
                                        }
                                    }
                                    else
                                    {
                                        if (createTopLevelFolder)
                                        {
                                            if (tFolder.ContentType == null)
                                            {
                                                if (_folderCType == null)
                                                {
                                                    parentPath = tFolder.RelativeUrl;
                                                }
                                                else
                                                {
                                                    if (!_folderCType.StringId.StartsWith(CE.SPContentTypeId_DocumentSet, StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        parentPath = tFolder.RelativeUrl;
                                                    }
                                                    else
                                                    {
                                                        parentPath = relativePath;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                if (!tFolder.ContentType.StringValue.StartsWith(CE.SPContentTypeId_DocumentSet, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    parentPath = tFolder.RelativeUrl;
                                                }
                                                else
                                                {
                                                    // The exception to that rule is a document set in a
                                                    // list whose BaseType compares above Unused. There,
                                                    // subfolders go inside it but may not become
                                                    // document sets themselves.
                                                    if (tFolder.ContentType.StringValue.StartsWith(CE.SPContentTypeId_DocumentSet, StringComparison.InvariantCultureIgnoreCase) && tFolder.Library.ClientList.BaseType > SPClient.BaseType.Unused)
                                                    {
                                                        parentPath = tFolder.RelativeUrl;
                                                        canAllowDocSetToFolder = false;
                                                    }
                                                    else
                                                    {
                                                        parentPath = relativePath;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            parentPath = relativePath;
                                        }
                                    }
                                    // Children of the entry directory keep isGivenLevel. Below a
                                    // non-entry directory it is cleared, so deeper children
                                    // receive false unless the FolderRule check recomputes it.
                                    if (!details.IsEntry && isGivenLevel)
                                    {
                                        isGivenLevel = false;
                                    }

                                    // Once a parent disallows document sets, every descendant
                                    // inherits false. Subfolders pass false as
                                    // doesContainerCreated. _isSubFolder is set again before each
                                    // call because a nested call resets it to false when it
                                    // finishes.
                                    foreach (string directory in directories)
                                    {
                                        SourceItemDetails childDetails = new SourceItemDetails();
                                        childDetails.SourcePath = directory;
                                        childDetails.DestinationPath = destinationPath;
                                        childDetails.EntryPath = entryPath;
                                        childDetails.IsCreateTopLevelFolder = folderImportOption == FolderTraversalOption.FilesOnly ? false : true;
                                        childDetails.EntryIndex = entryIndex;
                                        childDetails.RelativePath = parentPath;
                                        childDetails.CanAllowDocumentSet = details.CanAllowDocumentSet == false ? false : canAllowDocSetToFolder;
                                        childDetails.FolderImportOption = folderImportOption;
                                        childDetails.ParentFolder = folder;
                                        childDetails.IsEntry = false;
                                        _isSubFolder = true;
                                        ImportProcess(childDetails, isGivenLevel, false);
                                        ClearFilePropertyContainers();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.SubFolderProcessFailed, sourcePath, ex.Message);
                            }
                            #endregion

                            // After all children are in, a version is captured for this folder
                            // when _folderCType is a document-set type and the folder allows
                            // capture or is marked as an import. isLatest is the inverse of
                            // IsDocumentSetImportDocument.
                            try
                            {
                                string responseMessage = string.Empty;
                                if (_folderCType != null && _folderCType.StringId.StartsWith(CE.SPContentTypeId_DocumentSet, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (tFolder.DocSet.CanbeCaptured || tFolder.DocSet.IsDocumentSetImportDocument)
                                    {
                                        _x64updater.CaptureDocumentSetVersion(tFolder.DocSet, tFolder.DocSet.CaptureVersion, tFolder.RelativeUrl, tFolder.DocSet.IsDocumentSetImportDocument ? false : true, "", ref responseMessage);
                                        _lastCapturedFolder = tFolder.RelativeUrl;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.CaptureDocumentSetVersionFailed, sourcePath, ex.Message);
                            }
                            // These flags are cleared when this directory finishes. A parent that
                            // continues with more children starts again from false.
                            _isSubFolder = false;
                            _isFolderOverWrite = false;

                            #endregion
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.FolderImportFailed, sourcePath, ex.Message);
                    }
                }
                else if (string.IsNullOrEmpty(sourcePath.Trim()))
                {
                    try
                    {
                        //Create folders for given folder levels
                        if (_taskType == _settings.ImportDocuments || _taskType == _settings.Import || _taskType == _settings.RepeatLastTask || _taskType == _settings.Reimport)
                        {
                            if (!string.IsNullOrEmpty(newFolder))
                            {
                                string[] folderLevels = newFolder.Split(new[] { '/' });
                                bool createDocumentSet = false;
                                bool canAllowMetadata = false;
                                int counter = 1;
                                foreach (string folderLevel in folderLevels)
                                {
                                    createDocumentSet = false;
                                    canAllowMetadata = true;
                                    if (counter == folderLevels.Count())
                                    {
                                        createDocumentSet = true;
                                    }
                                    string folderName = GetUploadFolderName(sourcePath, folderLevel, string.Empty, true, null, ref proceed, ref reason, true);
                                    string parentUrl = relativePath;
                                    string relativeUrl = relativePath + VIO.Path.Separator2 + folderName;
                                    folderName = GetValidName(true, folderName, relativeUrl, relativePath);
                                    relativeUrl = parentUrl + VIO.Path.Separator2 + folderName;

                                    RemoteObjects.RemoteFolder mFolder = _list.GetOrCreateFolder(folderName, relativeUrl, doesContainerCreated == false);

                                    metadataValue = RetrieveMetadataValues(sourcePath, entryPath, entryIndex, true);
                                    FolderDetails FolderDetails = new FolderDetails();
                                    FolderDetails.SourcePath = sourcePath;
                                    FolderDetails.EntryPath = entryPath;
                                    FolderDetails.ParentFolder = folder;
                                    FolderDetails.ParentList = _list;
                                    FolderDetails.Folder = mFolder;
                                    FolderDetails.EntryIndex = entryIndex;
                                    FolderDetails.IsCreateAsDocumentSet = createDocumentSet;
                                    FolderDetails.IsNewFolder = true;
                                    FolderDetails.IsUpdateMetadata = canAllowMetadata;
                                    FolderDetails.MetadaValues = metadataValue;


                                    // A failed level ends the chain without a tracker entry.
                                    // relativePath advances but folder does not, so each level is
                                    // given the original parent folder.
                                    if (FolderProcess(FolderDetails) == false)
                                    {
                                        return;
                                    }
                                    relativePath = mFolder.RelativeUrl;
                                    counter++;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, AST.EmptySourceFolderCreationFailed, sourcePath, ex.Message);
                    }
                }
                else
                {
                    // A path that is neither a file, a directory nor blank is recorded with result
                    // -100. The same message is used in both run modes, only the status differs,
                    // and _inputErrors goes up by one.
                    tracker.EntryIndex = entryIndex;
                    tracker.SourcePath = sourcePath;
                    tracker.DestinationPath = destinationPath;
                    tracker.Result = -100;
                    if (_isTaskValidationRun)
                    {
                        status = AST.SourceValidationFailed;
                        message = AST.DoesNotExistFRValidation;
                    }
                    else
                    {
                        status = AST.FileImportFailed;
                        message = AST.DoesNotExistFRValidation;
                    }
                    tracker.Status = status;
                    tracker.Remarks = message;
                    tracker.ActivtyDate = System.DateTime.Now;
                    _inputErrors = _inputErrors + 1;
                    TrackProcess(tracker);
                }
            }
            catch (Exception ex)
            {
                // This catches anything the stage handlers let through. The log entry omits
                // entryIndex. Because recursion happens inside the stage handlers, a child's
                // exception is normally logged by the child's own handlers.
                ActiveErrorLogWriter.WriteToLog(AST.FileImportLogSource, AST.FileImportLogCategory, sourcePath, ex.Message);
            }
        }
    }
}

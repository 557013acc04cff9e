/*
 * Decides how each source folder and each task row feed a folder import. CanAllowPrepareMetadata
 * checks a target folder's URL for name and length problems. When the task's folder rule applies
 * at that folder's depth, it builds a rule row from the folder's stored metadata and file-system
 * times, evaluates it, and logs any rejected or ignored folder through TrackProcess and the folder
 * counters. IsGivenLevelFolderToApplyRules and GetLevel measure depth by comparing
 * backslash-separated segment counts of an entry path and an importing path.
 * SourceRetrievalProcess turns one task row into a SourceItemDetails. For cloud import rows it
 * stores the traversal option and top-level-folder choice in fields that later cloud metadata and
 * next-part rows read back, so those rows depend on an earlier import row having set them, or else
 * get the field defaults.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.Dockit.Importing.ContentDatabase;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Model.IO;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.FileSystem;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Cloud;
using Pelvera.XPlica.Exporting.Cloud.ProcessManagement;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// When true, the logging branches below pick validation-run statuses and copy the status
        /// into Remarks. When false, they use the skipped statuses and leave Remarks as set
        /// elsewhere.
        /// </summary>
        private bool _isTaskValidationRun = false;
        /// <summary>
        /// Looked up by list id, case-insensitively, in SourceRetrievalProcess; when it is empty or
        /// lacks the id, a fresh remote updater is built.
        /// </summary>
        private Dictionary<string, ListDetailsCache> _runnerListDetails = new Dictionary<string, ListDetailsCache>();
        /// <summary>
        /// CanAllowPrepareMetadata creates its rule row from this table. While it is null no row is
        /// created, and a null row is what reaches ValidateMetadataRule.
        /// </summary>
        private DataTable _folderMetadataRuleTable;
        private TaskSettings _taskSettings;
        /// <summary>
        /// Passed unchanged to every SPRequestManager created in SourceRetrievalProcess.
        /// </summary>
        private StsProvider _provider = StsProvider.Default;
        /// <summary>
        /// Holds the remote updater for the list whose ids are being resolved. It is disposed and
        /// replaced when a row names a list not in the cache, and set to null when building or
        /// querying it fails, so no lookup happens until a later row builds another.
        /// </summary>
        private XPlica.Exporting.SOM.SPMetadataRemoteUpdater _x64updater = null;
        /// <summary>
        /// Written by cloud import rows and read back by cloud metadata and next-part rows; keeps
        /// this default of true until an import row overwrites it.
        /// </summary>
        private bool _createTopLevelFolder = true;
        /// <summary>
        /// Overwritten by every cloud row that reaches the traversal step, both import and metadata
        /// types.
        /// </summary>
        private FolderTraversalOption _folderOption = FolderTraversalOption.TopFolderOnly;
        /// <summary>
        /// Counts task rows rejected in SourceRetrievalProcess because their destination URL is
        /// empty.
        /// </summary>
        private int _inputErrors = 0;

        /// <summary>
        /// Returns whether a folder may be imported. Ineligible input is allowed with no checks. An
        /// invalid name is logged, counted as a folder error and refused. An over-long URL is
        /// logged and counted but still allowed. A folder outside the rule's scope is allowed, and
        /// one inside it gets the rule outcome combined with ImportIfRuleSatisfied. An exception is
        /// logged, and the current canAllowImport is returned, which is false unless a success
        /// branch had already set it.
        /// </summary>
        private bool CanAllowPrepareMetadata(RemoteFolder folderItem, string sourceFolderPath, string sourcePath,
            int entryIndex, bool isElligibleForImport, bool IsSourceEntry, bool isGivenLevel)
        {
            bool canAllowImport = false;
            RemoteFolder spLibrary = null;
            bool canProceedWithEscapeChars = false;
            DataRow metadatarulRow = null;
            ActivityLogData activityLogData = new ActivityLogData();
            int lEntryIndex = entryIndex;
            string lSourceFolderPath = sourceFolderPath;
            string lSourcePath = sourcePath;
            activityLogData.IsEntry = IsSourceEntry;
            try
            {

                if (isElligibleForImport)
                {
                    spLibrary = folderItem;
                    // At compatibility level 16 or above, the escape-character flag passed to
                    // IsValidFileName is true; below 16 it stays false.
                    if (spLibrary.MetadataReader.CompatibilityLevel >= 16)
                    {
                        canProceedWithEscapeChars = true;
                    }

                    activityLogData.SourcePath = lSourceFolderPath;
                    activityLogData.DestinationPath = spLibrary.FolderUrl;
                    activityLogData.EntryIndex = entryIndex;

                    // The network-availability result feeds both this name check and the length
                    // check below, and in the length check it also picks which remark is logged.
                    if (!IsValidFileName(spLibrary.FolderUrl, spLibrary.MetadataReader.RequestManager.IsNetworkConnectionAvailable(),
                        canProceedWithEscapeChars))
                    {
                        #region 'Invalid Folder Name'

                        activityLogData.ActivtyDate = DateTime.Now;
                        activityLogData.Result = (int)FileTransferStatusCode.InvalidFilename;
                        activityLogData.Remarks = FileTransferStatusResult.InvalidFilename;
                        // During a validation run the entry is logged with the in-progress status;
                        // in a real run it is logged as skipped.
                        if (_isTaskValidationRun == true)
                        {
                            activityLogData.Status = FileTransferStatusResult.MetadataImportProgress;
                        }
                        else
                        {
                            activityLogData.Status = FileTransferStatusResult.SkippedMetadataImport;
                        }

                        TrackProcess(activityLogData);
                        IncrementFolderError(lEntryIndex, spLibrary.FolderLeafName, lSourceFolderPath, spLibrary.FolderUrl, activityLogData.Remarks);
                        // Returning false here means neither the length check nor the folder rule
                        // is evaluated for an invalid name.
                        return false;

                        #endregion
                    }

                    if (!IsValidLength(spLibrary.FolderUrl, spLibrary.MetadataReader.RequestManager.IsNetworkConnectionAvailable()))
                    {
                        #region 'Lengthy Folder Check'

                        activityLogData.Result = (int)FileTransferStatusCode.LengthyFilename;
                        activityLogData.ActivtyDate = DateTime.Now;
                        if (_isTaskValidationRun == true)
                        {
                            activityLogData.Status = FileTransferStatusResult.LengthyFilenameMetadataImport;
                        }
                        else
                        {
                            activityLogData.Status = FileTransferStatusResult.LengthyFilenameSkippedMetadataImport;
                        }
                        // The remark depends on whether the target is SharePoint Online.
                        if (spLibrary.MetadataReader.RequestManager.IsNetworkConnectionAvailable())
                        {
                            activityLogData.Remarks = FileTransferStatusResult.LengthyFilenameLimitedMetadataSystem;
                        }
                        else
                        {
                            activityLogData.Remarks = FileTransferStatusResult.LengthyFilenameLimitedMetadataNetwork;
                        }

                        TrackProcess(activityLogData);
                        IncrementFolderError(lEntryIndex, spLibrary.FolderLeafName, lSourceFolderPath, spLibrary.FolderUrl, activityLogData.Remarks);
                        // Unlike the invalid-name case this returns true: the error is tracked and
                        // counted, yet the caller may still import, and the folder rule below is
                        // not evaluated.
                        return true;

                        #endregion
                    }

                    // The rule is used only when import conditions are on and either apply to
                    // every level or isGivenLevel is true (computed from
                    // IsGivenLevelFolderToApplyRules by the caller); otherwise the else branch
                    // allows the folder outright.
                    if (_taskSettings.FolderRule.ApplyImportCondition == true && ((_taskSettings.FolderRule.ApplyToAll == true) || (isGivenLevel)))
                    {
                        // Called for every folder that falls inside the rule's scope, before the
                        // rule row is created or the condition query is tested.
                        PrepareMetadataRule(spLibrary, lSourceFolderPath);

                        MetadataRuleValidationResult resultOfValidation;
                        string remarks;

                        if (_folderMetadataRuleTable != null)
                        {
                            metadatarulRow = _folderMetadataRuleTable.NewRow();
                            // The blank row from NewRow is filled by
                            // CopyMetadataRowIntoMetadataRuleRow and replaced by its return value;
                            // the row is never added to the table here.
                            metadatarulRow = CopyMetadataRowIntoMetadataRuleRow(RetrieveMetadataRow(lSourceFolderPath, lSourcePath, lEntryIndex, true), metadatarulRow, true);

                            // Metadata and quick-import next-part tasks skip the file-system
                            // defaults, so their rule row carries only the copied metadata values.
                            if (_taskType != TaskTypes.MetadataTask && _taskType != TaskTypes.QuickImportNextPart)
                            {
                                System.IO.DirectoryInfo dir = null;
                                bool isLongPath = false;
                                try
                                {
                                    // DirectoryInfo can throw PathTooLongException; that case is
                                    // flagged for the alternate IO helpers below. Any other
                                    // exception is logged and leaves dir null, so the default copy
                                    // that follows throws and is logged by its own catch, leaving
                                    // the row without defaults.
                                    dir = new System.IO.DirectoryInfo(lSourceFolderPath);
                                }
                                catch (PathTooLongException)
                                {
                                    isLongPath = true;
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName, Pelvera.Dockit.Importing.ProcessManagement.StringResource.CanAllowPrepareMetadata, Pelvera.Dockit.Importing.ProcessManagement.StringResource.LongPath, Pelvera.Dockit.Importing.ProcessManagement.StringResource.CanAllowPrepareMetadataLongPathError, ex.Message);
                                }
                                try
                                {
                                    if (isLongPath)
                                    {
                                        // In the long-path branch the extension is passed empty,
                                        // the times come from the model IO File helper, and
                                        // directoryName fills the slot that the short-path branch
                                        // fills with dir.Name.
                                        string directoryName = Pelvera.Dockit.Importing.Model.IO.Directory.GetDirectoryName(lSourceFolderPath.TrimEnd('\\'));
                                        FileContentProperties fileProperty = Pelvera.Dockit.Importing.Model.IO.File.GetFileProperties(lSourceFolderPath);
                                        metadatarulRow = CopyDefaultValueIntoMetadataRuleRow(fileProperty.CreationTime, fileProperty.LastWriteTime, fileProperty.LastAccessTime, "", 0, directoryName, true, metadatarulRow);
                                    }
                                    else
                                    {
                                        // For a DirectoryInfo, Extension is whatever follows the
                                        // last dot in the folder name, or empty; the remaining 0
                                        // and true arguments match the long-path branch.
                                        metadatarulRow = CopyDefaultValueIntoMetadataRuleRow(dir.CreationTime, dir.LastWriteTime, dir.LastAccessTime, dir.Extension, 0, dir.Name, true, metadatarulRow);
                                    }

                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName, Pelvera.Dockit.Importing.ProcessManagement.StringResource.CanAllowPrepareMetadata, Pelvera.Dockit.Importing.ProcessManagement.StringResource.LongPath, ex.Message);
                                }
                            }
                        }

                        // Reset before evaluation. If no condition query is set, this value is
                        // never consulted, because the folder is allowed outright.
                        resultOfValidation = MetadataRuleValidationResult.ErrorOccurred;
                        remarks = string.Empty;

                        // ApplyImportCondition is already true inside this block, so the deciding
                        // test is a non-empty _folderImportConditionQuery; without a query every
                        // folder in scope passes.
                        if (_taskSettings.FolderRule.ApplyImportCondition && !(string.IsNullOrEmpty(_folderImportConditionQuery)))
                        {
                            resultOfValidation = ValidateMetadataRule(metadatarulRow, true, out remarks);

                            // Worked cases: Satisfied with ImportIfRuleSatisfied true imports;
                            // NotSatisfied with it false imports. Satisfied with false, or
                            // NotSatisfied with true, leaves canAllowImport false, and the folder
                            // is logged as ignored below.
                            if (resultOfValidation == MetadataRuleValidationResult.Satisfied)
                            {
                                if (_taskSettings.FolderRule.ImportIfRuleSatisfied == true)
                                {
                                    canAllowImport = true;
                                }
                            }
                            else if (resultOfValidation == MetadataRuleValidationResult.NotSatisfied)
                            {
                                if (_taskSettings.FolderRule.ImportIfRuleSatisfied == false)
                                {
                                    canAllowImport = true;
                                }
                            }
                            else if (resultOfValidation == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                // An evaluation error never allows import, whatever
                                // ImportIfRuleSatisfied says, and it is logged with the remarks
                                // returned by ValidateMetadataRule.
                                canAllowImport = false;
                            }
                        }
                        else
                        {
                            canAllowImport = true;
                        }

                        if (!canAllowImport)
                        {
                            // Evaluation errors count toward the folder error counter; rule
                            // mismatches count toward the ignored counter instead.
                            if (resultOfValidation == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                activityLogData.ActivtyDate = DateTime.Now;
                                activityLogData.Result = (int)FileTransferStatusCode.EvalMetadataRuleTableError;
                                activityLogData.Status = FileTransferStatusResult.EvalMetadataRuleTableError;
                                activityLogData.Remarks = remarks;
                                TrackProcess(activityLogData);
                                IncrementFolderError(lEntryIndex, spLibrary.FolderLeafName, lSourceFolderPath, spLibrary.FolderUrl, activityLogData.Remarks);
                            }
                            else
                            {
                                activityLogData.Result = (int)FileTransferStatusCode.IgnoredBasedOnRule;
                                activityLogData.ActivtyDate = DateTime.Now;

                                if (_taskSettings.Rule.ImportIfRuleSatisfied == true)
                                {
                                    activityLogData.Status = FileTransferStatusResult.IgnoredBasedOnRule;
                                    // Both branches set the same status; Remarks is filled only in
                                    // a validation run and is not otherwise assigned here.
                                    if (_isTaskValidationRun)
                                    {
                                        activityLogData.Remarks = activityLogData.Status;
                                    }
                                }
                                else
                                {
                                    activityLogData.Status = FileTransferStatusResult.IgnoredBasedOnRule;
                                    if (_isTaskValidationRun)
                                    {
                                        activityLogData.Remarks = activityLogData.Status;
                                    }
                                }
                                TrackProcess(activityLogData);
                                IncrementFolderIgnored(lEntryIndex, spLibrary.FolderLeafName, lSourceFolderPath, spLibrary.FolderUrl, activityLogData.Remarks);

                            }
                        }
                    }
                    else
                    {
                        canAllowImport = true;
                    }
                }

                else
                {
                    #region 'Ineligible File Name'

                    // Folders not eligible for import are passed through as allowed, with no
                    // logging and no name, length or rule checks.
                    canAllowImport = true;
                    #endregion
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                     Pelvera.Dockit.Importing.ProcessManagement.StringResource.CanAllowPrepareMetadata,
                     Pelvera.Dockit.Importing.ProcessManagement.StringResource.ExceptionMessage, ex.Message);
            }

            return canAllowImport;
        }

        /// <summary>
        /// Level 1 means any path with as many backslash segments as the entry path; level n means
        /// exactly n-1 more segments. Example: entry C:\A\B has 3 segments, so level 3 matches
        /// C:\A\B\X\Y (5 = 3 + 2). A trailing backslash adds an empty segment, so both paths must
        /// be written the same way. A level below 1, or a null path that throws, returns false.
        /// </summary>
        private bool IsGivenLevelFolderToApplyRules(string entryPath, string ImportingPath, int Level)
        {
            try
            {
                if (Level >= 1)
                {
                    int entryFolderPathsLength = entryPath.Split('\\').Length;
                    string[] folderpath = ImportingPath.Split('\\');
                    int importingPathCount = folderpath.Length;
                    if ((folderpath.Length == entryFolderPathsLength) && (Level == 1))
                    {
                        return true;
                    }
                    else if ((importingPathCount > entryFolderPathsLength) && (importingPathCount == (entryFolderPathsLength + (Level - 1))))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }

                return false;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ApplicationName, StringResourceSID.IsGivenLevelFolderToApplyRules, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Returns depth below the entry path as a string: equal segment counts give
        /// StringResource.ZeroString, and a deeper path gives the difference, e.g. 3 and 5 segments
        /// give "2". A shallower path or an exception gives StringResource.EmptyString. A result of
        /// n corresponds to Level n+1 in IsGivenLevelFolderToApplyRules.
        /// </summary>
        private string GetLevel(string entryPath, string ImportingPath)
        {
            try
            {
                int entryFolderPathsLength = entryPath.Split('\\').Length;
                string[] folderpath = ImportingPath.Split('\\');
                int importingPathCount = folderpath.Length;
                if (folderpath.Length == entryFolderPathsLength)
                {
                    return StringResource.ZeroString;
                }
                else if (importingPathCount > entryFolderPathsLength)
                {
                    return (importingPathCount - entryFolderPathsLength).ToString();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ApplicationName, StringResourceSID.GetLevel, ex.Message);
            }

            return StringResource.EmptyString;
        }

        /// <summary>
        /// Reads one task row in three stages, each with its own catch: source, destination and
        /// cloud options; resolving a pipe-form destination; and reading rename and metadata
        /// columns. A failure in one stage is logged and later stages run on the values gathered so
        /// far. Returns false only for an empty destination or an exception reaching the outer
        /// catch; in both cases item is left unchanged.
        /// </summary>
        private bool SourceRetrievalProcess(DataRow row, ref SourceItemDetails item)
        {
            bool isCreateTopLevelFolder = false;
            string sourcePath = string.Empty;
            string destinationPath = string.Empty;
            string entryPath = string.Empty;
            string listID = string.Empty;
            string listTitle = string.Empty;
            string newName = string.Empty;
            string newFolderName = string.Empty;
            string linkName = string.Empty;
            string docVersion = string.Empty;
            // Only the cloud branches reassign this, so every other task type reports
            // AllFilesAndFolders.
            FolderTraversalOption folderImportOption = FolderTraversalOption.AllFilesAndFolders;

            // Changed only by the local metadata and next-part branch, from the suffix on the
            // destination URL.
            FolderOption folderUpdateOption = FolderOption.UpdateTopFolderOnly;
            DataRow sRow = row;
            SourceItemDetails sourceItemDetails = null;
            ActivityLogData activityLogData = new ActivityLogData();
            try
            {

                sourceItemDetails = item;
                try
                {
                    #region 'Source Retrieval'

                    if (sRow.Table.Columns.Contains(StringResource.SourcePathColumnName))
                    {
                        // A DBNull value becomes an empty string, and a missing column also leaves
                        // sourcePath empty.
                        sourcePath = System.DBNull.Value.Equals(sRow[StringResource.SourcePathColumnName]) ? "" : sRow[StringResource.SourcePathColumnName].ToString();
                    }

                    #endregion

                    #region 'Destination Retrieval'

                    if (sRow.Table.Columns.Contains(StringResource.DestinationUrlColumnName))
                    {
                        destinationPath = System.DBNull.Value.Equals(sRow[StringResource.DestinationUrlColumnName]) ? "" : sRow[StringResource.DestinationUrlColumnName].ToString();
                    }

                    // An empty destination ends the row: it is logged, counted in _inputErrors,
                    // tracked as ExceptionOccurred, and false is returned before _entryPath or any
                    // cloud field is changed.
                    if (string.IsNullOrEmpty(destinationPath))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ApplicationName, Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval,
                            Pelvera.Dockit.Importing.ProcessManagement.StringResource.DestinationUrlEmptied);
                        activityLogData.EntryIndex = sourceItemDetails.EntryIndex;
                        activityLogData.SourcePath = sourcePath;
                        activityLogData.DestinationPath = destinationPath;
                        activityLogData.Result = (int)FileTransferStatusCode.ExceptionOccurred;
                        string status = string.Empty;
                        string remarks = string.Empty;
                        // Remarks is set only during a validation run; a real run logs an empty
                        // remark.
                        if (_isTaskValidationRun == true)
                        {
                            status = FileTransferStatusResult.SourceRetrievalException;
                            remarks = FileTransferStatusResult.SourceRetrievalException;
                        }
                        else
                        {
                            status = FileTransferStatusResult.SourceRetrievalException;
                        }
                        activityLogData.Status = status;
                        activityLogData.Remarks = remarks;
                        activityLogData.ActivtyDate = DateTime.Now;
                        _inputErrors++;
                        TrackProcess(activityLogData);
                        return false;
                    }

                    #endregion

                    entryPath = sourcePath;
                    // _entryPath keeps the raw source path, even when entryPath is reassigned
                    // later for metadata tasks.
                    _entryPath = entryPath;
                    destinationPath = UnescapeDataString(destinationPath);
                    // Surrounding spaces and every trailing slash are removed after unescaping,
                    // e.g. "/sites/a/Docs/ " becomes "/sites/a/Docs".
                    destinationPath = destinationPath.Trim().TrimEnd(new char[] { '/' });

                    #region 'Destination Rule Check'

                    if ((_taskSettings.TaskType == TaskTypes.CloudImport) || (_taskSettings.TaskType == TaskTypes.CloudQuickImport)
                        || (_taskSettings.TaskType == TaskTypes.GoogleCloudImport) || (_taskSettings.TaskType == TaskTypes.GoogleCloudQuickImport))
                    {
                        // These cloud columns are read without a Columns.Contains check, so a
                        // missing one throws into the stage catch and leaves the defaults. DBNull
                        // maps to ZeroString, which matches neither accepted value, so the flag is
                        // false.
                        string topFolder = System.DBNull.Value.Equals(sRow[XPlica.Exporting.StringResource.TopLevelFolderName]) ? StringResource.ZeroString : sRow[XPlica.Exporting.StringResource.TopLevelFolderName].ToString();
                        // Either the true string or the CreateTopLevelFolder text, compared
                        // case-insensitively, turns on top-level folder creation.
                        if (string.Equals(topFolder, StringResource.TrueString, StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(topFolder, XPlica.Exporting.StringResource.CreateTopLevelFolder, StringComparison.InvariantCultureIgnoreCase))
                        {
                            isCreateTopLevelFolder = true;
                        }
                        else
                        {
                            isCreateTopLevelFolder = false;
                        }

                        folderImportOption = GetFolderTraversalValue(sRow[XPlica.Exporting.StringResource.FolderImportOptionColumnName].ToString());

                        // DBNull.ToString() is an empty string, so null cells give empty listID
                        // and listTitle here.
                        listID = sRow[XPlica.Exporting.StringResource.LinkName].ToString();
                        listTitle = sRow[XPlica.Exporting.StringResource.DocVersion].ToString();

                        // Stored so that later cloud metadata and next-part rows of the same
                        // runner reuse these choices.
                        _folderOption = folderImportOption;
                        _createTopLevelFolder = isCreateTopLevelFolder;

                    }
                    else if ((_taskSettings.TaskType == TaskTypes.CloudMetadataTask) || (_taskSettings.TaskType == TaskTypes.CloudQuickImportNextPart) ||
                        (_taskSettings.TaskType == TaskTypes.GoogleCloudMetadataTask) || (_taskSettings.TaskType == TaskTypes.GoogleCloudQuickImportNextPart))
                    {
                        /* so need to reuse the top level folder selection and folder option selected for the previous tasks, 
                         * that was stored in the current object */
                        isCreateTopLevelFolder = _createTopLevelFolder;
                        // The traversal suffix is stripped from sourcePath here; entryPath is
                        // refreshed from the stripped path in the folder-path stage, while
                        // _entryPath keeps the suffixed form.
                        string origSourcePath = string.Empty;
                        folderImportOption = RetriveFolderTraversal(sourcePath, ref origSourcePath);
                        _folderOption = folderImportOption;
                        sourcePath = origSourcePath;
                    }

                    #endregion
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                     Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval, new object[]{Pelvera.Dockit.Importing.ProcessManagement.StringResource.TaskSourceRetrieval, 
                     ex.Message});
                }
                #region 'Importing GE Files'
                try
                {
                    if (!(_taskSettings.TaskType == TaskTypes.CloudImport) || !(_taskSettings.TaskType == TaskTypes.CloudQuickImport)
                     || !(_taskSettings.TaskType == TaskTypes.GoogleCloudImport) || !(_taskSettings.TaskType == TaskTypes.GoogleCloudQuickImport))
                    {
                        // A destination containing '|' is read as list id and item id, each
                        // trimmed, e.g. "abc | 12" gives "abc" and "12". It is then replaced by
                        // the first URL the updater finds for that item. If none is found, the
                        // value becomes null and only a log entry is written.
                        if (destinationPath.IndexOf('|') != -1)
                        {
                            string strListId, strItemId;
                            string[] strList;
                            strListId = string.Empty;
                            strItemId = string.Empty;
                            strList = destinationPath.Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
                            if (strList.Length > 0)
                            {
                                strListId = strList[0].Trim();
                                strItemId = strList[1].Trim();
                                try
                                {
                                    // A new updater is built when the cache is empty or lacks this
                                    // list id; the previous one is disposed first, so only one is
                                    // held at a time.
                                    if (_runnerListDetails.Count == 0 || _runnerListDetails.Keys.Contains(strListId, StringComparer.CurrentCultureIgnoreCase) == false)
                                    {
                                        if (_x64updater != null)
                                        {
                                            _x64updater.Dispose();
                                            _x64updater = null;
                                        }
                                        // The last argument is true when the task type string
                                        // starts with either quick-import prefix.
                                        SPRequestManager siteContext = new SPRequestManager(_credential, GetRequestParity(),
                                           _taskSettings.Site.Authentication, _provider, null, _taskType.StartsWith(XPlica.Exporting.StringResource.LocalQuickImport) || _taskType.StartsWith(XPlica.Exporting.StringResource.CloudQuickImport));
                                        // Proxy settings from _container are applied before the
                                        // updater that uses this context is created.
                                        siteContext.ProxyInfo(_container);
                                        _x64updater = new SPMetadataRemoteUpdater(strListId, "", siteContext, null);
                                    }

                                    if (_x64updater != null)
                                    {
                                        destinationPath = _x64updater.FindUrlsById(strListId, strItemId).FirstOrDefault();
                                        if (string.IsNullOrEmpty(destinationPath))
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                                                Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval,
                                                Pelvera.Dockit.Importing.ProcessManagement.StringResource.GoogleEarthId + strItemId +
                                                Pelvera.Dockit.Importing.ProcessManagement.StringResource.ConvertGEFileError);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Dropping the updater after a failure means this row keeps
                                    // its pipe-form destination unchanged.
                                    _x64updater = null;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                                    Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval, Pelvera.Dockit.Importing.ProcessManagement.StringResource.InitializeConvertIDError, ex.Message);
                                }
                            }
                        }
                    }

                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                         Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval, Pelvera.Dockit.Importing.ProcessManagement.StringResource.GoogleEarthIDConversionError + ex.Message);
                }
                #endregion
                #region 'Folder New Path Handling'
                try
                {
                    // Cloud metadata and next-part rows read optional columns, guarded by IndexOf,
                    // so a missing column leaves the value empty. Values are trimmed, and
                    // entryPath becomes the suffix-stripped source path.
                    if ((_taskType == TaskTypes.CloudMetadataTask) || (_taskType == TaskTypes.CloudQuickImportNextPart) || (_taskType == TaskTypes.GoogleCloudMetadataTask) || (_taskType == TaskTypes.GoogleCloudQuickImportNextPart))
                    {
                        if (sRow.Table.Columns.IndexOf(XPlica.Exporting.StringResource.CMMigrationMetadataNewFolderColumnName) != -1)
                        {
                            newFolderName = System.DBNull.Value.Equals(sRow[XPlica.Exporting.StringResource.CMMigrationMetadataNewFolderColumnName]) ? "" : sRow[XPlica.Exporting.StringResource.CMMigrationMetadataNewFolderColumnName].ToString().Trim();
                        }

                        if (sRow.Table.Columns.IndexOf(XPlica.Exporting.StringResource.CMMigrationListIdColumnName) != -1)
                        {
                            newName = System.DBNull.Value.Equals(sRow[XPlica.Exporting.StringResource.CMMigrationListIdColumnName]) ? "" : sRow[XPlica.Exporting.StringResource.CMMigrationListIdColumnName].ToString().Trim();
                        }


                        if (sRow.Table.Columns.IndexOf(XPlica.Exporting.StringResource.LinkItemColumnName) != -1)
                        {
                            linkName = System.DBNull.Value.Equals(sRow[XPlica.Exporting.StringResource.LinkItemColumnName]) ? "" : sRow[XPlica.Exporting.StringResource.LinkItemColumnName].ToString().Trim();
                        }

                        if (sRow.Table.Columns.IndexOf(XPlica.Exporting.StringResource.CMMigrationDocVersion) != -1)
                        {
                            docVersion = System.DBNull.Value.Equals(sRow[XPlica.Exporting.StringResource.CMMigrationDocVersion]) ? "" : sRow[XPlica.Exporting.StringResource.CMMigrationDocVersion].ToString().Trim();
                        }
                        entryPath = sourcePath;
                    }
                    else if ((_taskType == TaskTypes.MetadataTask) || (_taskType == TaskTypes.QuickImportNextPart))
                    {
                        if (sRow.Table.Columns.IndexOf(XPlica.Exporting.StringResource.CMMigrationListIdColumnName) != -1)
                        {
                            // Unlike the cloud branch, this value is not trimmed.
                            newName = System.DBNull.Value.Equals(sRow[XPlica.Exporting.StringResource.CMMigrationListIdColumnName]) ? "" : sRow[XPlica.Exporting.StringResource.CMMigrationListIdColumnName].ToString();
                        }
                        if (destinationPath.EndsWith(Pelvera.Dockit.Importing.ProcessManagement.StringResource.DescendantAndCurrentFolders))
                        {
                            folderUpdateOption = FolderOption.UpdateAllFilesAndFolders;
                            // Keeps the text up to one character before the last ParentDirectory
                            // marker, dropping that character and everything after it. If the
                            // marker were absent, the length would be negative and Substring would
                            // throw into the catch below.
                            destinationPath = destinationPath.Substring(0, destinationPath.LastIndexOf(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ParentDirectory) - 1);
                        }
                        else if (destinationPath.EndsWith(Pelvera.Dockit.Importing.ProcessManagement.StringResource.DescendantFolderOnly))
                        {
                            folderUpdateOption = FolderOption.UpdateAllFoldersOnly;
                            // Same cut as above, using the last HyphenWithSpace marker for the
                            // folders-only suffix.
                            destinationPath = destinationPath.Substring(0, destinationPath.LastIndexOf(Pelvera.Dockit.Importing.ProcessManagement.StringResource.HyphenWithSpace) - 1);
                        }
                        else
                        {
                            folderUpdateOption = FolderOption.UpdateTopFolderOnly;
                        }

                        // For local metadata tasks the entry path is the destination URL with its
                        // suffix removed, not the source path.
                        entryPath = destinationPath;
                    }
                }
                catch (Exception ex)
                {
                    // On failure the three names are cleared, but docVersion, folderUpdateOption
                    // and destinationPath keep whatever they held.
                    newName = string.Empty;
                    newFolderName = string.Empty;
                    linkName = string.Empty;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                         Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval, Pelvera.Dockit.Importing.ProcessManagement.StringResource.FolderNewPathHandlingError, ex.Message);
                }
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName, Pelvera.Dockit.Importing.ProcessManagement.StringResource.SourceRetrieval, ex.Message);
                return false;
            }
            // Item fields are written only here, after all stages, so a false return never leaves
            // item partly filled.
            sourceItemDetails.EntryPath = entryPath;
            sourceItemDetails.SourcePath = sourcePath;
            sourceItemDetails.DestinationPath = destinationPath;
            sourceItemDetails.IsCreateTopLevelFolder = isCreateTopLevelFolder;
            sourceItemDetails.FolderImportOption = folderImportOption;
            sourceItemDetails.FolderUpdateOption = folderUpdateOption;
            sourceItemDetails.LinkName = linkName;
            sourceItemDetails.NewName = newName;
            sourceItemDetails.NewFolder = newFolderName;
            sourceItemDetails.DocumentVersion = docVersion;
            sourceItemDetails.ListID = listID;
            sourceItemDetails.ListTitle = listTitle;
            return true;

        }

        /// <summary>
        /// Maps a known suffix to a traversal option and cuts the path before its last
        /// Constants.UnderScore. The checks run in this order and the first match wins. A path with
        /// no known suffix is returned unchanged with AllFilesAndFolders. A matched suffix with no
        /// underscore makes Substring throw, and the catch applies the same fallback.
        /// </summary>
        private FolderTraversalOption RetriveFolderTraversal(string sourcePath, ref string OriginalSourcePath)
        {
            FolderTraversalOption folderImportOption = FolderTraversalOption.AllFilesAndFolders;
            try
            {
                if (sourcePath.EndsWith(Constants.AllFilesAndFolder))
                {
                    folderImportOption = FolderTraversalOption.AllFilesAndFolders;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(Constants.UnderScore));
                }
                else if (sourcePath.EndsWith(Constants.FolderOnly))
                {
                    folderImportOption = FolderTraversalOption.FoldersOnly;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(Constants.UnderScore));
                }
                else if (sourcePath.EndsWith(Constants.FileOnly))
                {
                    folderImportOption = FolderTraversalOption.FilesOnly;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(Constants.UnderScore));
                }
                else if (sourcePath.EndsWith(Constants.TopFolder))
                {
                    folderImportOption = FolderTraversalOption.TopLevelFilesOnly;
                    OriginalSourcePath = sourcePath.Substring(0, sourcePath.LastIndexOf(Constants.UnderScore));
                }
                else
                {
                    folderImportOption = FolderTraversalOption.AllFilesAndFolders;
                    OriginalSourcePath = sourcePath;
                }
            }
            catch (Exception ex)
            {
                folderImportOption = FolderTraversalOption.AllFilesAndFolders;
                OriginalSourcePath = sourcePath;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                    Pelvera.Dockit.Importing.ProcessManagement.StringResource.RetriveFolderTraversal, ex.Message);
            }

            return folderImportOption;
        }

        /// <summary>
        /// Removes every occurrence of the ten listed characters, one per pass, rescanning from the
        /// start each time: "a:b?c" becomes "ab?c" and then "abc". Characters are dropped, not
        /// replaced, so "??" gives an empty name. A null input throws, is logged, and comes back as
        /// null.
        /// </summary>
        private string InvalidatefolderName(string InvalidFoldername)
        {
            string ValidFoldername = string.Empty;
            try
            {
                char[] arrchr = {'"','&','*',':', '<', '>','?','/','|','\\'};
                while (InvalidFoldername.IndexOfAny(arrchr) != -1)
                {
                    int index = -1;
                    index = InvalidFoldername.IndexOfAny(arrchr);
                    if (index != -1)
                    {                      
                        InvalidFoldername = InvalidFoldername.Remove(index, 1);
                    }
                }
                ValidFoldername = InvalidFoldername;
            }
            catch (Exception ex)
            {
                ValidFoldername = InvalidFoldername;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.Dockit.Importing.ProcessManagement.StringResource.ApplicationName,
                    Pelvera.Dockit.Importing.ProcessManagement.StringResource.InvalidatefolderName, ex.Message);
            }
            return ValidFoldername;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Principal;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Xml.Serialization;
using Pelvera.DMS;
using Pelvera.DMS.Configuration;
using Pelvera.DMS.Controls;
using Pelvera.DMS.Data;
using Pelvera.DMS.MappingEngine;
using Pelvera.DMS.Migration.Office365Folder;
using Pelvera.DMS.Migration.SharePoint;
using Pelvera.DMS.Migration.SharePoint.CSOM;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.Dockit.Importing.Model.IO;
using File = Pelvera.Dockit.Importing.Model.IO.File;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Conversion;
using Pelvera.Windows.Application.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Resources;
using Pelvera.Windows.Application.Security.Membership;
using Pelvera.Windows.Application.Serialization;
using Pelvera.Windows.Application.Threading;
using Pelvera.Windows.Application.WindowsApi;
using Pelvera.Windows.CommonControls;
using Pelvera.Windows.CommonTasks.Application.Security.Membership;
using Pelvera.Windows.CommonTasks.Exporting;
using Pelvera.Windows.CommonTasks.MappingEngine;
using Pelvera.Windows.CommonTasks.Taxonomy;
using Pelvera.Windows.FileSystem;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.WebUpload;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Returns the chosen folder name after trimming. The ref flag isRenamingRuleAllowToImport
        /// is set to true first and ends up holding the outcome of the last mapping row that was
        /// Satisfied or ErrorOccurred. renameFolderValidationError ends up holding whatever the
        /// last RenameFileOrFolderNames call wrote. Passing isFolderbySettings as true skips the
        /// FolderNameOption switch, so only the override, mapping and truncation steps run. Any
        /// exception is logged, and the name built up to that point is returned.
        /// </summary>
        private string GetUploadFolderName(string folderPath, string folderName, string folderNewName,
            bool isReplaceNewFolderName, Dictionary<string, object> metadata, ref bool isRenamingRuleAllowToImport,
            ref string renameFolderValidationError, bool isFolderbySettings = false)
        {
            string uploadingFolderName = String.Empty;
            string folderMetadataName = String.Empty;
            string uploadingFolderNameCopy = String.Empty;
            string uploadingFolderPathCopy = String.Empty;
            // A single out target shared by FetchFolderProperties, Evaluate and
            // RenameFileOrFolderNames. Each of those calls overwrites it, and only the value from
            // RenameFileOrFolderNames is ever copied into the result.
            string renamingRuleRetrievedFolderName = String.Empty;
            Dictionary<string, object> metadataCopy = null;

            try
            {
                #region Logic to check new folder name

                // folderMetadataName starts as the source folder name. If _mappingSettings is
                // null, isFolderbySettings is true, or the FolderNameOption matches no case, the
                // source name is what the later steps work on.
                uploadingFolderName = folderNewName;
                folderMetadataName = folderName;
                uploadingFolderPathCopy = folderPath;
                metadataCopy = metadata;
                // Resetting the flag to true here means only a mapping-row error during this call
                // can turn it false.
                isRenamingRuleAllowToImport = true;

                if (_mappingSettings != null && !isFolderbySettings)
                {
                    switch (_mappingSettings.MetadataSettings.FolderNameOption)
                    {
                        // The fallback order is the configured FolderName, then
                        // AlternateFolderName, then the source folder name. Only the last step is
                        // logged as a renaming rule failure. UseDefault below follows the
                        // same order.
                        case NameOptions.Specified:
                            folderMetadataName = _mappingSettings.MetadataSettings.FolderName;
                            if (String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderName))
                            {
                                if (String.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFolderName))
                                {
                                    folderMetadataName = folderName;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED,
                                        new object[] { Resources.GetResource(ResourceKeys.RC_FILE), DialogMessages.TASK_FILEMAPPINGSETTINGS_NONBLANKFOLDERNAME, folderName });
                                }
                                else
                                {
                                    folderMetadataName = _mappingSettings.MetadataSettings.AlternateFolderName;
                                }
                            }
                            break;
                        case NameOptions.FromCustomProperty:
                        case NameOptions.FromSummaryProperty:
                            // For these two options, FolderName holds the name of the property to
                            // read from the folder at uploadingFolderPathCopy, not a literal
                            // folder name. When FolderName is empty, the source name is used
                            // without a property lookup.
                            if (!String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderName))
                            {
                                folderMetadataName =
                                    FetchFolderProperties(_mappingSettings.MetadataSettings.FolderName, uploadingFolderPathCopy, out renamingRuleRetrievedFolderName);
                            }
                            else
                            {
                                folderMetadataName = folderName;
                            }
                            // A lookup that returns null or empty falls back to the source name
                            // and logs a renaming failure. The property options therefore never
                            // produce an empty name.
                            if (String.IsNullOrEmpty(folderMetadataName))
                            {
                                folderMetadataName = folderName;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED,
                                new object[] { DialogMessages.MAPPINGSETTINGS_FILE_FAILED, folderPath });
                            }

                            break;

                        case NameOptions.FromMetadata:
                            // The key is looked up as FolderName.ToLower(), so the match depends
                            // on how the metadata keys were written. Null or empty metadata, a
                            // missing key or an empty value all leave the source folder name in
                            // place, and this option logs nothing.
                            if (metadataCopy != null && metadataCopy.Count > 0 && metadataCopy.ContainsKey(_mappingSettings.MetadataSettings.FolderName.ToLower()))
                            {
                                if (!String.IsNullOrEmpty(metadataCopy[_mappingSettings.MetadataSettings.FolderName.ToLower()].ToString()))
                                {
                                    folderMetadataName = metadataCopy[_mappingSettings.MetadataSettings.FolderName.ToLower()].ToString();
                                }
                            }

                            break;

                        case NameOptions.Usefunction:
                            // Evaluate turns the expression in FolderName into a name, using the
                            // metadata and the folder path. An empty result falls back to the
                            // source name and logs a message built from the folder path.
                            folderMetadataName = Evaluate(_mappingSettings.MetadataSettings.FolderName, metadataCopy, uploadingFolderPathCopy, out renamingRuleRetrievedFolderName);
                            if (String.IsNullOrEmpty(folderMetadataName))
                            {
                                folderMetadataName = folderName;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED,
                                Resources.GetResource(ResourceKeys.RC_LOG_FAILEDTORETRIEVEFILEXMLTHUMBCORFOLDER) +
                                uploadingFolderPathCopy + DialogMessages.LOG_FOLDERRENAMED_TOFILENAME);
                            }
                            break;

                        case NameOptions.UseDefault:

                            
                            folderMetadataName = _mappingSettings.MetadataSettings.FolderName;
                            if (String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderName))
                            {
                                if (String.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFolderName))
                                {
                                    folderMetadataName = folderName;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED,
                                        new object[] { Resources.GetResource(ResourceKeys.RC_FILE), DialogMessages.TASK_FILEMAPPINGSETTINGS_NONBLANKFOLDERNAME, folderName });
                                }
                                else
                                {
                                    folderMetadataName = _mappingSettings.MetadataSettings.AlternateFolderName;
                                }
                            }
                            break;
                    }
                }
                #endregion

                #region Blank Folder Name Handling

                // A non-empty folderNewName replaces whatever the switch chose, but only when
                // isReplaceNewFolderName is true and the task type is Import, FolderPropagation,
                // FolderListPropagation or DataImport. For any other task type the new name is
                // ignored. For example, with source name "Docs", a FolderName of "Archive" and
                // folderNewName "Q1" on an Import, the name becomes "Q1".
                if (isReplaceNewFolderName)
                {
                    if (_taskType == TaskType.Import || _taskType == TaskType.FolderPropagation || _taskType == TaskType.FolderListPropagation || _taskType == TaskType.DataImport)
                    {
                        if (!String.IsNullOrEmpty(uploadingFolderName))
                        {
                            folderMetadataName = uploadingFolderName;
                        }
                    }
                }

                #endregion

                #region Rename Using Upload Options

                // Mapping rows are applied in row order to the current name. The output of each
                // Satisfied row becomes the input of the next row, so later rows see the
                // replacements made by earlier ones.
                if (_folderMappingValues != null && _folderMappingValues.Length != 0)
                {
                    RenamingRuleValidationResult renamingRuleValidationResult;

                    foreach (DataRow Dr in _folderMappingValues)
                    {
                        try
                        {
                            // When CharacterMapping is Retain and the server's major version is 16
                            // or higher, rows whose source string equals
                            // ImportingStrings.ForwardSlash, BackwardSlash, CloseAngleBracket or
                            // OpenAngleBracket are skipped. Those source strings are then left
                            // unmapped in the name.
                            if (String.Equals(_taskSettings.FolderOptions.CharacterMapping, ImportingStrings.Retain, StringComparison.InvariantCultureIgnoreCase) && _web.GetMajorVersionNumber() >= 16)
                            {
                                if (String.Equals(Dr[ImportingStrings.SourceString].ToString(), ImportingStrings.ForwardSlash, StringComparison.InvariantCultureIgnoreCase) ||
                                    String.Equals(Dr[ImportingStrings.SourceString].ToString(), ImportingStrings.BackwardSlash, StringComparison.InvariantCultureIgnoreCase) ||
                                    String.Equals(Dr[ImportingStrings.SourceString].ToString(), ImportingStrings.CloseAngleBracket, StringComparison.InvariantCultureIgnoreCase) ||
                                    String.Equals(Dr[ImportingStrings.SourceString].ToString(), ImportingStrings.OpenAngleBracket, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    continue;
                                }
                            }
                        }
                        catch (Exception e)
                        {
                            // If this check throws, for example while reading the version from
                            // _web, the error is logged and the row is still applied below.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED,
                                new object[] { Resources.GetResource(ResourceKeys.RC_FOLDER), e.Message });
                        }
                        // RenameFileOrFolderNames runs once per row. Its out error text overwrites
                        // the caller's renameFolderValidationError each time, so only the last
                        // row's message survives.
                        renamingRuleValidationResult = RenameFileOrFolderNames(folderMetadataName, Dr[ImportingStrings.SourceString].ToString(),
                            Dr[ImportingStrings.DestinationString].ToString(), out renamingRuleRetrievedFolderName, out renameFolderValidationError);
                        if (renamingRuleValidationResult == RenamingRuleValidationResult.Satisfied)
                        {
                            folderMetadataName = renamingRuleRetrievedFolderName;
                            // A Satisfied row sets the flag back to true even if an earlier row
                            // had failed. For example, if row one returns ErrorOccurred and row
                            // two returns Satisfied, the caller sees true. Any result other than
                            // Satisfied or ErrorOccurred leaves both the name and the flag
                            // unchanged.
                            isRenamingRuleAllowToImport = true;
                            // This is the only place in this method that sets
                            // _folderRenamingRuleApplied, and nothing here clears it.
                            _folderRenamingRuleApplied = true;
                        }
                        else if (renamingRuleValidationResult == RenamingRuleValidationResult.ErrorOccurred)
                        {
                            isRenamingRuleAllowToImport = false;
                        }
                    }
                }
                #endregion

                #region Logic to check length

                if (_isFolderNameTruncationRequired)
                {
                    // Truncation runs after all renaming, so mapped characters count toward the
                    // limit. Because the final Trim runs after the cut, trailing spaces the cut
                    // exposes are removed. For example, "Project  Alpha" with a limit of 8 becomes
                    // "Project " and is returned as "Project", which is 7 characters.
                    folderMetadataName = GetTruncatedName(folderMetadataName, _maxAllowedFolderNameLength, false);
                }

                #endregion
            }
            catch (Exception oEx)
            {
                // Both ref outputs keep whatever values they held when the exception was thrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                        Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                        ResourceConstants.RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED,
                        oEx.Message);
            }
            
            // Folder name sperated by dot(.) and BLANK at front end will retrieve folder name sperated by default becaz of punctiations.
            // So trimming both needed - for dot(.) on server side and BLANK space features in dockit.
            return folderMetadataName.Trim();
        }

        /// <summary>
        /// Returns the name unchanged when it already fits or when maxLength is zero or negative,
        /// so a non-positive limit means no limit. Otherwise it sets the file or folder truncated
        /// flag and keeps the first maxLength characters. For example, "Report2024" with a limit of
        /// 6 and isFileName true becomes "Report" and sets _isFileNameTruncated. The flags are only
        /// ever set here, never cleared.
        /// </summary>
        private string GetTruncatedName(string name, int maxLength, bool isFileName)
        {
            if (name.Length <= maxLength || maxLength <= 0)
            {
                return name;
            }
            if (isFileName)
            {
                _isFileNameTruncated = true;
            }
            else
            {
                _isFolderNameTruncated = true;
            }
            return name.Substring(0, maxLength);
        }

   

        /// <summary>
        /// Prepare the metadata and check other file validation.
        /// </summary>
        /// <param name="path">Physical</param>
        /// <param name="sourcePath">Logical</param>
        /// <param name="fileItem">SPFileUpload object</param>
        /// <param name="entryIndex">Entry index</param>
        /// <returns>File validation process Status</returns>
        private bool CanAllowPrepareMetadata(SPFileUpload fileItem, string path, string sourcePath,
            int entryIndex)
        {
            // Only the import-condition stage near the end sets this to true. Every earlier exit
            // returns false.
            bool fileValidationResult = false;
            string physicalPath = path;
            string logicalPath = sourcePath;
            int itemIndex = entryIndex;
            // Stays 0 until one of the size reads below runs. Counters called before that, such as
            // the incremental-migration ignore, receive a size of 0.
            double fileSize = 0;
            bool isValid = true;
            ActivityLogData activityLog = null;
            DataRow currentRow = null;
            SPFileUpload spFileUpload = null;

            // Reset for each file so that the upload-limit block below starts from a clean state.
            // That block is the only place in this method that sets them again.
            _actualUploadLimit = 0;
            _isSetUploadLimit = false;
            bool isSP2013orgreater = false;

            try
            {
                spFileUpload = fileItem;

                // A major version of 16 or higher sets this flag, which is used only by the
                // IsValidFileName call further down.
                if (spFileUpload.GetWeb().GetMajorVersionNumber() >= 16)
                {
                    isSP2013orgreater = true;
                }

                // The same log object serves every rejection path. Each path fills in Result,
                // Status and Remarks before TrackProcess. A file that passes all checks is not
                // tracked here.
                activityLog = new ActivityLogData();
                activityLog.SourcePath = path;
                activityLog.DestinationPath = spFileUpload.DestinationLocation;
                activityLog.EntryIndex = itemIndex;

                #region Import Condition
                // IntegratedSearchPropagation and SearchPropagation skip the incremental check
                // entirely. Later, they also skip every read of the local file's size.
                if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                {
                    // Incremental migration describes this file as one row in
                    // _fileMetadataRuleTable and runs a DataTable.Select date filter against it.
                    // The file goes on only if exactly one row comes back.
                    if (_taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration)
                    {
                        DataRow[] SelectedRows = null;
                        string t = string.Empty;

                        #region Get File Properties.

                        currentRow = _fileMetadataRuleTable.NewRow();
                        // The row is created from _fileMetadataRuleTable so that it carries the
                        // columns the filter expressions name. The metadata values from
                        // RetrieveMetadataRow are then copied into it.
                        currentRow =
                            CopyMetadataRowIntoMetadataRuleRow(
                                RetrieveMetadataRow(physicalPath, logicalPath, itemIndex, false),
                                currentRow, false);
                        
                        if (_taskType != TaskType.IntegratedSearchPropagation
                            && _taskType != TaskType.SearchPropagation)
                        {
                            var fileInfo = default(FileInfo);
                            try
                            {
                                bool excForPath = false;
                                try                               
                                {
                                    // The FileInfo constructor can throw PathTooLongException for
                                    // an over-long path. The flag then sends the default values
                                    // through the File.GetFileProperties fallback instead.
                                    fileInfo = new System.IO.FileInfo(physicalPath);
                                }
                                catch (PathTooLongException ex1)
                                {
                                    excForPath = true;
                                }

                                // File-system and advanced properties are read from path whether
                                // or not FileInfo succeeded.
                                currentRow = CopyFileSystemPropertiesIntoMetadataRuleRow(path, currentRow);
                                currentRow = CopyFileSystemAdvancedPropertiesIntoMetadataRuleRow(path, currentRow);


                                if (excForPath == false)
                                {
                                    // Length / 1024 is integer division, so the size is whole
                                    // kilobytes rounded down. For example, a 3,000-byte file is
                                    // stored as 2.
                                    currentRow = CopyDefaultValueIntoMetadataRuleRow(
                                        fileInfo.CreationTime,
                                        fileInfo.LastWriteTime,
                                        fileInfo.LastAccessTime,
                                        fileInfo.Extension,
                                        fileInfo.Length / 1024,
                                        fileInfo.Name,
                                        false,
                                        currentRow);
                                }
                                else
                                {
                                    try
                                    {
                                        File.Name(physicalPath, false);

                                        string currentExtension = File.Extention(physicalPath);
                                        FileContentProperties fileContentProperties = File.GetFileProperties(physicalPath);

                                        // The fallback fills the same default columns from
                                        // FileContentProperties, with the size again divided by
                                        // 1024 and rounded down.
                                        currentRow = CopyDefaultValueIntoMetadataRuleRow(
                                                fileContentProperties.CreationTime,
                                                fileContentProperties.LastWriteTime,
                                                fileContentProperties.LastAccessTime,
                                                currentExtension,
                                                fileContentProperties.FileLength / 1024,
                                                fileContentProperties.FileName,
                                                false,
                                                currentRow);
                                    }
                                    catch (Exception e)
                                    {
                                        // On failure the row keeps the values copied so far, and
                                        // the date filter below still runs against that partly
                                        // filled row.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                        new object[] { e.Message, e.StackTrace });
                                        fileValidationResult = false;
                                    }
                                }
                            }
                            catch (Exception oEx)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                new object[] { oEx.Message, oEx.StackTrace });
                                fileValidationResult = false;
                            }
                        }

                        #endregion

                        #region  Get Rows By Conditions.

                        // The table is shared across files. Clearing it first means Select sees
                        // only this file's row. If currentRow is null the table stays empty, no
                        // row matches, and the file is ignored.
                        _fileMetadataRuleTable.Rows.Clear();
                        if (currentRow != null)
                        {
                            _fileMetadataRuleTable.Rows.Add(currentRow);
                            _fileMetadataRuleTable.AcceptChanges();
                        }

                        // SinceLastUpdate compares the source modified time with the destination
                        // file's last update time plus one second. A destination that does not
                        // exist uses DateTime.MinValue, so any modified time after it matches.
                        if (_taskSettings.IncrementalMigrationDetails.SinceLastUpdate)
                        {
                            DateTime lastUpdateTime;
                            if (spFileUpload.Exists)
                            {
                                // The update time is turned into text and parsed back with the
                                // current culture. A value with no offset is treated as UTC. If
                                // parsing fails, the current UTC time becomes the threshold and
                                // the failure is logged.
                                if (!DateTime.TryParse(spFileUpload.GetLastUpdateTime().ToString(), CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out lastUpdateTime))
                                {
                                    lastUpdateTime = DateTime.UtcNow;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGUNABLETOPERFORMINCREMENTALMIGRATION, new object[] { DialogMessages.LOG_LASTUPDATETIMENOTSET, spFileUpload.DestinationLocation });
                                }
                                lastUpdateTime = lastUpdateTime.AddSeconds(1);
                            }
                            else
                            {
                                lastUpdateTime = DateTime.MinValue;
                            }
                            // Builds a DataTable.Select expression that compares ModifiedColumn
                            // with the threshold, formatted with
                            // GeneralFormats.MetadataRuleShortDateTimeFormat.
                            t = ImportingStrings.Select + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                ImportingStrings.GreatorThanWithQuote +
                                                        lastUpdateTime.ToString(GeneralFormats.MetadataRuleShortDateTimeFormat) + ImportingStrings.WithQuote;
                            SelectedRows = _fileMetadataRuleTable.Select(t);
                        }

                        else if (_taskSettings.IncrementalMigrationDetails.SinceLastImport)
                        {
                            // SinceLastImport takes its threshold from _tableImportedItems instead
                            // of from the server. Rows.Find with two values needs that table to
                            // have a two-part primary key of destination location and physical
                            // path, in that order.
                            spFileUpload.ResetStatus();
                            DataRow currentFileDetails = _tableImportedItems.Rows.Find(new object[] { spFileUpload.DestinationLocation, physicalPath });
                            string spLastUpdateTime;
                            if (currentFileDetails != null)
                            {
                                // Column 2 of the imported-items row holds the time used as the
                                // threshold. It is used as text, exactly as ToString gives it.
                                spLastUpdateTime = currentFileDetails[2].ToString();
                            }
                            else
                            {
                                DateTime lastUpdateTime = DateTime.MinValue;
                                // A file with no import record gets DateTime.MinValue as text,
                                // formatted with the current culture rather than the rule format.
                                spLastUpdateTime = lastUpdateTime.ToString();
                            }
                            t = ImportingStrings.Select + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                ImportingStrings.GreatorThanWithQuote +
                                spLastUpdateTime + ImportingStrings.WithQuote;
                            SelectedRows = _fileMetadataRuleTable.Select(t);
                        }

                        else if (_taskSettings.IncrementalMigrationDetails.Changed)
                        {
                            #region Changed record filter calculation

                            DateTime fromDate;
                            DateTime toDate;

                            string currentCondition;
                            string dateFilter = string.Empty;
                            string sqlOR = GeneralConstants.DefaultFilterOptions.OR;
                            string strDateCondition = ImportingStrings.Empty;

                            if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.This7days)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_LASTWEEKEND);
                                PrepareDateRange(DateRangeEnum.WithinThisWeek, out fromDate, out toDate);
                                // The condition joins the short-date texts of fromDate and toDate
                                // with ImportingStrings.And, sqlOR and ModifiedColumn.
                                // ToShortDateString uses the current culture's pattern, so the
                                // filter text depends on the machine's culture.
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_DATANAME), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.ThisMonth)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_THISMONTH);
                                PrepareDateRange(DateRangeEnum.WithinThisMonth, out fromDate, out toDate);
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_MONTH), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.LastWeek)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_1WEEK);
                                PrepareDateRange(DateRangeEnum.WithinLastWeek, out fromDate, out toDate);
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_1WEEK), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.LastMonth)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_1MONTH);
                                PrepareDateRange(DateRangeEnum.WithinLastMonth, out fromDate, out toDate);
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_1MONTH), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.Today)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_TODAY);
                                PrepareDateRange(DateRangeEnum.ChangedOnToday, out fromDate, out toDate);
                                // Today and Yesterday use only toDate, with
                                // ImportingStrings.IsBetween. The fromDate from PrepareDateRange
                                // is not used.
                                currentCondition = ImportingStrings.Step + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn + ImportingStrings.IsBetween +
                                                        toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_TODAY), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.Yesterday)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_YESTERDAY);
                                PrepareDateRange(DateRangeEnum.ChangedOnYesterday, out fromDate, out toDate);
                                currentCondition = ImportingStrings.Step + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn + ImportingStrings.IsBetween +
                                                        toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_YESTERDAY), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.Last7days)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_LAST7DAYS);
                                PrepareDateRange(DateRangeEnum.LastOneWeek, out fromDate, out toDate);
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_LASTSEVENDAYS), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType == IncrementalMigrationDetails.ChangedTypes.Last14days)
                            {
                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_LAST14DAYS);
                                PrepareDateRange(DateRangeEnum.LastTwoWeek, out fromDate, out toDate);
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_LASTFOURNDDAYS), currentCondition);
                            }
                            else if (_taskSettings.IncrementalMigrationDetails.ChangedType ==
                                     IncrementalMigrationDetails.ChangedTypes.LastNDays)
                            {
                                // Both dates start at MinValue so that the condition can still be
                                // built if the code below throws.
                                toDate = DateTime.MinValue;
                                fromDate = DateTime.MinValue;
                                try
                                {
                                    toDate = DateTime.Today.Date;
                                    int numDayPreceding;

                                    // A missing or non-numeric NDays leaves numDayPreceding at 0,
                                    // so the range starts today. For example, NDays "5" on the
                                    // 10th gives the 5th to the 10th. NDays "abc" gives the 10th
                                    // to the 10th.
                                    int.TryParse(_taskSettings.IncrementalMigrationDetails.NDays, out numDayPreceding);

                                    // If AddDays throws because the value is out of range, toDate
                                    // is already Today and fromDate stays MinValue. The error is
                                    // logged and the filter is built from those two dates.
                                    fromDate = DateTime.Today.Date.AddDays(-numDayPreceding);
                                }
                                catch (Exception oEx)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGIMPORTTASKINGACTIVITYLOGLOGDATA,
                                        oEx.Message);
                                }

                                strDateCondition = ResourceManager.GetResource(ResourceKeys.RC_FILTER_LASTNDAYS);
                                currentCondition = ImportingStrings.Step + fromDate.ToShortDateString() +
                                                 ImportingStrings.And + sqlOR + ImportingStrings.And + TasksColumns.TaskSLrLMetadataRule.ModifiedColumn +
                                                 ImportingStrings.LessThan + toDate.ToShortDateString() + ImportingStrings.Step;
                                dateFilter = strDateCondition.Replace(ResourceManager.GetResource(ResourceKeys.RC_SPLITSTRING_LASTNDAYS), currentCondition);
                            }

                            // An empty dateFilter here returns the single row, so the file is
                            // kept.
                            SelectedRows = _fileMetadataRuleTable.Select(dateFilter);

                            #endregion
                        }

                        // No Records are found, plan to avoid upload that file.
                        // Else upload the file.
                        if ((SelectedRows == null) || (SelectedRows.Length != 1))
                        {
                            // SelectedRows is also null when PerformIncrementalMigration is set
                            // but none of SinceLastUpdate, SinceLastImport or Changed is, so the
                            // file is ignored. The table holds at most one row, so the length is
                            // only ever 0 or 1.
                            isValid = false;
                            // Uses the same Result code as the other ignore paths in this method.
                            activityLog.Result = 20;
                            activityLog.ActivtyDate = DateTime.Now;

                            activityLog.Status = NotSatisfied;
                            if (_isTaskValidationRun)
                            {
                                // Remarks is filled only on validation runs, and then it copies
                                // Status.
                                activityLog.Remarks = activityLog.Status;
                            }

                            // fileSize is still 0 at this point, so the ignored counter for the
                            // parent folder gets no size for this file.
                            IncrementFileIgnored(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);                            
                            TrackProcess(activityLog);
                        }

                        #endregion
                    }
                }
                #endregion

                // isValid is false only after an incremental-migration rejection, which has
                // already been tracked and counted. The else branch therefore just returns false.
                if (isValid)
                {
                    #region Logic For Upload Limit For Sharepoint Online.

                    if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                    {
                        // GetSizeFromBytesToKB gives the size that every later counter call uses
                        // unless a check recomputes it.
                        fileSize = GetSizeFromBytesToKB(File.GetFileLength(physicalPath));
                        try
                        {
                            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                            {
                                // Path.GetExtension returns the extension with its dot. After the
                                // dot is removed, "Setup.EXE" yields "EXE", which matches "exe" in
                                // the blocked list because the comparison ignores case. A file
                                // with no extension yields an empty string.
                                string FileExtention = System.IO.Path.GetExtension(physicalPath);

                                //To Remove "." (Extention without . )
                                FileExtention = FileExtention.StartsWith(GeneralConstants.SpecialCharacters.Dot) ? FileExtention.Remove(0, 1) : FileExtention;

                                if (_x64updater.BlockedFileTypeList().Where(e => e.Equals(FileExtention, StringComparison.InvariantCultureIgnoreCase)).Select(e => e).Count() > 0)
                                {
                                    // A blocked extension rejects the file with Result -2. The
                                    // error is counted against _list.DestinationLocation instead
                                    // of the parent folder. An exception during this check is
                                    // logged, and the file goes on to the next check.
                                    activityLog.Result = -2;
                                    if (_isTaskValidationRun)
                                    {
                                        activityLog.Status = DialogMessages.STATUSERROR;
                                    }
                                    else
                                    {
                                        activityLog.Status = DialogMessages.TASK_FILENOTMIGRATED;
                                    }

                                    activityLog.Remarks = DialogMessages.LOG_REASON_404;

                                    IncrementFileError(itemIndex, _list.DestinationLocation, fileSize);
                                    TrackProcess(activityLog);
                                    return false;
                                }
                            }
                        }
                        catch (Exception oEx)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                new object[] { DialogMessages.LOG_FILEEXTENSIONCHECKFAILED_DUE_TO, oEx.Message });
                        }
                        try
                        {
                            if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                            {
                                // The limit is multiplied by 1024 and compared with a size in
                                // kilobytes, so it is treated as megabytes. For example, a limit
                                // of 50 becomes 51,200 KB, and a 60,000 KB file calls
                                // SetMaximumFileUploadLimit(-1). A limit of 0 skips the change.
                                int maxFileLimit = _x64updater.MaximumFileUploadLimit();
                                // Records the limit as it was read, before any change is made
                                // below.
                                _actualUploadLimit = maxFileLimit;
                                if (maxFileLimit != 0 && maxFileLimit* 1024 <= fileSize)
                                {
                                    // An empty string from SetMaximumFileUploadLimit counts as
                                    // success and sets _isSetUploadLimit. The file itself is not
                                    // rejected on this path.
                                    if (String.IsNullOrEmpty(_x64updater.SetMaximumFileUploadLimit(-1)))
                                    {
                                        _isSetUploadLimit = true;
                                    }
                                }
                            }
                        }
                        catch (Exception oEx)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                new object[] { DialogMessages.LOG_FILEWITHEXCEEDEDLIMIT_DUE_TO, oEx.Message });
                        }
                        try
                        {
                            // Applies only to service types at or above SharePointOnline.
                            // _totalSize is multiplied by 1024 and added to this file's
                            // GetFileLength value. For example, a _totalSize of 2 and a length of
                            // 500 give 2,548, which is passed to MaximumFileUploadLimitViolated
                            // along with true.
                            if (_web.RequestManager.ServiceType >= RequestManager.ManagedServiceType.SharePointOnline)
                            {
                                double currentFileSizeInKB = File.GetFileLength(physicalPath);
                                double totalSizeIncludingCurrentFileInKB = _totalSize * 1024 + currentFileSizeInKB;
                                if (_web.MaximumFileUploadLimitViolated(totalSizeIncludingCurrentFileInKB, true))
                                {
                                    // A violation rejects the file with Result -2, counts an error
                                    // against the list, and also writes an event-log entry saying
                                    // the folder upload is suspended. An exception here is logged,
                                    // and the file goes on to the next check.
                                    activityLog.Result = -2;
                                    if (_isTaskValidationRun)
                                    {
                                        activityLog.Status = DialogMessages.STATUSERROR;
                                    }
                                    else
                                    {
                                        activityLog.Status = DialogMessages.TASK_FILENOTMIGRATED;
                                    }

                                    activityLog.Remarks =
                                        DialogMessages.LOG_FILEWITHEXCEEDEDLIMIT_FILEUPLOAD;

                                    IncrementFileError(itemIndex, _list.DestinationLocation, fileSize);                                       
                                    TrackProcess(activityLog);

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGUPLOADFOLDERSTRUCTURE,
                                        new object[]
                                        {
                                            DialogMessages.LOG_UPLOADFOLDERSUSPENDED,
                                            DialogMessages.LOG_FILEWITHEXCEEDEDLIMIT_FILEUPLOAD
                                        });

                                    return false;
                                }
                            }
                        }
                        catch (Exception oEx)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                ResourceConstants.RC_EVENTLOGUPLOADFOLDERSTRUCTURE,
                                new object[]
                                {
                                        DialogMessages.LOG_UPLOADFOLDERSUSPENDED,
                                        DialogMessages.LOG_FILEEXTENSIONCHECKFAILED_DUE_TO,
                                        oEx.Message
                                });
                        }
                    }

                    #endregion

                    // The DontOverwrite check applies only when incremental migration is off and
                    // the destination file already exists. With incremental migration on, existing
                    // files are left to the date filter above.
                    if (_fileOption == ExistingFileSettingsOptions.DontOverwrite
                        && !_taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration
                        && spFileUpload.Exists)
                    {

                        #region Logic to check whether file is ignored.

                        if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                        {
                            try
                            {
                                // A failed size read is logged, and fileSize keeps its earlier
                                // value.
                                fileSize = GetSizeFromBytesToKB(File.GetFileLength(physicalPath));
                            }
                            catch (Exception oEx)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                    ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                    new object[]
                                    {
                                        DialogMessages.LOG_FOLDERNOTPROCESSED_ENSUREPHYSICALPATHFORFILEEXITS,
                                        physicalPath,
                                        oEx.Message
                                    });
                            }
                        }

                        // When folder overwrite and _isSubfile are both set, the file is counted
                        // as imported under the overwrite status. The method still returns false,
                        // so the caller is told not to go on with it here. In every other case the
                        // file is counted as ignored.
                        if (_isFolderOverWrite & _isSubfile)
                        {
                            activityLog.Status = DialogMessages.TASK_FILEMIGRATED_OVERWRITE;
                            if (_isTaskValidationRun)
                            {
                                activityLog.Remarks = activityLog.Status;
                                // On validation runs both branches overwrite Result with 8 and
                                // copy Status into Remarks. On normal runs, the overwrite branch
                                // leaves Result unset.
                                activityLog.Result = 8;
                            }

                            IncrementFileImported(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);
                        }
                        else
                        {
                            activityLog.Result = 20;
                            activityLog.Status = DialogMessages.TASK_FILEIGNORED;
                            if (_isTaskValidationRun)
                            {
                                activityLog.Remarks = activityLog.Status;
                                activityLog.Result = 8;
                            }

                            IncrementFileIgnored(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);
                        }

                        // The date and TrackProcess call are shared by both branches, so each
                        // existing-file outcome is logged exactly once.
                        activityLog.ActivtyDate = DateTime.Now;                           
                        TrackProcess(activityLog);
                        return false;
                        #endregion
                    }

                    // Check file name restrictions
                    if (!IsValidFileName(spFileUpload.DestinationLocation, spFileUpload.GetWeb().RequestManager.IsOffice365Site, isSP2013orgreater))
                    {
                        #region Logic to check invalid name

                        if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                        {
                            try
                            {
                                fileSize = GetSizeFromBytesToKB(File.GetFileLength(physicalPath));
                            }
                            catch (Exception oEx)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                    ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                    new object[]
                                    {
                                    DialogMessages.LOG_FOLDERNOTPROCESSED_ENSUREPHYSICALPATHFORFILEEXITS,
                                        physicalPath,
                                        oEx.Message
                                    });
                            }
                        }

                        // A destination name that fails IsValidFileName is rejected with Result -7
                        // and the invalid-characters remark. It is counted as an error against the
                        // parent folder.
                        activityLog.ActivtyDate = DateTime.Now;
                        activityLog.Result = -7;
                        activityLog.Remarks = DialogMessages.TASK_DOWNLOAD_CONTAINSINVALIDCHARACTERS;

                        if (_isTaskValidationRun)
                        {
                            activityLog.Status = DialogMessages.STATUSERROR;
                        }
                        else
                        {
                            activityLog.Status = DialogMessages.TASK_FILENOTMIGRATED;
                        }

                        TrackProcess(activityLog);
                        IncrementFileError(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);
                        return false;

                        #endregion
                    }

                    // Check file name length restriction
                    if (!IsValidLength(spFileUpload.DestinationLocation, spFileUpload.GetWeb().RequestManager.IsOffice365Site))
                    {
                        #region Logic to check invalid File Length.

                        if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                        {
                            // Unlike the other size reads, this one is not wrapped in its own try.
                            // If it throws, the exception goes to the outer handler, and the file
                            // is neither tracked nor counted.
                            fileSize = GetSizeFromBytesToKB(File.GetFileLength(physicalPath));
                        }

                        // Length violations use Result -8. The status differs on validation runs,
                        // and the remark depends on whether the site is Office 365.
                        activityLog.Result = -8;
                        activityLog.ActivtyDate = DateTime.Now;
                        if (_isTaskValidationRun)
                        {
                            activityLog.Status = DialogMessages.TASK_STATUSLENGTHERROR;
                        }
                        else
                        {
                            activityLog.Status = DialogMessages.TASK_FILENOTMIGRATED;
                        }
                        if (spFileUpload.GetWeb().RequestManager.IsOffice365Site)
                        {
                            activityLog.Remarks = DialogMessages.TASK_DOWNLOADLENGTHOFFILENAMEEXCEEDED_O365;
                        }
                        else
                        {
                            activityLog.Remarks = DialogMessages.TASK_DOWNLOADLENGTHOFFILENAMEEXCEEDED;
                        }
                        TrackProcess(activityLog);
                        IncrementFileError(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);
                        return false;

                        #endregion
                    }

                    #region Import Condition

                    // The import condition runs last. PrepareMetadataRule prepares the rule data
                    // for this file, and the row is then rebuilt the same way as in the
                    // incremental stage. This row is passed only to ValidateMetadataRule; it is
                    // not added to the table.
                    if (_taskSettings.Rule.ApplyImportCondition)
                    {
                        PrepareMetadataRule(fileItem, physicalPath);

                        if (_fileMetadataRuleTable != null)
                        {
                            // When _fileMetadataRuleTable is null, currentRow keeps the row from
                            // the incremental stage, or null if that stage did not run.
                            currentRow = _fileMetadataRuleTable.NewRow();
                            currentRow =
                                CopyMetadataRowIntoMetadataRuleRow(
                                    RetrieveMetadataRow(physicalPath, logicalPath, itemIndex, false),
                                    currentRow, false);
                            if (_taskType != TaskType.IntegratedSearchPropagation
                                && _taskType != TaskType.SearchPropagation)
                            {
                                FileInfo fileInfo = default(FileInfo);
                                try
                                {
                                    bool excForPath = false;
                                    try
                                    {
                                        // Same PathTooLongException fallback as in the incremental
                                        // stage, so the rule sees the same default columns
                                        // whichever path is taken.
                                        fileInfo = new System.IO.FileInfo(physicalPath);
                                    }
                                    catch (PathTooLongException ex1)
                                    {
                                        excForPath = true;
                                    }
                                    currentRow = CopyFileSystemPropertiesIntoMetadataRuleRow(path, currentRow);
                                    currentRow = CopyFileSystemAdvancedPropertiesIntoMetadataRuleRow(path, currentRow);


                                    if (excForPath == false)
                                    {
                                        currentRow = CopyDefaultValueIntoMetadataRuleRow(
                                            fileInfo.CreationTime,
                                            fileInfo.LastWriteTime,
                                            fileInfo.LastAccessTime,
                                            fileInfo.Extension,
                                            fileInfo.Length / 1024,
                                            fileInfo.Name,
                                            false,
                                            currentRow);
                                    }
                                    else
                                    {
                                        try
                                        {
                                            File.Name(physicalPath, false);
                                            string currentExtension = File.Extention(physicalPath);
                                            FileContentProperties fileContentProperties = File.GetFileProperties(physicalPath);

                                            currentRow = CopyDefaultValueIntoMetadataRuleRow(
                                                    fileContentProperties.CreationTime,
                                                    fileContentProperties.LastWriteTime,
                                                    fileContentProperties.LastAccessTime,
                                                    currentExtension,
                                                    fileContentProperties.FileLength / 1024,
                                                    fileContentProperties.FileName,
                                                    false,
                                                    currentRow);
                                        }
                                        catch (Exception e)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                            Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                            ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                            new object[] { e.Message, e.StackTrace });
                                            // The rule check below still runs on the partly filled
                                            // row.
                                            fileValidationResult = false;
                                        }
                                    }

                                }
                                catch (Exception oEx)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                    ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                    new object[] { oEx.Message, oEx.StackTrace });
                                    fileValidationResult = false;
                                }
                            }
                        }

                        // To Avoid Import
                        MetadataRuleValidationResult currentValidationResult = MetadataRuleValidationResult.ErrorOccurred;
                        string ruleViolatedMessage = string.Empty;
                        // ApplyImportCondition is already known to be true here. The real test is
                        // whether _fileImportConditionQuery is empty, and an empty query lets the
                        // file pass.
                        if (_taskSettings.Rule.ApplyImportCondition && !String.IsNullOrEmpty(_fileImportConditionQuery))
                        {
                            // Outcomes: Satisfied with ImportIfRuleSatisfied passes, NotSatisfied
                            // without it passes, and ErrorOccurred fails as an error. Satisfied
                            // without ImportIfRuleSatisfied, or NotSatisfied with it, leaves the
                            // result false, and the file is treated as ignored below.
                            currentValidationResult = ValidateMetadataRule(currentRow, false, out ruleViolatedMessage);

                            if ((currentValidationResult == MetadataRuleValidationResult.Satisfied)
                                && (_taskSettings.Rule.ImportIfRuleSatisfied))
                            {
                                fileValidationResult = true;

                                // Any other cases, need to bypass, its handled else condition
                            }
                            else if ((currentValidationResult == MetadataRuleValidationResult.NotSatisfied)
                                && (!_taskSettings.Rule.ImportIfRuleSatisfied))
                            {
                                fileValidationResult = true;

                                // Any other cases, need to bypass
                            }
                            else if (currentValidationResult == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                fileValidationResult = false;

                                // Any other cases, need to bypass
                            }
                        }
                        else
                        {
                            fileValidationResult = true;
                        }

                        if (!fileValidationResult)
                        {
                            if (currentValidationResult == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                                {
                                    fileSize = GetSizeFromBytesToKB(File.GetFileLength(physicalPath));
                                }
                                // A rule error uses Result -704 and the rule's violation message
                                // as the remark, and counts an error against the parent folder.
                                activityLog.Result = -704;
                                activityLog.Status = DialogMessages.STATUS_FILEIMPORTCONDITIONJOBFAILED;
                                activityLog.Remarks = ruleViolatedMessage;
                                activityLog.ActivtyDate = DateTime.Now;
                                IncrementFileError(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);
                            }
                            else
                            {
                                if (_taskType != TaskType.IntegratedSearchPropagation && _taskType != TaskType.SearchPropagation)
                                {
                                    fileSize = GetSizeFromBytesToKB(File.GetFileLength(physicalPath));
                                }
                                // A rule mismatch uses Result 20 and counts the file as ignored.
                                // Both ImportIfRuleSatisfied settings record the NotSatisfied
                                // status, and Remarks copies it only on validation runs.
                                activityLog.Result = 20;
                                activityLog.ActivtyDate = DateTime.Now;
                                if (_taskSettings.Rule.ImportIfRuleSatisfied)
                                {

                                    activityLog.Status = NotSatisfied;
                                    if (_isTaskValidationRun)
                                    {
                                        activityLog.Remarks = activityLog.Status;
                                    }
                                }
                                else
                                {
                                    activityLog.Status = NotSatisfied;
                                    if (_isTaskValidationRun)
                                    {
                                        activityLog.Remarks = activityLog.Status;
                                    }
                                }
                                IncrementFileIgnored(itemIndex, spFileUpload.GetParentFolder().DestinationLocation, fileSize);
                            }
                            
                            // A single TrackProcess call covers both the error and the ignored
                            // outcome.
                            TrackProcess(activityLog);
                        }
                    }
                    else
                    {
                        // With no import condition configured, every file that got this far
                        // passes.
                        fileValidationResult = true;
                    }

                    #endregion
                }
                else
                {
                    return false;
                }
            }
            catch (Exception oEx)
            {
                // Returns false, because fileValidationResult becomes true only after the last
                // statement that can throw. A file that hits this handler is logged here but gets
                // no activity-log entry or counter.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        Resources.GetResource(ResourceKeys.RC_EVENTLOGEVENTSOURCE),
                                        ResourceConstants.RC_EVENTLOGPREPAREANDCHECKFILEMETADATA,
                                        new object[] { DialogMessages.STOPPEDIMPORTINGONCEKFOREXCEPTION, oEx.Message });
            }
            // True means the file passed every gate and may go on to metadata preparation and
            // upload.
            return fileValidationResult;
        }
    }
}

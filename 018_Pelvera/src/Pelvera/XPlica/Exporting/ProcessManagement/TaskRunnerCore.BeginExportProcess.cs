/*
 * Prepares a task runner for an export or migration run and reports whether that setup succeeded.
 * BeginExportProcess first loads lookup metadata, the mapping and option templates and the proxy
 * port settings. It then reads the batch file, builds the reporting, audit and rule tables for
 * task types outside the file-list decider group, and works out how many source rows there are and
 * how much progress each row is worth. Last, it opens a pair of readers on the chosen source file.
 * PrepareAuditInformation points the audit CSV at a per-task folder and loads any items it already
 * lists, so earlier imported items are known before the run starts.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Resources;
using Pelvera.Windows.Application.Statistics;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Crypto;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.FileMigration;
using Pelvera.XPlica.Exporting.Model.UserGroupMigration;
using Pelvera.XPlica.Exporting.Model.ExcelMigration;
using Pelvera.XPlica.Exporting.Dialogs;
using Pelvera.XPlica;
using Pelvera.SharePoint;
using Pelvera.Common;
using Pelvera.Xplica.Tables;
using Pelvera.Common.Logging;
using Pelvera.DMS;
using Pelvera.XPlica.Exporting.Logging;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.Utilities;
using System.Security;
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region BeginExportProcess - Prepare TaskRunner for Migration Process
        /// <summary>
        /// Returns false only when loading a template or the proxy settings throws. Every other
        /// path returns true, so trouble in the metadata, batch file or reader setup does not show
        /// up in the return value here.
        /// </summary>
        internal override bool BeginExportProcess()
        {
            ProductStatisticsManager.CreateInstance();
            
           

            // A configured metadata file sets _doesMetadataFileExists to an empty string, and a
            // missing one sets it to the VA704 resource string. The empty value therefore marks
            // that a metadata file was given.
            if (_taskSettings.Lookup.MetadataFile != "")
            {
                _doesMetadataFileExists = "";
                if (_taskSettings.IsBatchFileUsedAsLookupFile)
                {
                    // The count written through the out parameter does not last, because both
                    // branches of the reimport check further down assign _importSourceCount again.
                    ReadExternalMetadataTableAsPage(out _importSourceCount);
                }
                else
                {
                    ReadExternalMetadataTable();
                }
            }
            else
            {
                _doesMetadataFileExists = ResourcestringManager.VA704;
            }
            // A failure in any template load is logged and the method returns false, so the run
            // does not go on with settings that were not loaded.
            try
            {
                // The user, domain and permission mappings all come from
                // UserMappingSettings.CreateInstance. They differ only in which of the four
                // boolean flags is true: the first, second or third.
                _userMappingSettings = UserMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false, false);
                _domainMappingSettings = UserMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false, false);
                _columnMappingSettings = MappingSettings.CreateInstance(_taskSettings.Lookup.ColumnMappingTemplate, false);
                _columnCreationOptionsManager = ColumnCreationOptionsmanager.CreateInstance(_taskSettings.Lookup.ColumnCreationOptionTemplateName, false);
                _listTemplateOptionsManager = ListTemplateOptionsManager.CreateInstance(_taskSettings.Lookup.ListCreationOptionTemplateName,false);
                _permissionMappingSettings = UserMappingSettings.CreateInstance(_taskSettings.Lookup.PermissionMappingTemplate, false, false, true, false);
                // The proxy settings are deserialized from the config folder path joined with
                // HttpFile. When the result is null, the source and destination server names and
                // ports in BatchOptions keep the values they already had.
                _portSettings = XmlSerializationManager<HttpProxySettings>.Deserialize(TaskManagerBase.ConfigFolderPath + XPlicaProductInformation.HttpFile);
                if (_portSettings != null)
                {
                    _taskSettings.BatchOptions.SourceServerName = _portSettings.SourceServerName;
                    _taskSettings.BatchOptions.SourcePortAddress = _portSettings.SourceAgentPort;
                    _taskSettings.BatchOptions.DestinationServerName = _portSettings.TargetServerName;
                    _taskSettings.BatchOptions.DestinationPortAddress = _portSettings.TargetAgentPort;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourcestringManager.VA768, XPlicaProductInformation.ProductName, ex.Message);
                return false;
            }

            //Read Batch File
            if ((_taskType == TaskDescription.FileToSPFilel || _taskType.Contains(TaskDescription.ExportToSPFileListdecider))
                && _taskSettings.BatchOptions.BatchFileName != "")
            {
                // The batch file is read only when the task is FileToSPFilel or contains the
                // decider text, and only when a batch file name is set. Otherwise
                // _doesBatchFileExists holds VA704, following the same marker rule as the metadata
                // file.
                _doesBatchFileExists = "";
                ReadBatchFile();
            }
            else
            {
                _doesBatchFileExists = ResourcestringManager.VA704;
            }
            // Any task type whose text contains the decider value skips the reference settings,
            // the process tracking, the audit table and the rule tables.
            if (!_taskType.Contains(TaskDescription.ExportToSPFileListdecider))
            {
                //Prepare Target Provided Taskbase Reference Table
                PrepareReferenceSettings();
                
                TrackTaskProcessDetails();

                //Prepare Process Reporting Tables
                TrackListItemProcessCount();

                //initiate ImportedItems Table Structure 
                PrepareAuditInformation();
                // The metadata rule tables are built only if at least one of the web, list, folder
                // or item levels applies a migration condition.
                if (_taskSettings.WebRuleSettings.ApplyMigrationCondition || _taskSettings.ListRuleSettings.ApplyMigrationCondition 
                    || _taskSettings.FolderRuleSettings.ApplyMigrationCondition || _taskSettings.ItemRuleSettings.ApplyMigrationCondition)
                {
                    PrepareMetadataRuleTableStructure();
                }
            }
            _importSourceIndex = -1;
            if (!_isTaskReimport)
            {

                _importSourceCount = _taskSettings.ExportItems.GetTotalRowCount();
                // A redo run loads the reimport activity log from the task-run folder. Its row
                // count still comes from ExportItems, not ReimportItems.
                if (_isRedo)
                {
                    string filePath = _taskRunUpdationPath + "\\" + TaskDescription.ReimportLogFile;
                    _taskSettings.LoadReimportActivityTable(filePath);
                }

            }
            else
            {

                // In a reimport, the activity log is loaded before the row count is read from
                // ReimportItems.
                string filePath = _taskRunUpdationPath + "\\" + TaskDescription.ReimportLogFile;
                _taskSettings.LoadReimportActivityTable(filePath);
                _importSourceCount = _taskSettings.ReimportItems.GetTotalRowCount();
            }
            // Gives the percentage that each source row adds to overall progress. For example, 200
            // rows give 0.5. With 0 rows, the double division gives positive infinity instead of
            // throwing.
            _overallProgressIndex = (1d / _importSourceCount) * 100;
            ProcessIndexMax = 1;
            ProcessIndex = 0;
            string filepath1 = string.Empty;
            string spreadsheet = string.Empty;
           
                // A string switch matches exactly, so a task type that only contains the decider
                // text falls through with no case. filepath1 then stays empty and is handled by
                // the text-reader branch. For the four migration types, a retry reads the internal
                // retry file with no sheet name, and a normal run reads the batch file and its
                // sheet.
                switch (_taskType)
                {
                    case TaskDescription.FileToSPFilel:
                        filepath1 = _taskSettings.ExportItems.FileName;
                        break;
                    case TaskDescription.FileToSPListReimport:
                        filepath1 = _taskSettings.ReimportItems.FileName;
                        break;
                    case TaskDescription.ExportToSPFileListdecider:
                        filepath1 = _taskSettings.BatchOptions.BatchFileName;
                        spreadsheet = _taskSettings.BatchOptions.BatchSheetName;
                        break;
                    case TaskDescription.FilterAndExport:
                        filepath1 = _taskSettings.BatchOptions.BatchFileName;
                        spreadsheet = _taskSettings.BatchOptions.BatchSheetName;
                        break;
                    case TaskDescription.FileToSPListMigration:
                        if (_taskSettings.retry.option == RetryOptions.Yes)
                        {
                            filepath1 = _taskSettings.BatchOptions.InternalItemsToRetryFile;
                        }
                        else
                        {
                            filepath1 = _taskSettings.BatchOptions.BatchFileName;
                            spreadsheet = _taskSettings.BatchOptions.BatchSheetName;
                        }
                        break;
                    case TaskDescription.FileToSPLibMigration:
                        if (_taskSettings.retry.option == RetryOptions.Yes)
                        {
                            filepath1 = _taskSettings.BatchOptions.InternalItemsToRetryFile;
                        }
                        else
                        {
                            filepath1 = _taskSettings.BatchOptions.BatchFileName;
                            spreadsheet = _taskSettings.BatchOptions.BatchSheetName;
                        }
                        break;
                    case TaskDescription.FileToCSFileListMigration:
                        if (_taskSettings.retry.option == RetryOptions.Yes)
                        {
                            filepath1 = _taskSettings.BatchOptions.InternalItemsToRetryFile;
                        }
                        else
                        {
                            filepath1 = _taskSettings.BatchOptions.BatchFileName;
                            spreadsheet = _taskSettings.BatchOptions.BatchSheetName;
                        }
                        break;
                    case TaskDescription.FileToCSFileLibMigration:
                        if (_taskSettings.retry.option == RetryOptions.Yes)
                        {
                            filepath1 = _taskSettings.BatchOptions.InternalItemsToRetryFile;
                        }
                        else
                        {
                            filepath1 = _taskSettings.BatchOptions.BatchFileName;
                            spreadsheet = _taskSettings.BatchOptions.BatchSheetName;
                        }
                        break;
                }
                // The extension test ignores case, so .XLSX also counts. Two separate
                // OpenXmlManager instances are opened on the same file and sheet, one for
                // ExportItems and one for Lookup. Only the first has IsPreparation set to false.
                if (filepath1.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                {
                    _openXmlManager = new OpenXmlManager();
                    _openXmlManager.Initialize(filepath1, spreadsheet);
                    _openXmlManager.IsPreparation = false;
                    _taskSettings.ExportItems.OpenXMLReader = _openXmlManager;
                   m_openXmlManager = new OpenXmlManager();
                    m_openXmlManager.Initialize(filepath1, spreadsheet);
                    _taskSettings.Lookup.OpenXMLReader = m_openXmlManager;
                }
                else
                {
                    // The first text reader goes to ReimportItems in a reimport and to ExportItems
                    // otherwise. The second reader, opened on the same file, always goes to
                    // Lookup.
                    _textReader = new Pelvera.Windows.Application.Data.TextReader();
                    _textReader.InitializeReader(filepath1);
                    if (!_isTaskReimport)
                    {
                        _taskSettings.ExportItems.Reader = _textReader;
                    }
                    else
                    {
                        _taskSettings.ReimportItems.Reader = _textReader;
                    }
                    
                    m_textReader = new Pelvera.Windows.Application.Data.TextReader();
                    m_textReader.InitializeReader(filepath1);
                    _taskSettings.Lookup.Reader = m_textReader;
                }
            
                return true;
        }
        #endregion

        #region PrepareAuditInformation - Initiate CSV File to store Migrated Item Details

        /// <summary>
        /// Builds the path TaskAuditsPath\ImportedItemDetails\&lt;task
        /// name&gt;\ImportedItemDetails.csv. For a task named T1, the file is
        /// ImportedItemDetails.csv in the folder ...\ImportedItemDetails\T1. Any exception is
        /// logged under VF73 and swallowed, so the caller carries on with whatever table state was
        /// reached.
        /// </summary>
        internal void PrepareAuditInformation()
        {

            try
            {
                string appDataPath = TaskManagerBase.TaskAuditsPath;
                _importedItemsFolderPath = appDataPath + "\\ImportedItemDetails\\" + _taskName;
                _importedItemsFilePath = _importedItemsFolderPath + "\\ImportedItemDetails.csv";
                if (!Directory.Exists(_importedItemsFolderPath))
                {
                    // The folder is created if it is missing. A new task's first run therefore has
                    // a folder ready even though it has no CSV yet.
                    Directory.CreateDirectory(_importedItemsFolderPath);
                }
                // The migrated-items table structure is created before any load, so rows read from
                // an existing CSV have a table to go into.
                CreateMigratedItemsTable();
                // Only a CSV left by an earlier run is loaded. If the file is absent, the table
                // stays empty.
                if (System.IO.File.Exists(_importedItemsFilePath))
                {
                    LoadImportedItemsIntoDatatable(_importedItemsFilePath);   
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourcestringManager.VF73, XPlicaProductInformation.ProductName, ex.Message);
            }
        }
        #endregion
    
    }
}

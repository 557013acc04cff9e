/*
 * Gets the importer ready before items are processed. It loads an optional column-mapping template
 * and logs whether a batch file and a metadata file are present. It then saves the summary, state
 * and dataset rows and builds the document table. For SharePoint and file-share sources it also
 * sets up a per-database batch folder and loads any saved project records. Last, it fixes the item
 * total and the per-item progress step.
 */
using System.IO;
using Pelvera.DocKIT;
using Pelvera.Dockit.Importing;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Dockit.Importing.Model;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        internal override bool PrepareImport()
        {
            // A mapping is loaded only under the template option; if Load returns null, rowMapper
            // keeps its earlier value.
            if (AppConfig2.DateFormats.MappingOption == ColumnMappingOptions.UseMappingTemplate)
            {
                mappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Load(AppConfig2.DateFormats.MappingTemplatePath);
                if (mappingSettings != null)
                {
                    rowMapper = mappingSettings.GetRowMapper();
                }
            }
            isPrepared = true;
            // A file-share source with an empty metadata reader setting counts as having no batch
            // file; every other case stores and logs Yes.
            if (sourceType == Resources.ResourceStrings.SourceFileShare() && AppConfig2.Session.MetadataReader == "")
            {
                batchFileExists = Resources.ResourceStrings.TextNo();
                LogActivity(TaskActivityType.DoesBatchFileExist, Resources.ResourceStrings.TextNo()); // Does batch file exist.
            }
            else
            {
                batchFileExists = Resources.ResourceStrings.TextYes();
                LogActivity(TaskActivityType.DoesBatchFileExist, Resources.ResourceStrings.TextYes()); // Does batch file exist.
            }
            if (AppConfig2.DateFormats.CsvFilePath != "")
            {
                metadataFileExists = "";
                // SharePoint sources, and file shares whose batch file isn't current, use the
                // plain load; all other cases also take totalItemCount from the metadata files.
                if (sourceType == Resources.ResourceStrings.SourceSharePoint() || (sourceType == Resources.ResourceStrings.SourceFileShare() && !IsBatchFileCurrent))
                {
                    TryLoadMetadataFiles();
                }
                else
                {
                    TryLoadMetadataFilesWithSize(out totalItemCount);
                }
            }
            else
            {
                metadataFileExists = Resources.ResourceStrings.TextNo();
                LogActivity(TaskActivityType.DoesMetadataFileExist, Resources.ResourceStrings.TextNo()); // Does metadata file exist.
            }
            UpsertSummaryRow();
            SaveStateRow();
            SaveDataSet();
            BuildDocumentTable();
            if (sourceType == Resources.ResourceStrings.SourceSharePoint() || sourceType == Resources.ResourceStrings.SourceFileShare())
            {
                string taskBatchPath = global::Evaluation.FileInspector.GetTaskBatchPath(); // Task Batch path
                // The folder is the task batch path, a separator, then databaseName; the project
                // file name is appended straight onto that folder string.
                batchTaskFolder = taskBatchPath + Resources.ResourceStrings.PathSeparator() + databaseName; // Batch task folder
                projectFilePath = batchTaskFolder + Resources.ResourceStrings.ProjectFileName();
                if (!System.IO.Directory.Exists(batchTaskFolder)) { System.IO.Directory.CreateDirectory(batchTaskFolder); }
                // The record table is created every time, but records are loaded only when a
                // project file already exists.
                CreateRecordTable();
                if (System.IO.File.Exists(projectFilePath)) { LoadRecordsFromFile(projectFilePath); }
            }
            // -1 means no item has been handled yet.
            currentItemIndex = -1L;
            if (sourceType == Resources.ResourceStrings.SourceSharePoint() || sourceType == Resources.ResourceStrings.SourceFileShare())
            {
                if (isIncremental)
                {
                    // For file shares, an incremental run sets AlreadyImportedFiles to null;
                    // SharePoint keeps its list.
                    if (sourceType != Resources.ResourceStrings.SourceSharePoint())
                    {
                        AppConfig2.AlreadyImportedFiles = null;
                    }
                    totalItemCount = AppConfig2.LibraryQuery.SourceTable.Rows.Count;
                }
                else
                {
                    totalItemCount = AppConfig2.LibraryQuery.GetItemCount();
                }
            }
            // Each item's share of 100 percent, e.g. 200 items give 0.5; other source types keep
            // any total set earlier.
            progressStep = 1d / totalItemCount * 100d;
            TotalProgressUnits = 1d;
            CompletedProgressUnits = 0d;
            AppConfig2.MatchColumnIndex = AppConfig2.LibraryQuery.MatchingColumnIndex;
            AppConfig2.MatchFieldIndex = AppConfig2.LibraryQuery.MatchingFieldIndex;
            // Preparation always reports success.
            return true;
        }
    }
}

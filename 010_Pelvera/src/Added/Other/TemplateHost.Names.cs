// MetadataImport's import project base (TemplateHost) under the names ImportDocument calls it by, missing from the
// first commit. They are the task settings' own (DocKIT's TaskBase), the same that MetadataImport's ExportJob reads
// through ExportContracts.ImportTaskBase's names (given in brackets).
namespace MetadataImport
{
    public abstract partial class TemplateHost
    {
        /// <summary>The task type, which picks the handlers (GetTaskType).</summary>
        protected string GetWorkingMode()
        {
            return TaskType;
        }

        /// <summary>The saved settings to read, "" for a task not saved yet (GetSavedSettingsFile).</summary>
        protected string GetSelfPath()
        {
            return System.IO.File.Exists(TaskSettingsFile) ? TaskSettingsFile : "";
        }

        /// <summary>Reads and saves the settings in the given folder instead of the tasks folder (SetCustomFilePath).</summary>
        protected void SetCustomFilePath(string settingsPath)
        {
            TaskSettingsPath = settingsPath;
        }

        /// <summary>Takes the task type and source task from the settings just read (ReadTaskDetails).</summary>
        protected void EraseObsoleteAttributes()
        {
            RetrieveTaskDetailsFromDataSet();
        }

        /// <summary>Marks the settings to be written by the next Save (SetSaveRequested).</summary>
        protected void IsReCreateProcess(bool value)
        {
            SetDirty(value);
        }

        /// <summary>The task's folder, where the reports are copied (GetTaskFolderPath).</summary>
        protected string GetSynchronizedTextFilePath()
        {
            return TaskSettingsFolderPath;
        }

        /// <summary>The task name, which identifies the task to the source handler (GetTaskName).</summary>
        protected string GetDocumentStorageServer()
        {
            return TaskName;
        }

        /// <summary>The task's list of items to import, the export handler's file (GetTaskSettingsCSVFile).</summary>
        protected string GetDestinationSharePointObjectName()
        {
            return TaskSettingsCSVFile;
        }

        /// <summary>The task's list of processed items, the table handler's file (GetTaskSettingsProcessedItemsFile).</summary>
        protected string GetSourceSite()
        {
            return TaskSettingsProcessedItemsFile;
        }
    }

    /// <summary>The OLE DB connection string of a metadata or data file (Contracts.ConnectionStringHelper).</summary>
    internal static class DataFileConnection
    {
        internal static string Build(string filePath, ref string tableName)
        {
            return Contracts.ConnectionStringHelper.Build(filePath, ref tableName);
        }
    }
}

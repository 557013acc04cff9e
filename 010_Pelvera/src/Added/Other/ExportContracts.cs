// The other version's settings bases (namespace ExportContracts), missing from the first commit. Its typed settings
// tables (App.Models, App.Permissions) keep one row like Contracts' EditableRowBase (DocKIT's SingleRowTable); its
// import task settings (App.Models.ImportJob, MetadataImportSet) are DocKIT task settings (TaskBase: task name and type, GenerateStructure, Save); its product
// settings (ExportWriter: the list delimiter) are DocKIT's ProductSettings, and its file connection builder is DocKIT's
// FileInfoFetcher.
using System.Data;
using Pelvera.DocKIT;

namespace ExportContracts
{
    /// <summary>A settings table with one working row: the other version's one-row table (Contracts.EditableRowBase,
    /// DocKIT's SingleRowTable), with the names App.Models' tables (SettingsRow, OptionsRow) read it by too.</summary>
    public abstract class SettingsRecord : Contracts.EditableRowBase
    {
        protected DataTable dataTable { get { return m_DataTable; } set { m_DataTable = value; } }
        protected DataRow dataRow { get { return m_DataRow; } }
        protected string columnName { get { return m_FieldName; } set { m_FieldName = value; } }
    }

    /// <summary>An import task's settings: DocKIT's task settings base, with the names App.Models' task settings read
    /// it by (Export.Data's ImportJob reads the same as GetDataSet, GetProcessType, GetTaskIdentification and
    /// GetTaskDirectory).</summary>
    public abstract class ImportTaskBase : TaskBase
    {
        protected ImportTaskBase(string taskName, string taskType) : base(taskName, taskType)
        {
        }

        private bool saveRequested;

        /// <summary>Writes the settings only when the task asked for it (SetSaveRequested) since the last save.</summary>
        public override bool Save()
        {
            if (!saveRequested)
            {
                return true;
            }
            saveRequested = false;
            return base.Save();
        }

        /// <summary>Marks the settings to be written by the next Save.</summary>
        protected void SetSaveRequested(bool value)
        {
            saveRequested = value;
        }

        /// <summary>The saved settings to read ("" for a task not saved yet).</summary>
        protected string GetSavedSettingsFile()
        {
            return System.IO.File.Exists(TaskSettingsFile) ? TaskSettingsFile : "";
        }

        /// <summary>Reads and saves the settings in the given folder instead of the tasks folder.</summary>
        protected void SetCustomFilePath(string settingsPath)
        {
            TaskSettingsPath = settingsPath;
        }

        /// <summary>Takes the task type and source task from the settings just read.</summary>
        protected void ReadTaskDetails()
        {
            RetrieveTaskDetailsFromDataSet();
        }

        /// <summary>The task's list of items to import (written on Save, read back into the row cache).</summary>
        protected string GetTaskSettingsCSVFile()
        {
            return TaskSettingsCSVFile;
        }

        /// <summary>The task's list of processed items (MetadataImport's ExportJob writes its DataWriter there; TemplateHost
        /// names it GetSourceSite).</summary>
        protected string GetTaskSettingsProcessedItemsFile()
        {
            return TaskSettingsProcessedItemsFile;
        }

        /// <summary>True for a task created through the re-import feature, whose rows carry complete paths.</summary>
        protected bool IsCreatedThroughReimport()
        {
            return CreatedThroughReimportFeature;
        }

        /// <summary>The task's settings tables.</summary>
        protected DataSet GetSettingsDataSet()
        {
            return Dataset;
        }

        /// <summary>The task type.</summary>
        protected string GetTaskType()
        {
            return TaskType;
        }

        /// <summary>The task name, which identifies the task.</summary>
        protected string GetTaskName()
        {
            return TaskName;
        }

        /// <summary>The task's folder.</summary>
        protected string GetTaskFolderPath()
        {
            return TaskSettingsFolderPath;
        }
    }

    /// <summary>What the other version's import task (DocumentImport ImportTask) offers as a column writer; its callers
    /// use no member of it.</summary>
    public interface IColumnWriter
    {
    }

    /// <summary>The product's settings (DocKIT's ProductSettings), read by the other version's import task for the list
    /// delimiter.</summary>
    public class ExportWriter : ProductSettings
    {
        /// <summary>The delimiter of the list files.</summary>
        public string GetListDelimiter()
        {
            return JetTextDelimiter;
        }
    }

    /// <summary>Builds the OLE DB connection string of a batch or metadata file (DocKIT's FileInfoFetcher).</summary>
    public static class FileConnectionBuilder
    {
        /// <summary>The connection string of the file; the table/sheet name to read comes back in tableName.</summary>
        public static string GenerateConnectionString(string filePath, ref string tableName)
        {
            return FileInfoFetcher.GenerateConnectionString(filePath, ref tableName);
        }
    }
}

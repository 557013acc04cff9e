// The other version's base classes of its settings tables and import projects (namespaces Contracts and Evaluation),
// missing from the first commit. A settings table is the shared DocKIT library's SingleRowTable (one working row
// of one DataTable) under the names the other version's tables (Export.Data, MetadataImport) read it by: each name
// below is one of its three members (the table, the row, the current column name) or its two row checks.
using System.Data;

namespace Contracts
{
    /// <summary>A settings table of one row (Export.Data's ColumnMappingSettings, BufferingSettings, MoveRuleTable …).</summary>
    public abstract class EditableRowBase : Pelvera.DocKIT.SingleRowTable
    {
        /// <summary>The table (ColumnMappingSettings, SiteConnectionSettings, ImportJob).</summary>
        public DataTable Table
        {
            get { return m_DataTable; }
            protected set { m_DataTable = value; }
        }

        /// <summary>The table (BufferingSettings, DocumentMetadataRow, _data_declarations).</summary>
        protected DataTable SettingsTable
        {
            get { return m_DataTable; }
            set { m_DataTable = value; }
        }

        /// <summary>The working row.</summary>
        protected DataRow Row
        {
            get { return m_DataRow; }
        }

        /// <summary>The column the accessor reads or writes next.</summary>
        protected string ColumnName
        {
            get { return m_FieldName; }
            set { m_FieldName = value; }
        }

        protected string CurrentColumn
        {
            get { return m_FieldName; }
            set { m_FieldName = value; }
        }

        /// <summary>True when the table holds a row (the first one becomes the working row).</summary>
        protected bool HasRow()
        {
            return rowExists;
        }

        /// <summary>Adds the working row when the table holds none.</summary>
        protected void EnsureRow()
        {
            checkAndCreateRow();
        }

        /// <summary>An accessor a table keeps beside its row (CustomPropertySource's custom properties).</summary>
        protected Export.Data.CustomPropertyAccessor PropertyAccessor { get; set; }

        /// <summary>Starts the table with one attribute column per (name, type) pair.</summary>
        protected void CreateTable(string tableName, params object[] columns)
        {
            m_DataTable = new DataTable(tableName);
            for (int i = 0; i + 1 < columns.Length; i += 2)
            {
                m_DataTable.Columns.Add(new DataColumn((string)columns[i], (System.Type)columns[i + 1], "", MappingType.Attribute));
            }
        }

        /// <summary>The cell of the working row, or the default when there is no row or the cell is empty.</summary>
        protected T ReadValue<T>(string column, T defaultValue)
        {
            if (!rowExists)
            {
                return defaultValue;
            }
            object value = m_DataRow[column];
            return System.DBNull.Value.Equals(value) ? defaultValue : (T)value;
        }

        /// <summary>Writes the cell of the working row (created when missing); the default is kept as DBNull.</summary>
        protected void WriteValue<T>(string column, T value, T defaultValue)
        {
            checkAndCreateRow();
            m_DataRow[column] = Equals(value, defaultValue) ? System.DBNull.Value : value;
        }
    }

    /// <summary>
    /// An import project (Export.Data's ImportJob and MetadataDataSet; MetadataImport's ImportDocument and ExportJob
    /// through TemplateHost and Evaluation's project base): the shared DocKIT library's task settings base TaskBase
    /// (its settings DataSet built by GenerateStructure, read and saved in the task's folder) under the names these
    /// projects call it by. Save writes only when the project is marked to be saved.
    /// </summary>
    public abstract class DataProjectBase : Pelvera.DocKIT.TaskBase
    {
        private bool dirty;

        protected DataProjectBase(string taskName, string taskType) : base(taskName, taskType)
        {
        }

        public override bool Save()
        {
            if (!dirty)
            {
                return true;
            }
            dirty = false;
            return base.Save();
        }

        public DataSet GetDataSet()
        {
            return Dataset;
        }

        /// <summary>The saved settings to read ("" for a task not saved yet).</summary>
        public string GetFilePath()
        {
            return System.IO.File.Exists(TaskSettingsFile) ? TaskSettingsFile : "";
        }

        public string GetProjectType()
        {
            return TaskType;
        }

        /// <summary>Marks the project to be written by the next Save (MetadataDataSet).</summary>
        public void SetDirty(bool value)
        {
            dirty = value;
        }

        /// <summary>The same mark under the name Export.Data's ImportJob sets it by.</summary>
        public void SetSave(bool value)
        {
            dirty = value;
        }

        // The same base under the names Export.Data's ImportJob reads it by.

        /// <summary>The saved settings to read ("" for a task not saved yet).</summary>
        public string GetLoading()
        {
            return GetFilePath();
        }

        /// <summary>Reads and saves the settings in the given folder instead of the tasks folder.</summary>
        public void SetLoad(string settingsPath)
        {
            TaskSettingsPath = settingsPath;
        }

        /// <summary>Takes the task type and source task from the settings just read.</summary>
        public void OrganizeLoad()
        {
            RetrieveTaskDetailsFromDataSet();
        }

        // The same two under the names MetadataDataSet calls them by.
        public void SetFilePath(string settingsPath)
        {
            SetLoad(settingsPath);
        }

        public void RefreshState()
        {
            OrganizeLoad();
        }

        public string GetProcessType()
        {
            return TaskType;
        }

        public string GetTaskIdentification()
        {
            return TaskName;
        }

        /// <summary>The task's folder.</summary>
        public string GetTaskDirectory()
        {
            return TaskSettingsFolderPath;
        }

        /// <summary>The task's list of items to import (written on Save, read back to count and cache the rows).</summary>
        public string GetDataFilePath()
        {
            return TaskSettingsCSVFile;
        }

        /// <summary>True for a task created through the re-import feature, whose rows carry complete paths.</summary>
        public bool IsReadCompletePath()
        {
            return CreatedThroughReimportFeature;
        }
    }

    /// <summary>The import status that DocumentExporter (App.Importing) reports through.</summary>
    public interface IImportStatus
    {
    }

    /// <summary>A source of rows to import (Export.Data's ImportJob, MetadataImport's ImportDocument and ExportJob).</summary>
    public interface IImportSource
    {
    }
}

namespace Evaluation
{
    /// <summary>MetadataImport's settings table of one row (ImportOptions2, MoveRuleTable), under its own names too.</summary>
    public abstract class RecordBase : Contracts.EditableRowBase
    {
        protected DataTable tableCopy
        {
            get { return m_DataTable; }
            set { m_DataTable = value; }
        }

        protected DataRow objectMapping
        {
            get { return m_DataRow; }
        }

        protected string posMapping
        {
            get { return m_FieldName; }
            set { m_FieldName = value; }
        }
    }

    /// <summary>MetadataImport's import project (ExportJob): an import task's settings, read by the names App.Models'
    /// task settings use too (ExportContracts.ImportTaskBase: GetSettingsDataSet, GetTaskType, GetTaskName, SetSaveRequested …).</summary>
    public abstract class ImportProjectBase : ExportContracts.ImportTaskBase
    {
        protected ImportProjectBase(string projectName, string structureXml) : base(projectName, structureXml)
        {
        }
    }

    /// <summary>Lets a running export job be cancelled (DocumentImporter).</summary>
    public interface IJobCancellation
    {
    }
}

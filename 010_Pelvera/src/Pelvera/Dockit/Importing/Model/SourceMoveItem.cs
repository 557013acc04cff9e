using System;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Single-row table of the "move source files after import" settings of a task
    /// (TaskSettings.SourceMoveItem): what to do with the source files and where to put them.
    /// Written from its callers (TaskRunner.MoveProcess and the importer wizard).
    /// </summary>
    public class SourceMoveItem : SingleRowTable
    {
        /// <summary>
        /// What happens to the source files of a finished import.
        /// </summary>
        public enum MoveOptions
        {
            None,
            MoveAllFiles,
            MoveFilesWithoutWarnings,
            MoveFilesWithWarnings,
            Move,
            Delete,
            ExcludeErrorsAndWarning,
            IncludeWarningsOnly,
            // 027's post-migration page's name of the first move option (its default).
            MoveAfterImport = MoveAllFiles
        }

        private const string TableName = "SourceMoveItem";
        private const string MoveOptionColumn = "MoveOption";
        private const string TargetLocationColumn = "TargetLocation";
        private const string CreateUnavailableFoldersColumn = "CreateUnavailableFolders";
        private const string CreateTimeStampFolderColumn = "CreateTimeStampFolder";
        private const string DeleteExistingFileColumn = "DeleteExistingFile";

        internal SourceMoveItem()
        {
            m_DataTable = new DataTable(TableName);
            m_DataTable.Columns.Add(new DataColumn(MoveOptionColumn, typeof(MoveOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(TargetLocationColumn, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(CreateUnavailableFoldersColumn, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(CreateTimeStampFolderColumn, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(DeleteExistingFileColumn, typeof(bool), "", MappingType.Attribute));
        }

        internal DataTable Table { get { return m_DataTable; } }

        public MoveOptions MoveOption
        {
            get { return (MoveOptions)Get(MoveOptionColumn, MoveOptions.None); }
            set { Set(MoveOptionColumn, value); }
        }

        public string TargetLocation
        {
            get { return (string)Get(TargetLocationColumn, string.Empty); }
            set { Set(TargetLocationColumn, value); }
        }

        public bool CreateUnavailableFolders
        {
            get { return (bool)Get(CreateUnavailableFoldersColumn, false); }
            set { Set(CreateUnavailableFoldersColumn, value); }
        }

        public bool CreateTimeStampFolder
        {
            get { return (bool)Get(CreateTimeStampFolderColumn, false); }
            set { Set(CreateTimeStampFolderColumn, value); }
        }

        public bool DeleteExistingFile
        {
            get { return (bool)Get(DeleteExistingFileColumn, false); }
            set { Set(DeleteExistingFileColumn, value); }
        }

        private object Get(string column, object defaultValue)
        {
            if (rowExists == false || m_DataRow[column] == DBNull.Value) { return defaultValue; }
            return m_DataRow[column];
        }

        private void Set(string column, object value)
        {
            checkAndCreateRow();
            m_DataRow[column] = value;
        }
    }
}

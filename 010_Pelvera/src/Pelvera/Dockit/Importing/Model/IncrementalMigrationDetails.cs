using System;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Single-row table of a task's incremental import settings (TaskSettings.IncrementalMigrationDetails): whether
    /// only changed source items are imported, and which change window counts. Written from its callers (the file
    /// options page and the runner's change filter).
    /// </summary>
    public partial class IncrementalMigrationDetails : SingleRowTable
    {
        /// <summary>
        /// The change windows the runner's filter knows.
        /// </summary>
        public enum ChangedTypes
        {
            Today,
            Yesterday,
            This7days,
            Last7days,
            Last14days,
            ThisMonth,
            LastWeek,
            LastMonth,
            LastNDays,
            Custom
        }

        private const string TableName = "IncrementalMigrationDetails";
        private const string PerformColumn = "PerformIncrementalMigration";
        private const string SinceLastUpdateColumn = "SinceLastUpdate";
        private const string SinceLastImportColumn = "SinceLastImport";
        private const string ChangedColumn = "Changed";
        private const string ChangedTypeColumn = "ChangedType";
        private const string NDaysColumn = "NDays";

        internal IncrementalMigrationDetails()
        {
            m_DataTable = new DataTable(TableName);
            m_DataTable.Columns.Add(new DataColumn(PerformColumn, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SinceLastUpdateColumn, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SinceLastImportColumn, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ChangedColumn, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(ChangedTypeColumn, typeof(ChangedTypes), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(NDaysColumn, typeof(string), "", MappingType.Attribute));
        }

        internal DataTable Table { get { return m_DataTable; } }

        public bool PerformIncrementalMigration
        {
            get { return (bool)Get(PerformColumn, false); }
            set { Set(PerformColumn, value); }
        }

        public bool SinceLastUpdate
        {
            get { return (bool)Get(SinceLastUpdateColumn, false); }
            set { Set(SinceLastUpdateColumn, value); }
        }

        public bool SinceLastImport
        {
            get { return (bool)Get(SinceLastImportColumn, false); }
            set { Set(SinceLastImportColumn, value); }
        }

        public bool Changed
        {
            get { return (bool)Get(ChangedColumn, false); }
            set { Set(ChangedColumn, value); }
        }

        public ChangedTypes ChangedType
        {
            get { return (ChangedTypes)Get(ChangedTypeColumn, ChangedTypes.Today); }
            set { Set(ChangedTypeColumn, value); }
        }

        public string NDays
        {
            get { return (string)Get(NDaysColumn, string.Empty); }
            set { Set(NDaysColumn, value); }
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

// The names 027's mapping-load page (Wizard/Pages/MappingLoadPage) gives the mapping metadata's members: its selected
// columns are this model's Columns (one row per selected column, saved with the task), added with AddColumn and read
// as Columns; whether the batch file is also the metadata file is kept in the metadata row like the other flags.
using System;
using System.Collections.ObjectModel;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    public partial class Metadata
    {
        private const string MetadataIsBatchFileUsedAsMetadataFile = "IsBatchFileUsedAsMetadataFile";

        public MetadataColumns SelectedColumns
        {
            get { return Columns; }
        }

        /// <summary>False is stored as DBNull, like the row's other flags.</summary>
        public bool IsBatchFileUsedAsMetadataFile
        {
            get
            {
                if (!rowExists || !m_DataTable.Columns.Contains(MetadataIsBatchFileUsedAsMetadataFile))
                    return false;
                object value = m_DataRow[MetadataIsBatchFileUsedAsMetadataFile];
                return !value.Equals(DBNull.Value) && Convert.ToBoolean(value);
            }
            set
            {
                if (!m_DataTable.Columns.Contains(MetadataIsBatchFileUsedAsMetadataFile))
                    m_DataTable.Columns.Add(new DataColumn(MetadataIsBatchFileUsedAsMetadataFile, typeof(bool), "", MappingType.Attribute));
                checkAndCreateRow();
                if (!value)
                    m_DataRow[MetadataIsBatchFileUsedAsMetadataFile] = DBNull.Value;
                else
                    m_DataRow[MetadataIsBatchFileUsedAsMetadataFile] = value;
            }
        }
    }

    public partial class MetadataColumns
    {
        public void AddColumn(string columnName)
        {
            Add(columnName);
        }

        public ReadOnlyCollection<string> Columns()
        {
            return SelectedColumns();
        }
    }
}

using System;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The task's column mapping choice and the mapping template it names, kept in the metadata row with
    /// the other metadata settings (read by the runner, set by the wizard and the task upgrader).
    /// </summary>
    public partial class Metadata
    {
        private const string MetadataColumnMappingOptions = "MetadataColumnMappingOptions";
        private const string MetadataTemplateName = "MetadataTemplateName";

        private void AddMappingColumns()
        {
            m_DataTable.Columns.Add(new DataColumn(MetadataColumnMappingOptions, typeof(ColumnMappingOptions), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(MetadataTemplateName, typeof(string), "", MappingType.Attribute));
        }

        public ColumnMappingOptions ColumnMappingOptions
        {
            get
            {
                if (!rowExists)
                    return ColumnMappingOptions.UseDefault;

                m_FieldName = MetadataColumnMappingOptions;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ColumnMappingOptions.UseDefault
                    : (ColumnMappingOptions)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = MetadataColumnMappingOptions;
                m_DataRow[m_FieldName] = value;
            }
        }

        public string TemplateName
        {
            get
            {
                if (!rowExists)
                    return "";

                m_FieldName = MetadataTemplateName;

                return m_DataRow[m_FieldName].Equals(DBNull.Value)
                    ? ""
                    : m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = MetadataTemplateName;

                if (string.IsNullOrEmpty(value))
                    m_DataRow[m_FieldName] = DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
    }
}

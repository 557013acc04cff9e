/*
 * Holds migration settings as a one-row DataTable with four string columns: migration option,
 * server, port and share path, each mapped as an XML attribute. Each getter reads the single row
 * through the inherited row state and returns a default when no row exists yet or the cell is
 * DBNull. Each setter creates the row on first write and stores an empty string as DBNull, so a
 * cleared value and a never-set value read back the same.
 */
using System.Data;
using Pelvera.DMS;
using Pelvera.DMS.Runner;

namespace Pelvera.Dockit.Importing.Model
{
    public class MigrationOptions : SingleRowTable
    {
        /// <summary>
        /// Codes 0 to 3; MigrationOption below is a string property and does not convert to or from
        /// this enum.
        /// </summary>
        public enum MoveOptions { DoNotMove = 0, ExcludeErrorsAndWarning=1, IncludeWarningsOnly=2, IncludeErrorsAndWarnings=3 }

        /// <summary>
        /// Internal, so only this assembly creates the settings; the table starts with no row, so
        /// every getter returns its default until some setter adds one.
        /// </summary>
        internal MigrationOptions()
        {
            m_DataTable = new DataTable(TaskDataObjectStrings.MigrationOptions());
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.Migration(), typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.Server(), typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.Port(), typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.Path(), typeof(string), "", MappingType.Attribute));
        }

        /// <summary>
        /// Hands out the underlying table itself, so callers can change the row directly and bypass
        /// the empty-to-DBNull rule of the setters.
        /// </summary>
        public DataTable Table
        {
            get { return m_DataTable; }
        }

        public string MigrationOption
        {
            get
            {
                // The default here is TaskDataObjectStrings.MoveOptions(), not the empty string
                // the other three properties fall back to.
                if (rowExists == false)
                    return TaskDataObjectStrings.MoveOptions();

                // m_FieldName is inherited shared state, rewritten before every access so the row
                // lookup hits this property's column.
                m_FieldName = TaskDataObjectStrings.Migration();
                if (System.DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return TaskDataObjectStrings.MoveOptions();

                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = TaskDataObjectStrings.Migration();
                // Empty input becomes DBNull, so the getter returns the default again afterwards;
                // any other text is stored as given.
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        public string ServerName
        {
            get
            {
                // Returns an empty string both for a missing row and for a DBNull cell; PortNumber
                // and ShareLocation follow the same pattern.
                if (rowExists == false) return "";

                m_FieldName = TaskDataObjectStrings.Server();
                if (System.DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return "";

                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = TaskDataObjectStrings.Server();
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// The column is a string, so no numeric check is made on the port; any text is stored.
        /// </summary>
        public string PortNumber
        {
            get
            {
                if (rowExists == false)
                    return "";

                m_FieldName = TaskDataObjectStrings.Port();
                if (System.DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return "";

                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = TaskDataObjectStrings.Port();
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Backed by the Path column.
        /// </summary>
        public string ShareLocation
        {
            get
            {
                if (rowExists == false) return "";

                m_FieldName = TaskDataObjectStrings.Path();
                if (System.DBNull.Value.Equals(m_DataRow[m_FieldName]))
                    return "";

                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = TaskDataObjectStrings.Path();
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
    }
}

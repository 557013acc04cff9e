/*
 * Keeps source-to-target string pairs in a DataTable keyed on the Target column, so each target
 * appears at most once and can be looked up directly. Add inserts a row, GetRow finds one by
 * target, Clear empties the table and Save commits pending row states.
 */
using System.Data;
using Pelvera.DMS.Runner;

namespace Pelvera.Dockit.Importing.Model
{
    public class TaskDomainMapping
    {
        private DataTable m_DataTable;

        internal TaskDomainMapping()
        {
            m_DataTable = new DataTable(TaskDataObjectStrings.TaskDomainMapping());
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.DataObjectId(), typeof(int), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.Source(), typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(TaskDataObjectStrings.Target(), typeof(string), "", MappingType.Attribute));
            m_DataTable.PrimaryKey = new DataColumn[] { m_DataTable.Columns[TaskDataObjectStrings.Target()] };
        }

        internal DataTable Table
        {
            get { return m_DataTable; }
        }

        /// <summary>
        /// A second row with an existing Target, or a null Target, is rejected by the primary-key
        /// constraint with an exception; DataObjectId is left unset.
        /// </summary>
        public void Add(string Source, string Target)
        {
            DataRow row = m_DataTable.NewRow();
            row[TaskDataObjectStrings.Source()] = Source;
            row[TaskDataObjectStrings.Target()] = Target;
            m_DataTable.Rows.Add(row);
        }

        public DataRow GetRow(string Target)
        {
            // Returns null when no row has this target.
            return m_DataTable.Rows.Find(Target);
        }

        public void Clear()
        {
            m_DataTable.Clear();
        }

        public void Save()
        {
            // AcceptChanges only marks rows as unchanged; nothing is written elsewhere by this
            // call.
            m_DataTable.AcceptChanges();
        }

        public DataRowCollection Rows()
        {
            return m_DataTable.Rows;
        }
    }  
}

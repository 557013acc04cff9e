using System;
using System.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Pelvera.DMS;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Controller;
using static Pelvera.Dockit.Importing.ProcessManagement.TaskValidator;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>Represents the selected file properties, by the user.
    /// </summary>
    public class FileProperties
    {
        private DataTable m_DataTable;

        internal FileProperties()
        {
            // The table is named and its columns mapped so it can be written out with the task;
            // the index column is hidden and never set by Add, so it stays empty.
            m_DataTable = new DataTable(Res.COL_SELECTED_PROPERTIES);

            m_DataTable.Columns.Add(new DataColumn(Res.COL_INDEX, typeof(int), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_PROPERTIES, typeof(string), "", MappingType.Attribute));
        }

        /// <summary>Gets the <see cref="System.Data.DataTable" /> object containing the column names to which the file properties are mapped.
        /// </summary>
        /// <value>Column names to which the file properties are mapped.</value>
        internal DataTable Table
        {
            get
            {
                return m_DataTable;
            }
        }

        /// <summary>Adds a column for mapping the file properties.
        /// </summary>
        /// <param name="ColumnName">Column name of the file property to be mapped.</param>
        public void Add(String ColumnName)
        {
            // Duplicates are not rejected: the table has no primary key, so adding the same column
            // name twice gives two rows.
            DataRow row = m_DataTable.NewRow();

            row[Res.COL_PROPERTIES] = ColumnName;
            m_DataTable.Rows.Add(row);
        }

        /// <summary>Removes all column mappings.
        /// </summary>
        public void Clear()
        {
            m_DataTable.Clear();
        }

        /// <summary>Gets a collection of column names to which the file properties are mapped.
        /// </summary>
        /// <returns>A collection of the mapped column names.</returns>
        public ReadOnlyCollection<string> SelectedProperties()
        {
            List<string> FileProperties = new List<string>();

            // Rows removed by Clear are gone rather than marked deleted, so this loop never meets
            // a deleted row.
            foreach (DataRow row in m_DataTable.Rows)
            {
                FileProperties.Add(row[Res.COL_PROPERTIES].ToString());
            }
            return FileProperties.AsReadOnly();
        }

        /// <summary>Saves the column mapping information for the file properties.
        /// </summary>
        public void Save()
        {
            // Only commits the pending row states in memory; nothing is written to disk here.
            m_DataTable.AcceptChanges();
        }
    }
}

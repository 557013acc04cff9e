using System;
using System.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Represents the selected columns for importing metadata information from a spreadsheet file.
    /// </summary>
    ///<seealso cref="XPlicaExecutor.ImportMetadata"/>   
    public class ColumnSelection
    {  
        /// <summary>
        /// One row per selected column; rows keep the order they were added and duplicates are
        /// kept.
        /// </summary>
        private DataTable _dataTable;

        internal ColumnSelection() 
        {         
            _dataTable = new DataTable("ColumnSelection");
            _dataTable.Columns.Add(new DataColumn("Column", typeof(String),"",MappingType.Attribute));
        }

        /// <summary>
        /// The table is handed out by reference, so rows added through it appear in Columns and are
        /// committed by Save.
        /// </summary>
        internal DataTable Table
        {
            get
            {
                return _dataTable;
            }
        }

        /// <summary>
        /// Adds the specified column to the selected columns.
        /// </summary>
        /// <param name="ColumnName">Specifies the column name to select</param>
        public void AddColumn(string ColumnName)
        {
            DataRow _dataRow = _dataTable.NewRow();
            _dataRow["Column"] = ColumnName;
            // Adding the same name twice gives two rows, and both are returned by Columns.
            _dataTable.Rows.Add(_dataRow);
        }

        /// <summary>
        /// Clears the column selection.
        /// </summary>        
        public void Clear()
        {
            _dataTable.Clear();
        }

        public ReadOnlyCollection<string> Columns()
        {
            List<string> _columns = new List<string>();
            foreach (DataRow _dataRow in _dataTable.Rows)
            {
                // A null column name was stored as DBNull and is returned here as an empty string.
                _columns.Add(_dataRow["Column"].ToString());
            }
            return _columns.AsReadOnly();
        }

        /// <summary>
        /// Saves the all the options specified for importing metadata to the local cache.
        /// </summary>
        /// 
        /// <remarks>
        /// Call this method, after you make any changes to this object or any other objects contained in this object.  
        /// </remarks>
        public void Save()
        {
            // This only accepts pending row changes in memory; it does not persist the table.
            _dataTable.AcceptChanges();
        }
    }       
}

using System;
using System.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Represents the metadata columns selected for importing metadata from a metadata file.
    /// </summary>
    ///<seealso cref="XPlicaExecutor.ImportMetadata"/>    
    public partial class MetadataColumns
    {        
        /// <summary>
        /// Each selected column is one row of this table, and the rows stay in the order they were
        /// added.
        /// </summary>
        private DataTable m_DataTable;

        internal MetadataColumns() 
        {            
            m_DataTable = new DataTable("MetadataColumns");
            // The hidden "_id" column is never assigned here, so it stays DBNull unless something
            // outside this class fills it.
            m_DataTable.Columns.Add(new DataColumn("_id", typeof(Int32), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn("Column", typeof(String),"",MappingType.Attribute));   
          
        }

        /// <summary>
        /// The backing table is exposed as is, so changes made through it are seen by
        /// SelectedColumns and committed by Save.
        /// </summary>
        internal DataTable Table
        {
            get
            {
                return m_DataTable;
            }
        }


        /// <summary>
        /// Adds the specified metadata column into MetadataColumns collection.
        /// </summary>
        /// <param name="ColumnName">Specifies the metadata column name.</param>
        public void Add(string ColumnName)
        {
            DataRow _dataRow = m_DataTable.NewRow();
            // Duplicate or empty names are not rejected, and each call adds a new row even if the
            // name is already present.
            _dataRow["Column"] = ColumnName;
            m_DataTable.Rows.Add(_dataRow);
        }

        /// <summary>
        /// Clears the metadata columns in  MetadataColumns collection.
        /// </summary>
        public void Clear()
        {
            m_DataTable.Clear();
        }

        public ReadOnlyCollection<string> SelectedColumns()
        {
            List<string> _columns = new List<string>();
            foreach (DataRow _dataRow in m_DataTable.Rows)
            {
                // A null name is stored as DBNull, and ToString turns it into an empty string, so
                // null comes back as "".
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
            // AcceptChanges only marks the current rows as unchanged; no data is written anywhere
            // by this call.
            m_DataTable.AcceptChanges();
        }
    }    
}

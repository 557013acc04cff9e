using System;
using System.Data;
using System.Collections.ObjectModel;
using System.Collections.Generic;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Represents the metadata sheets selected for importing metadata from a metadata file.
    /// </summary>
    ///<seealso cref="XPlicaExecutor.ImportMetadata"/>      
    public class MetadataSheets
    {
        /// <summary>
        /// One row per selected sheet, in the order the sheets were added.
        /// </summary>
        private DataTable m_DataTable;

        internal MetadataSheets() 
        {
            m_DataTable = new DataTable("MetadataSheets");
            // The hidden "_id" column is never set here, so its value stays DBNull unless set
            // elsewhere.
            m_DataTable.Columns.Add(new DataColumn("_id", typeof(Int32), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn("Sheet", typeof(String), "", MappingType.Attribute));
        }        

        /// <summary>
        /// The table is shared by reference, so edits made through it show up in SelectedSheets.
        /// </summary>
        internal DataTable Table
        {
            get
            {
                return m_DataTable;
            }
        }

        /// <summary>
        /// Adds the specified sheet name to MetadataSheets collection.
        /// </summary>    
        /// <param name="ColumnName">Specifies the sheet name to select</param>
        public void Add(string ColumnName)
        {
            // The parameter holds a sheet name even though it is called ColumnName; duplicates and
            // empty names are accepted.
            DataRow _dataRow = m_DataTable.NewRow();
            _dataRow["Sheet"] = ColumnName;
            m_DataTable.Rows.Add(_dataRow);
        }

        /// <summary>
        /// Clears the sheet selection in  MetadataSheets.
        /// </summary>
        public void Clear()
        {
            m_DataTable.Clear();
        }

        public ReadOnlyCollection<string> SelectedSheets()
        {
            List<string> _sheets = new List<string>();
            foreach (DataRow _dataRow in m_DataTable.Rows)
            {
                // A null sheet name comes back as an empty string because DBNull.ToString returns
                // "".
                _sheets.Add(_dataRow["Sheet"].ToString());
            }
            return _sheets.AsReadOnly();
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
            // AcceptChanges marks the sheet rows as unchanged in memory and writes nothing out.
            m_DataTable.AcceptChanges();
        }
    }   
}

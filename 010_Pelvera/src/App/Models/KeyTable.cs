using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Data;

namespace App.Models
{
    /// <summary>
    /// Represents a DataTable which stores a set of unique keys.
    /// </summary>
    public class KeyTable
    {
        System.Data.DataTable CreatedDateColumnsInSPList;

        /// <summary>
        /// Initializes the Data Table and its columns.
        /// </summary>
        internal KeyTable()
        {
            // Column names come from resource accessors; AddKey and GetKeys must use the same
            // accessors.
            CreatedDateColumnsInSPList = new DataTable(Resources.Messages.dbi());
            CreatedDateColumnsInSPList.Columns.Add(new DataColumn(Resources.Messages.dbj(), typeof(double), string.Empty, MappingType.Hidden));
            CreatedDateColumnsInSPList.Columns.Add(new DataColumn(Resources.Messages.dbh(), typeof(string), string.Empty, MappingType.Attribute));
            // The numeric column numbers rows automatically, while the key column below enforces
            // uniqueness.
            CreatedDateColumnsInSPList.Columns[Resources.Messages.dbj()].AutoIncrement = true;
            // The key string is the primary key, so adding a duplicate key throws a constraint
            // exception.
            CreatedDateColumnsInSPList.PrimaryKey = new DataColumn[] { CreatedDateColumnsInSPList.Columns[Resources.Messages.dbh()] };
        }

        /// <summary>
        /// Gets the Data Table which holds the keys.
        /// </summary>
        public DataTable Table
        {
            get
            {
                return CreatedDateColumnsInSPList;
            }
        }

        /// <summary>
        /// Adds the given key to the table.
        /// </summary>
        /// <param name="ColumnName"></param>
        public void AddKey(string ColumnName)
        {
            System.Data.DataRow Row = CreatedDateColumnsInSPList.NewRow();
            Row[Resources.Messages.dbh()] = ColumnName;
            // A null key fails here, because a primary key column does not accept null.
            CreatedDateColumnsInSPList.Rows.Add(Row);
        }
        /// <summary>
        /// Return the list of keys in the table
        /// </summary>
        /// <returns></returns>
        public ReadOnlyCollection<string> GetKeys()
        {
            List<string> lstColumns = new List<string>();
            // Keys are returned in row order, which is the order they were added unless rows were
            // removed.
            foreach (System.Data.DataRow Row in CreatedDateColumnsInSPList.Rows)
            {
                lstColumns.Add(Row[Resources.Messages.dbh()].ToString());
            }
            // The list is a snapshot, so later AddKey or ClearKeys calls do not change it.
            return lstColumns.AsReadOnly();
        }
        /// <summary>
        /// Clear rows.
        /// </summary>
        public void ClearKeys()
        {
            // Clears rows only; the auto-increment seed is not reset, so keys added later keep
            // counting up.
            CreatedDateColumnsInSPList.Clear();
        }

        /// <summary>
        /// Commits the recent changes.
        /// </summary>
        public void AcceptKeys()
        {
            CreatedDateColumnsInSPList.AcceptChanges();
        }
    }
}

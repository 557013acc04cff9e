using System;
using System.Data;

namespace App.Models
{
    /// <summary>
    /// Represents a DataTable which stores the file copied status.
    /// </summary>
    public partial class EntryTable
    {
        System.Data.DataTable CopiedItems;
        /// <summary>
        /// Initializes the Data Table and its columns.
        /// </summary>
        internal EntryTable()
        {
            // Column names and the table name come from resource accessors, so rows must always be
            // indexed through those same accessors, never through literal names.
            CopiedItems = new System.Data.DataTable(Resources.Messages.ddk());
            CopiedItems.Columns.Add(new DataColumn(Resources.Messages.cxk(), typeof(int), string.Empty, MappingType.Hidden));
            CopiedItems.Columns.Add(new DataColumn(Resources.Messages.cvd(), typeof(string), string.Empty, MappingType.Attribute));
            CopiedItems.Columns.Add(new DataColumn(Resources.Messages.ч(), typeof(string), string.Empty, MappingType.Attribute));
            CopiedItems.Columns.Add(new DataColumn(Resources.Messages.cuy(), typeof(string), string.Empty, MappingType.Attribute));
            CopiedItems.Columns.Add(new DataColumn(Resources.Messages.cve(), typeof(string), string.Empty, MappingType.Attribute));
            // The file path column is the primary key, so adding a second entry with the same file
            // path throws a constraint exception, and FindEntry looks rows up by this column
            // alone.
            CopiedItems.PrimaryKey = new DataColumn[] { CopiedItems.Columns[Resources.Messages.cuy()] };
        }

        /// <summary>
        ///  Returns the CopiedItems Table.
        /// </summary>
        internal System.Data.DataTable Table
        {
            get
            {
                // The live table is returned, so callers' edits change the entries held here.
                return CopiedItems;
            }
        }

        /// <summary>
        /// Add the row to the given table
        /// </summary>
        /// <param name="ConfiguredLibraryPath">Configured Library Path</param>
        /// <param name="LibraryPath">Library Path</param>
        /// <param name="FilePath">File Path</param>
        /// <param name="FolderPath">Folder Path</param>
        public void AddEntry(string ConfiguredLibraryPath, string LibraryPath, string FilePath, string FolderPath)
        {
            System.Data.DataRow CopiedItemRow;
            // The integer column is never set here, so each new row leaves it at its default.
            CopiedItemRow = CopiedItems.NewRow();
            CopiedItemRow[Resources.Messages.cvd()] = ConfiguredLibraryPath;
            CopiedItemRow[Resources.Messages.ч()] = LibraryPath;
            CopiedItemRow[Resources.Messages.cuy()] = FilePath;
            CopiedItemRow[Resources.Messages.cve()] = FolderPath;
            CopiedItems.Rows.Add(CopiedItemRow);
        }

        /// <summary>
        /// Finds the Copied Document in the Collection
        /// </summary>
        /// <param name="FilePath">File Path</param>
        /// <returns>Copied Document Data Row</returns>
        public System.Data.DataRow FindEntry(string FilePath)
        {
            // Returns null when no row has this file path; the key is matched using the table's
            // case sensitivity setting, which is off by default.
            return CopiedItems.Rows.Find(FilePath);
        }

        /// <summary>
        /// Clears the Datarows of the CopiedItemsTable.
        /// </summary>
        public void ClearEntries()
        {
            // Removes all rows but keeps the columns and the primary key.
            CopiedItems.Clear();
        }

        /// <summary>
        /// Commits the recent changes.
        /// </summary>
        public void AcceptEntries()
        {
            // Marks every pending row as unchanged, so later change tracking only sees edits made
            // after this call.
            CopiedItems.AcceptChanges();
        }

        /// <summary>
        /// Get the Rows
        /// </summary>
        /// <returns>Datarows Collection</returns>
        public DataRowCollection GetEntries()
        {

            // The live row collection is returned, so adding or removing entries while a caller
            // enumerates it breaks that enumeration.
            return CopiedItems.Rows;
        }

    }
}

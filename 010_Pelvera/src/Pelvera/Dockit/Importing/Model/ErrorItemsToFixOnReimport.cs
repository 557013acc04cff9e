namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Items whose errors are to be fixed on a re-import (TaskSettings.ErrorReimportItems). The settings
    /// start it empty (PopulateErrorItemsToFixOnReimport); 027's SelectFailedItemsDialog reads and marks its
    /// rows, by the columns below.
    /// </summary>
    public class ErrorItemsToFixOnReimport
    {
        private readonly System.Data.DataTable _table = CreateTable();

        public System.Data.DataTable ErrorItemsToFixOnReimportTable
        {
            get { return _table; }
        }

        /// <summary>The same table, as 027's ReimportActivityForm reads it (GetActivityDatas().GetTable()).</summary>
        public System.Data.DataTable GetTable()
        {
            return _table;
        }

        private static System.Data.DataTable CreateTable()
        {
            var table = new System.Data.DataTable("ErrorItemsToFixOnReimport");
            table.Columns.Add("FixErrorItem", typeof(bool));
            foreach (string column in new[] { "SourceIndex", "SharePointItemType", "Destination", "SharePointDistinationList", "SharePointItemID", "Version", "Remarks", "Status" })
                table.Columns.Add(column, typeof(string));
            // Rows are found by source index and item type (by destination alone for libraries and folders).
            table.PrimaryKey = new[] { table.Columns["SourceIndex"], table.Columns["SharePointItemType"] };
            return table;
        }
    }
}

/*
 * Adds OLE DB paging to sheet reading: a total row count, page reads by start index and count, and
 * connection closing.
 */
using System.Data.OleDb;

namespace App.ExportFilters
{
    public interface IPagedSheetReader : ISheetReader
    {
        OleDbConnection Connection { get; set; }
        OleDbDataAdapter Adapter { get; set; }
        long GetTotalRowCount();
        void ReadPage(int startIndex, int count, bool closeConnection);
        void CloseConnection();
    }
}

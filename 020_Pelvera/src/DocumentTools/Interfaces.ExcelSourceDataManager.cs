/*
 * Extends a spreadsheet source with an OleDb connection and adapter, so that rows can be counted
 * and then read one page at a time.
 */
namespace DocumentTools
{
    public interface IPagedDataSource:ISpreadsheetSource
    {
        System.Data.OleDb.OleDbConnection Connection { get; set; }

        System.Data.OleDb.OleDbDataAdapter Adapter { get; set; }

        long GetTotalRowCount(out string errorMessage);
        
        void ReadPage(int startIndex, int count,bool closeConnection);

        void CloseConnection();
    }

    
}

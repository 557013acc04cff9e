using System.Data;
using System.Data.OleDb;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>A data file (batch or lookup sheet) that DataFileReader fills in one go.</summary>
    public interface IDataFileReadable
    {
        bool Read();
        string FileName { get; set; }
        string SheetName { get; set; }
        string Fields { get; set; }
        string FilterString { get; set; }
        DataTable ContentTable { get; set; }
    }

    /// <summary>A data file that DataFileReader fills a page at a time over a kept connection.</summary>
    public interface IDataFilePageable : IDataFileReadable
    {
        OleDbConnection Connection { get; set; }
        OleDbDataAdapter Adapter { get; set; }
        void CloseConnection();
        void ReadPage(int startIndex, int count, bool closeConnection);
        long GetTotalRowCount(out string errorMessage);
    }
}

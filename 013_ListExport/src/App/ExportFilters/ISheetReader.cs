/*
 * Contract for reading a named sheet of a file into a DataTable.
 */
using System.Data;

namespace App.ExportFilters
{
    public interface ISheetReader
    {
        string FileName { get; set; }
        string SheetName { get; set; }
        DataTable ContentTable { get; set; }
        bool Read();
    }
}

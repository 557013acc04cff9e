/*
 * Contract for reading a data file, or one named sheet of it, into a DataTable.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    using System.Data;

    public interface IDataFileReadable
    {
        bool Read();

        string FileName { get; set; }

        string SheetName { get; set; }

        DataTable ContentTable { get; set; }
    }
}

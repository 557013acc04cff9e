/*
 * Adds paging to the readable data-file contract. It gives a total row count, reads a page from a
 * start index with an optional count, and closes the connection. It also exposes the OLE DB, text
 * and Open XML readers an implementation works through.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    using System.Data.OleDb;
    using Pelvera.Windows.Application.Data;

    public interface IDataFilePageable : IDataFileReadable
    {
        long GetTotalRowCount();
        void ReadPage(int startIndex);
        void ReadPage(int startIndex, int count);
        void CloseConnection();

        OleDbConnection Connection { get; set; }

        OleDbDataAdapter Adapter { get; set; }

        TextReader Reader { get; set; }

        OpenXmlManager OpenXMLReader { get; set; }
    }
}

// The source-sheet readers of 014's SharePointListExporter (SheetReaders.CsvFileReader and OpenXmlSheetReader, missing
// from the first commit) and the ItemSource members that hold them. The engine opens the reader for the sheet's
// file type, hands it to the item source, and then reads one data row a page: a CSV file record by record through
// the program's TextReader, a workbook sheet through OpenXmlManager.
using System.Data;
using Pelvera.Windows.Application.Data;

namespace SheetReaders
{
    public class CsvFileReader
    {
        private const string FieldDelimiter = ",";

        private TextReader reader;
        private string fileName;

        /// <summary>Opens the file and reads its header record.</summary>
        public void Open(string fileName)
        {
            string message = string.Empty;
            this.fileName = fileName;
            reader = new TextReader();
            reader.InitializeReader(fileName);
            reader.GetCSVMetadataTable(fileName, FieldDelimiter, 0, ref message);
        }

        /// <summary>The data row at the 0-based index; pages are read in order.</summary>
        public DataTable ReadPage(int startIndex)
        {
            string message = string.Empty;
            DataTable table = reader.GetCSVMetadataTable(fileName, FieldDelimiter, startIndex + 1, ref message);
            DataTable page = table.Clone();
            if (table.Rows.Count > 0)
            {
                page.ImportRow(table.Rows[table.Rows.Count - 1]);
            }
            table.Rows.Clear();
            return page;
        }

        public void Close()
        {
            reader?.CloseReader();
        }
    }

    public class OpenXmlSheetReader
    {
        private string fileName;
        private string sheetName;

        public void Open(string fileName, string sheetName)
        {
            this.fileName = fileName;
            this.sheetName = sheetName;
        }

        /// <summary>The data row at the 0-based index (sheet row index + 2).</summary>
        public DataTable ReadPage(int startIndex)
        {
            string message = string.Empty;
            return OpenXmlManager.GetExtractedMetadataTable(fileName, sheetName, startIndex + 2, 1, ref message);
        }
    }
}

namespace App.ExportFilters
{
    public partial class ItemSource
    {
        /// <summary>The reader of a CSV source, set by the engine.</summary>
        public SheetReaders.CsvFileReader Reader { get; set; }

        /// <summary>The reader of a workbook source, set by the engine.</summary>
        public SheetReaders.OpenXmlSheetReader OpenXMLReader { get; set; }

        /// <summary>Loads the one data row at the 0-based index through the reader the engine set.</summary>
        public void ReadPage(int startIndex)
        {
            if (OpenXMLReader != null)
            {
                ContentTable = OpenXMLReader.ReadPage(startIndex);
            }
            else if (Reader != null)
            {
                ContentTable = Reader.ReadPage(startIndex);
            }
            else
            {
                ReadPage(startIndex, 1, false);
            }
        }
    }
}

// The members of ItemSource that its callers (TaskSettings, SheetImporter) read and that the first commit
// leaves out: the file, sheet, table and OLE DB handles over the fields that the class already keeps.
using System.Data;
using System.Data.OleDb;

namespace App.ExportFilters
{
    public partial class ItemSource
    {
        public string FileName
        {
            get { return filePath; }
            set { filePath = value; }
        }


        public string SheetName
        {
            get { return tableName; }
            set { tableName = value; }
        }

        public DataTable ContentTable
        {
            get { return dataTable; }
            set { dataTable = value; }
        }

        /// <summary>The rows under the name that TaskSettings uses.</summary>
        public DataTable Items
        {
            get { return dataTable; }
            set { dataTable = value; }
        }


        public OleDbDataAdapter Adapter
        {
            get { return dataAdapter; }
            set { dataAdapter = value; }
        }


        /// <summary>Writes the rows back to the items file.</summary>
        public void Write()
        {
            WriteCsvFile();
        }
    }
}

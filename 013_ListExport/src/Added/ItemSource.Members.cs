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

        /// <summary>
        /// The rows of a batch sheet by their first column (the url to export); false where the sheet can't be read.
        /// </summary>
        public bool GetExportItemsFromBatch(string fileName, string sheetName, out System.Collections.Hashtable items)
        {
            items = new System.Collections.Hashtable();
            if (!Open(fileName, sheetName)) return false;
            foreach (DataRow row in Table.Rows)
            {
                string key = System.Convert.ToString(row[0]);
                if (!items.ContainsKey(key)) items.Add(key, row);
            }
            return true;
        }
    }
}

// 027's ShowMetadataForm reads the whole batch (content) file of a task to total its sources' sizes.
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    public partial class TaskSettings
    {
        /// <summary>All rows of the batch file (the sheet name is for workbooks; the batch file here is delimited text).</summary>
        public DataTable LoadBatchTable(string fileName, string sheetName)
        {
            return ReadPage(fileName, 1, GetFileLinesCount(fileName));
        }
    }
}

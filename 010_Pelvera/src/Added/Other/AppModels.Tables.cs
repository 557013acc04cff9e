// App.Models' tables under the names its ImportJob calls them by (missing from the first commit): the live table as
// InnerTable (as the child tables in ImportModels.cs), and the field mappings (SourceSettings.FieldMappings, an EntryTable
// whose four columns are the option text, source column, destination key and default value) through its own
// AddEntry, FindEntry, ClearEntries and GetEntries.
using System.Data;

namespace App.Models
{
    public partial class EntryTable
    {
        public DataTable InnerTable
        {
            get { return Table; }
        }
    }

    public partial class FileNameTable
    {
        public DataTable InnerTable
        {
            get { return Table; }
        }
    }

    public partial class FileNameListTable
    {
        public DataTable InnerTable
        {
            get { return Table; }
        }
    }
}

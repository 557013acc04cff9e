using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// The names under which the task upgrader and the runner reach the task's metadata mapping and its
    /// content rows: the metadata settings (with their column mapping choice and template) and the rows of
    /// the items to import.
    /// </summary>
    public partial class TaskSettings
    {
        public Metadata MappingMetadata
        {
            get { return Metadata; }
        }

        public DataTable ContentTable
        {
            get { return ItemsToImport.ContentTable; }
        }
    }
}

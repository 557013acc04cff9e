// Export.Data's FileEntryTable under the names App.Models' ImportJob reads it by (it names the class MetadataWriter;
// see the project file): the export path, the export and the load. Missing from the first commit.
namespace Export.Data
{
    public partial class FileEntryTable
    {
        /// <summary>Reads the entries from the task's file (LoadFromXml).</summary>
        public bool LoadFromFile()
        {
            return LoadFromXml();
        }
    }
}

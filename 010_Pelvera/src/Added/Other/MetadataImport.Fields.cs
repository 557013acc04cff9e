// Fields of MetadataImport's ExportJob and ImportOptions2 that their methods and properties read and the first
// commit does not declare.
namespace MetadataImport
{
    public partial class ExportJob
    {
        // Whether the destination path column is required, and the import mode the metadata checks compare (the same
        // fields as App.Models' MetadataImportSet and Export.Data's MetadataDataSet: nothing sets them).
        private bool checkDestinationPath;
        private string importMode;
    }

    public partial class ImportOptions2
    {
        /// <summary>The column mapping's stored values (Values).</summary>
        private ValueStore valuesOfColumnMapping;
    }
}

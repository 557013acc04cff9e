// The metadata check 027's LoadFromFileDialog makes before it reads the user and content-type mappings of a metadata
// file: the file and sheet it names, checked as IsValidMetadataTable() checks the ones set before. Its third argument
// (False at its only call) chooses nothing here.
namespace Pelvera.DocKIT
{
    public static partial class FileInfoFetcher
    {
        public static bool IsValidMetadataTable(string metadataFile, string sheetName, bool option)
        {
            MetadataFile = metadataFile;
            MetaddataSheetName = sheetName;
            return IsValidMetadataTable();
        }
    }
}

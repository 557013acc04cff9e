// The form of CompileMetadataValue that TaskRunnerCore_2's SetMetadataValue calls (value, ref compiled value, ref type
// name, is folder; returns the error): the field's ConvertToNativeStoreFormat does that work. Missing from the first commit.
namespace Pelvera.SharePoint.Remoting
{
    internal partial class Field
    {
        public string CompileMetadataValue(string value, ref string compiledValue, ref string typeName, bool isFolder)
        {
            return ConvertToNativeStoreFormat(value, ref compiledValue, ref typeName, isFolder);
        }
    }
}

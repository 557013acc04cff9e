// The content type id the importer's runner compares folders' content types with (TaskRunner.ImportProcess names it
// CE.SPContentTypeId_DocumentSet through Pelvera.XPlica.Exporting.ConstantValues; missing from the first commit).
namespace Pelvera.XPlica.Exporting
{
    public static class ConstantValues
    {
        /// <summary>The id of SharePoint's Document Set content type, which the id of every document set's content
        /// type starts with.</summary>
        public const string SPContentTypeId_DocumentSet = "0x0120D520";
    }
}

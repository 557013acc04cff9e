// Strongly typed access to the list exporter's string resources (Properties/Resources.resx; each value is
// its own name, the texts are not part of the first commit).
namespace Pelvera.SPListX.Exporting.Properties
{
    internal static class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("Pelvera.SPListX.Exporting.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        internal static string ArcEngineFileCheckFile => ResourceManager.GetString("ArcEngineFileCheckFile", Culture);

        internal static string ArcEngineFileExtension => ResourceManager.GetString("ArcEngineFileExtension", Culture);

        internal static string ArcEngineFileOpenNull => ResourceManager.GetString("ArcEngineFileOpenNull", Culture);

        internal static string ArcEngineFileProcessingData => ResourceManager.GetString("ArcEngineFileProcessingData", Culture);

        internal static string ArcEngineFileProcessingNull => ResourceManager.GetString("ArcEngineFileProcessingNull", Culture);

        internal static string ArcEngineFileSaveFileCaption => ResourceManager.GetString("ArcEngineFileSaveFileCaption", Culture);

        internal static string ArcEngineFileSavePath => ResourceManager.GetString("ArcEngineFileSavePath", Culture);

        internal static string ArcEngineRootNode => ResourceManager.GetString("ArcEngineRootNode", Culture);

        internal static string ClsMetadataFormatDefault => ResourceManager.GetString("ClsMetadataFormatDefault", Culture);

        internal static string ColumnNameAssignedTo => ResourceManager.GetString("ColumnNameAssignedTo", Culture);

        internal static string ColumnNameChoice => ResourceManager.GetString("ColumnNameChoice", Culture);

        internal static string ColumnNameDate => ResourceManager.GetString("ColumnNameDate", Culture);

        internal static string ColumnNameDateTime => ResourceManager.GetString("ColumnNameDateTime", Culture);

        internal static string ColumnNameLookup => ResourceManager.GetString("ColumnNameLookup", Culture);

        internal static string ColumnNameMultiChoice => ResourceManager.GetString("ColumnNameMultiChoice", Culture);

        internal static string ColumnNameMultiUser => ResourceManager.GetString("ColumnNameMultiUser", Culture);

        internal static string ColumnNameMultilineText => ResourceManager.GetString("ColumnNameMultilineText", Culture);

        internal static string ColumnNamePeopleGroup => ResourceManager.GetString("ColumnNamePeopleGroup", Culture);

        internal static string ColumnNameText => ResourceManager.GetString("ColumnNameText", Culture);

        internal static string ExcelFileColumnContentType => ResourceManager.GetString("ExcelFileColumnContentType", Culture);

        internal static string ExcelFileFormatSheetName => ResourceManager.GetString("ExcelFileFormatSheetName", Culture);

        internal static string ExcelFileGetExcelRecord => ResourceManager.GetString("ExcelFileGetExcelRecord", Culture);

        internal static string ExcelFileGetExcelRecordCount => ResourceManager.GetString("ExcelFileGetExcelRecordCount", Culture);

        internal static string ExcelFileNotFound => ResourceManager.GetString("ExcelFileNotFound", Culture);

        internal static string ExcelFileProcessingData => ResourceManager.GetString("ExcelFileProcessingData", Culture);

        internal static string ExcelFileReadCawt => ResourceManager.GetString("ExcelFileReadCawt", Culture);

        internal static string ExcelFileReadData => ResourceManager.GetString("ExcelFileReadData", Culture);

        internal static string ExcelFileSelectCommand => ResourceManager.GetString("ExcelFileSelectCommand", Culture);

        internal static string ExceptionText => ResourceManager.GetString("ExceptionText", Culture);

        internal static string HiddenText => ResourceManager.GetString("HiddenText", Culture);

        internal static string InternalColumnNameMultipleUser => ResourceManager.GetString("InternalColumnNameMultipleUser", Culture);

        internal static string MetadataChoice => ResourceManager.GetString("MetadataChoice", Culture);

        internal static string MetadataDateAndTime => ResourceManager.GetString("MetadataDateAndTime", Culture);

        internal static string MetadataLookup => ResourceManager.GetString("MetadataLookup", Culture);

        internal static string MetadataMultipleLinesOfText => ResourceManager.GetString("MetadataMultipleLinesOfText", Culture);

        internal static string MetadataPeopleAndGroups => ResourceManager.GetString("MetadataPeopleAndGroups", Culture);

        internal static string MetadataSingleLineOfText => ResourceManager.GetString("MetadataSingleLineOfText", Culture);

        internal static string OpenXmlFileExtension => ResourceManager.GetString("OpenXmlFileExtension", Culture);
    }
}

// The folders 027's App/Scheduling ColumnMappingView lists the column mapping templates under (one folder a template):
// the settings folder, and in it the folder where 020's MappingBase saves each column mapping template.
namespace Contracts
{
    public partial class AppPaths
    {
        public static string GetCommonFolderPath()
        {
            return DocumentTools.AppStorage.SettingsFolder + "\\";
        }

        public static string GetColumnMappingTemplateFolder()
        {
            return Pelvera.DocKIT.MappingBase.GetTemplateFolder(string.Empty).TrimEnd('\\');
        }
    }
}

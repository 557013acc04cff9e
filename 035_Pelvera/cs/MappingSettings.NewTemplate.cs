// The column mapping templates under the names 039's template name dialog (ActivityLogExport.TemplateNameDialog) calls:
// a new template of that name, and whether a template of that name is saved (the SharePoint templates, not Office 365's).
namespace Pelvera.XPlica
{
    public partial class MappingSettings
    {
        public static MappingSettings create(string templateName)
        {
            return CreateInstance(templateName, false);
        }

        public static bool isConfigNameExists(string templateName)
        {
            return IsTemplateExists(templateName, false);
        }
    }
}

// The mapping templates under the names 039's export template wizard (ExportTemplateWizard TemplateSettingsPage) opens
// and saves them by: the saved template of that name, or a new one when none is saved (CreateFromFile), and Save.
namespace Pelvera.XPlica
{
    public partial class MappingSettings
    {
        public static MappingSettings CreateFromFile(string templateName) { return CreateInstance(templateName, false); }
        public void SaveOption() { Save(); }
    }

    public partial class UserMappingSettings
    {
        public static UserMappingSettings CreateFromFile(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return CreateInstance(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
        public void SaveOption(bool isUserFile, bool isDomainFile, bool isPermissionFile) { Save(isUserFile, isDomainFile, isPermissionFile); }
    }
}

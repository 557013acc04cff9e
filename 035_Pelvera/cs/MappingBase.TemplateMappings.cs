// The mapping templates under the names 039's template mappings window (ActivityLogReports.PermissionsForm, the other
// version of the mapping templates window) calls them by: a template of that name – the saved one, or a new one when none
// is saved – (GetInstance), named (SetName, SetColumnValues), saved (SaveSettings) and deleted (DeleteSettings); the column
// store loaded and saved. The SharePoint templates, not Office 365's.
namespace Pelvera.XPlica
{
    public partial class MappingBase
    {
        public void SetColumnValues(string templateName) { TemplateName = templateName; }
        public void SetName(string templateName) { TemplateName = templateName; }
    }

    public partial class MappingSettings
    {
        public static MappingSettings GetInstance(string templateName) { return CreateInstance(templateName, false); }
        public void SaveSettings() { Save(); }
        public bool DeleteSettings(string templateName) { return DeleteTemplate(templateName, false); }
    }

    public partial class UserMappingSettings
    {
        public static UserMappingSettings GetInstance(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return CreateInstance(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
        public void SaveSettings(bool isUserFile, bool isDomainFile, bool isPermissionFile) { Save(isUserFile, isDomainFile, isPermissionFile); }
        public bool DeleteSettings(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return DeleteTemplate(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
    }

    public partial class ColumnCreationOptionsmanager
    {
        public static ColumnCreationOptionsmanager GetInstance(string templateName) { return CreateInstance(templateName, false); }
        public static ColumnCreationOptionsmanager __n7c6805c69d6f2747d1d935f8(string templateName) { return CreateInstance(templateName, false); }
        public void SaveSettings() { Save(); }
        public bool DeleteSettings(string templateName) { return DeleteTemplate(templateName, false); }
    }

    public partial class ListTemplateOptionsManager
    {
        public static ListTemplateOptionsManager GetInstance(string templateName) { return CreateInstance(templateName, false); }
        public void SaveSettings() { Save(); }
        public bool DeleteSettings(string templateName) { return DeleteTemplate(templateName, false); }
    }

    public partial class ColumnStoreManager
    {
        public static ColumnStoreManager GetInstance() { return CreateInstance(); }
        public static ColumnStoreManager __n7c6805c69d6f2747d1d935f8() { return CreateInstance(); }
        public void Persist() { Save(); }
    }
}

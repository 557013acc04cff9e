// The mapping templates under the names 039's mapping templates window (ActivityLogExport.MappingSettingsForm) calls
// them by (another version's store API): a template of that name – the saved one, or a new one when none is saved –
// (create – MappingSettings.NewTemplate.cs –, Create, Retrieve, Load, New and the hashed LoadOrCreate), emptied (ResetMapping), renamed before it is saved under
// the new name (Rename), deleted (DeleteMapping) and saved (the hashed Save). The SharePoint templates, not Office 365's.
namespace Pelvera.XPlica
{
    public partial class MappingSettings
    {
        public static MappingSettings Retrieve(string templateName) { return CreateInstance(templateName, false); }
        public static MappingSettings Load(string templateName) { return CreateInstance(templateName, false); }
        public static MappingSettings __n7c6805c69d6f2747d1d935f8(string templateName) { return CreateInstance(templateName, false); }
        public void Persist() { Save(); }
        public void Rename(string templateName) { TemplateName = templateName; }
        public void ResetMapping(string templateName)
        {
            TemplateName = templateName;
            ColumnMapping.columns.Clear();
        }
        public bool DeleteMapping(string templateName) { return DeleteTemplate(templateName, false); }
    }

    public partial class UserMappingSettings
    {
        public static UserMappingSettings Create(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return CreateInstance(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
        public static UserMappingSettings Retrieve(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return CreateInstance(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
        public static UserMappingSettings __n7c6805c69d6f2747d1d935f8(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return CreateInstance(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
        public void Persist(bool isUserFile, bool isDomainFile, bool isPermissionFile) { Save(isUserFile, isDomainFile, isPermissionFile); }
        public void Rename(string templateName) { TemplateName = templateName; }
        public void ResetMapping(string templateName)
        {
            TemplateName = templateName;
            PermissionsMapping.DomainsList.Clear();
            PermissionsMapping.UsersList.Clear();
            PermissionsMapping.PermissionsList.Clear();
        }
        public bool DeleteMapping(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return DeleteTemplate(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
    }

    public partial class ColumnCreationOptionsmanager
    {
        public static ColumnCreationOptionsmanager Create(string templateName) { return CreateInstance(templateName, false); }
        public static ColumnCreationOptionsmanager Retrieve(string templateName) { return CreateInstance(templateName, false); }
        public static ColumnCreationOptionsmanager Load(string templateName) { return CreateInstance(templateName, false); }
        public static ColumnCreationOptionsmanager New(string templateName) { return new ColumnCreationOptionsmanager(templateName); }
        public void Rename(string templateName) { TemplateName = templateName; }
        public void ResetMapping(string templateName)
        {
            TemplateName = templateName;
            columnOption.columns.Clear();
        }
        public bool DeleteMapping(string templateName) { return DeleteTemplate(templateName, false); }
    }

    public partial class ListTemplateOptionsManager
    {
        public static ListTemplateOptionsManager Create(string templateName) { return CreateInstance(templateName, false); }
        public static ListTemplateOptionsManager Retrieve(string templateName) { return CreateInstance(templateName, false); }
        public static ListTemplateOptionsManager Load(string templateName) { return CreateInstance(templateName, false); }
        public void Rename(string templateName) { TemplateName = templateName; }
        public void ResetMapping(string templateName)
        {
            TemplateName = templateName;
            Templates.MappedTemplates.Clear();
        }
        public bool DeleteMapping(string templateName) { return DeleteTemplate(templateName, false); }
    }

    public partial class ColumnStoreManager
    {
        public static ColumnStoreManager Retrieve() { return CreateInstance(); }
        public static ColumnStoreManager New() { return CreateInstance(); }
    }
}

// Whether a template of that name is saved (039's MetadataViewer.MappingOptionsForm checks a new template's name), and
// the column stores under the names 039's column editors load them by.
namespace Pelvera.XPlica
{
    public partial class MappingSettings
    {
        public static bool Exists(string templateName) { return IsTemplateExists(templateName, false); }
    }

    public partial class UserMappingSettings
    {
        public static bool Exists(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return IsTemplateExists(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
    }

    public partial class ColumnCreationOptionsmanager
    {
        public static bool Exists(string templateName) { return IsTemplateExists(templateName, false); }
    }

    public partial class ListTemplateOptionsManager
    {
        public static bool Exists(string templateName) { return IsTemplateExists(templateName, false); }
    }

    public partial class ColumnStoreManager
    {
        public static ColumnStoreManager Load() { return CreateInstance(); }
        public static ColumnStoreManager GetProperColumnManager() { return CreateInstance(); }
    }
}

// The mapping templates under the names 039's publish wizard mapping templates page (ExportWizard.MappingTemplatesPage)
// creates and saves its default templates by: the template of that name (saved or new), saved.
namespace Pelvera.XPlica
{
    public partial class MappingSettings
    {
        public static MappingSettings GetDefaultMappingSettings(string templateName) { return CreateInstance(templateName, false); }
        public void SaveMappingSettings() { Save(); }
    }

    public partial class UserMappingSettings
    {
        public static UserMappingSettings GetDefaultMappingSettings(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile) { return CreateInstance(templateName, isUserFile, isDomainFile, isPermissionFile, false); }
        public void SaveMappingSettings(bool isUserFile, bool isDomainFile, bool isPermissionFile) { Save(isUserFile, isDomainFile, isPermissionFile); }
    }
}

// The task's name under the name 039's publish wizard item options page reads it by (its macro preview).
namespace Pelvera.XPlica
{
    public partial class TaskBase
    {
        public string GetTaskName() { return TaskName; }
    }
}

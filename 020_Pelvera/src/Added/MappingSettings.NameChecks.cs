// The template stores as 027's rename dialog (SharePointConnection.RenameDocumentForm) calls them when it checks that a
// copied template's new name is free: the store opened without the O365 flag, and Contains = TemplateExists; and
// Manage, the name 027's rule editor (RuleEditorForm) gives LoadTemplate.
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings CreateInstance(string templateName)
        {
            return LoadTemplate(templateName);
        }

        /// <summary>The mapping template of that name, as 027's rule editor opens its task's template.</summary>
        public static MappingSettings Manage(string templateName)
        {
            return LoadTemplate(templateName);
        }

        /// <summary>Whether a mapping template of that name is saved.</summary>
        public bool Contains(string templateName)
        {
            return TemplateExists(templateName);
        }
    }

    public partial class PermissionsMappingSettings
    {
        public static PermissionsMappingSettings CreateInstance(string templateName, bool userMapping, bool domainMapping)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        /// <summary>Whether a permission mapping template of that name (and kind) is saved.</summary>
        public bool Contains(string templateName, bool userMapping, bool domainMapping)
        {
            return TemplateExists(templateName, userMapping, domainMapping);
        }
    }
}

// The template stores as 027's template dialogs (SaveTemplateDialog, CopyTemplateDialog) call them: CreateInstance
// and IsTemplateExists are the names the other version gives LoadTemplate/Load and TemplateExists.
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        /// <summary>The saved template of that name, or a new one; the O365 flag chooses no other store here.</summary>
        public static MappingSettings CreateInstance(string templateName, bool isO365Template)
        {
            return LoadTemplate(templateName);
        }

        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            return TemplateExists(templateName);
        }
    }

    public partial class PermissionsMappingSettings
    {
        public static PermissionsMappingSettings CreateInstance(string templateName, bool userMapping, bool domainMapping, bool isO365Template)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public static bool IsTemplateExists(string templateName, bool userMapping, bool domainMapping, bool isO365Template)
        {
            return TemplateExists(templateName, userMapping, domainMapping);
        }
    }
}

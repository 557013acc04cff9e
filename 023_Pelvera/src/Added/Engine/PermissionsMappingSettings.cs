// The permission mapping template that the engine loads for system users (TaskRunnerCore.cs/.ItemMetadataValues/.ItemFunctionValuesAndDates/.ItemUsersAndContentType/.FolderSystemDates/
// .FolderUsersAndContentType/.FolderMetadataValues:
// PermissionsMappingSettings.CreateInstance(template, user, domain[, O365]).PermissionsMapping), handed on to 020's
// Pelvera.DocKIT.Controls.PermissionsMappingSettings, which loads the saved template.
using Pelvera.DocKIT.Controls;

namespace Pelvera.DMS.Controls
{
    internal class PermissionsMappingSettings
    {
        private readonly Pelvera.DocKIT.Controls.PermissionsMappingSettings template;

        private PermissionsMappingSettings(Pelvera.DocKIT.Controls.PermissionsMappingSettings template)
        {
            this.template = template;
        }

        public static PermissionsMappingSettings CreateInstance(string templateName, bool userMapping, bool domainMapping = false, bool isO365Template = false)
        {
            return new PermissionsMappingSettings(
                Pelvera.DocKIT.Controls.PermissionsMappingSettings.CreateInstance(templateName, userMapping, domainMapping, isO365Template));
        }

        public PermissionsMapping PermissionsMapping
        {
            get { return template.PermissionsMapping; }
        }
    }
}

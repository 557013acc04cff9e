// The folder 027's App/Scheduling MappingWizardView lists the domain, user and permission mapping templates under
// (its "\Domain", "\User", "\Permission" subfolders): the folder its built twin, Wizard/Pages/MappingPage, lists them
// under (016 TaskManager.ConfigFolderPath).
namespace Contracts
{
    public partial class AppPaths
    {
        public static string GetMappingSettingsPath()
        {
            return Pelvera.DMS.TaskManager.ConfigFolderPath;
        }
    }
}

// The folders 027's MappingWizard.MappingWizardForm (the other version's mapping-templates window) reads its templates
// under: the product's settings folder, where 020's MappingBase keeps the mapping templates.
namespace Contracts
{
    public partial class AppPaths
    {
        public static string GetDataPath()
        {
            return DocumentTools.AppStorage.SettingsFolder;
        }

        public static string GetMappingsFolder()
        {
            return DocumentTools.AppStorage.SettingsFolder;
        }
    }
}

// The saved tasks' folder as 027's MappingWizard.TaskOperations names it.
namespace Contracts
{
    public partial class AppPaths
    {
        public static string TasksDirectoryPath
        {
            get { return Pelvera.DMS.TaskManager.TasksFolderPath; }
        }

        /// <summary>True when a task of that name is saved.</summary>
        public static bool IsDuplicateTaskName(string taskName)
        {
            return !string.IsNullOrEmpty(taskName) && System.IO.Directory.Exists(System.IO.Path.Combine(TasksDirectoryPath, taskName));
        }
    }
}

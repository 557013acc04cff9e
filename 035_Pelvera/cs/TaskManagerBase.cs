using System;
using System.IO;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Folders and files where the migrator keeps its tasks, histories, mapping templates and settings: under
    /// the common application data folder (Pelvera\XPlica), or the folder named by PELVERA_DATA_ROOT. The
    /// template folders are those of on-premises or of Office 365 templates, as <see cref="IsO365Template"/> says.
    /// All its members are static; 039's task settings pages also create an instance of it.
    /// </summary>
    public class TaskManagerBase
    {
        /// <summary>
        /// Texts of the task manager that 039's task settings page reads (string-table texts; placeholders: their own names).
        /// </summary>
        public static class LocalText
        {
            public const string NewTask = nameof(NewTask);
        }

        /// <summary>
        /// Selects the Office 365 template folders instead of the on-premises ones.
        /// </summary>
        public static bool IsO365Template { get; set; }

        /// <summary>
        /// Set by the task wizard when the task is to run as soon as it is saved.
        /// </summary>
        public static bool RunTaskNow { get; set; }

        public static string CommonAppDataPath
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("PELVERA_DATA_ROOT");
                if (string.IsNullOrEmpty(root))
                {
                    root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera");
                }
                return Path.Combine(root, "XPlica");
            }
        }

        public static string CommonUserDataPath => Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Pelvera"), "XPlica");

        public static string ConfigFolderPath => Path.Combine(CommonAppDataPath, "Config");

        public static string TasksFolderPath => Path.Combine(CommonAppDataPath, "Tasks");

        public static string TaskHistoryFolderPath => Path.Combine(CommonAppDataPath, "TaskHistory");

        public static string TaskAuditsPath => Path.Combine(CommonAppDataPath, "TaskAudits");

        public static string TempFolderPath => Path.Combine(Path.GetTempPath(), "XPlica");

        public static string ProductBufferingSettingsFilePath => Path.Combine(ConfigFolderPath, "ProductBufferingSettings.XML");

        private static string TemplatesFolderPath => Path.Combine(ConfigFolderPath, IsO365Template ? "O365Templates" : "Templates");

        public static string ColumnMappingFolderPath => Path.Combine(TemplatesFolderPath, "ColumnMapping");

        public static string UserMappingFolderpath => Path.Combine(TemplatesFolderPath, "UserMapping");

        public static string DomainMappingFolderPath => Path.Combine(TemplatesFolderPath, "DomainMapping");

        public static string PermissionMappingFolderPath => Path.Combine(TemplatesFolderPath, "PermissionMapping");

        public static string ColumnCreationOptionsFolderPath => Path.Combine(TemplatesFolderPath, "ColumnCreationOptions");

        public static string ListCreationOptionFolderPath => Path.Combine(TemplatesFolderPath, "ListCreationOptions");

        /// <summary>
        /// True when the name can be used as a task or template file name.
        /// </summary>
        public static bool IsValidFileName(string name)
        {
            return !string.IsNullOrWhiteSpace(name) && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 && name.IndexOfAny(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }) < 0;
        }

        /// <summary>
        /// True when a task of this name is saved in the tasks folder.
        /// </summary>
        public static bool IsTaskExists(string taskName)
        {
            return IsValidFileName(taskName) && Directory.Exists(Path.Combine(TasksFolderPath, taskName));
        }
    }
}

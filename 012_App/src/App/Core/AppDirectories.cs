using System;
using System.IO;

namespace App.Core
{
    /// <summary>
    /// Folders where the list exporter keeps its configuration and task histories: under the common
    /// application data folder (Pelvera\SPListX), or the folder named by PELVERA_DATA_ROOT.
    /// </summary>
    internal static class AppDirectories
    {
        /// <summary>
        /// Folder of the configuration file.
        /// </summary>
        internal static string ConfigurationStore
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("PELVERA_DATA_ROOT");
                if (string.IsNullOrEmpty(root))
                {
                    root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera");
                }
                return Path.Combine(root, "SPListX");
            }
        }

        /// <summary>
        /// Folder of the task histories, one sub-folder a task.
        /// </summary>
        internal static string lt => Path.Combine(ConfigurationStore, "TaskHistory");
    }
}

using System.IO;
using Pelvera.DMS;

namespace DocumentTools
{
    /// <summary>
    /// The data folders of the tasks and settings, under the names the DocumentTools and DocKIT classes use;
    /// they are the folders of <see cref="TaskManager"/>.
    /// </summary>
    public static class AppStorage
    {
        public static string ApplicationDataPath => TaskManager.CommonAppDataPath;

        public static string SettingsFolder => TaskManager.ConfigFolderPath;

        public static string DataFolder => TaskManager.ConfigFolderPath;

        public static string DataFolderPath => TaskManager.ConfigFolderPath;

        public static string MyTaskFolderPath => TaskManager.TaskHistoryFolderPath;

        public static string GlobalSettingsFile => Path.Combine(DataFolder, "ProductGlobalSettings.XML");
    }
}

// The task model's members that 015's task details window and task report (ItemImport.TaskDetailsForm,
// App.ImportOptions.ExportReport) call under other names: a saved task read back from the tasks folder (Load with the
// task's own folder), and the flag the details window sets on the settings it reads.
using System.IO;

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>The saved task of the name in its own folder under the tasks folder (null when it can't be read).</summary>
        public static TaskSettings LoadTask(string taskName, string moduleName, string tasksFolder)
        {
            return Load(taskName, moduleName, Path.Combine(tasksFolder, taskName));
        }

        public static TaskSettings LoadSettings(string taskName, string moduleName, string tasksFolder)
        {
            return LoadTask(taskName, moduleName, tasksFolder);
        }

        /// <summary>Whether the settings read for the details window may be saved again.</summary>
        public bool SaveSettingsOption;

        public void SetSaveSettingsOption(bool save)
        {
            SaveSettingsOption = save;
        }
    }
}

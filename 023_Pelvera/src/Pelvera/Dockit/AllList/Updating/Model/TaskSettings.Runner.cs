using System.IO;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>The members under which UpdateRunner loads a task and finds its files.</summary>
    public partial class TaskSettings
    {
        /// <summary>The saved task of that name; the module does not change what is read.</summary>
        internal static TaskSettings GetSettings(string taskName, MigrationSettings.Constants.ModuleEnum module)
        {
            return CreateInstance(taskName, string.Empty);
        }

        /// <summary>The task's settings file.</summary>
        public string GetTaskSettingsPath()
        {
            return TaskSettingsFile;
        }

        /// <summary>The results of the task's last run, beside its settings file.</summary>
        public string GetResultSettingsPath()
        {
            return Path.Combine(Path.GetDirectoryName(TaskSettingsFile), "Result.XML");
        }
    }
}

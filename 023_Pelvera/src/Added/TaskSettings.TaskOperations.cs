// What 027's MappingWizard.TaskOperations (the other version's scheduler API) calls on the updater's task model:
// a saved task opened by name, its status, and a copy of it saved under a new name.
using Pelvera.Windows.Application.Schedule;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    public partial class TaskSettings
    {
        public static TaskSettings GetTaskSettings(string taskName, string taskType)
        {
            return Open(taskName, taskType);
        }

        /// <summary>Whether the task's schedule is enabled (027's RepositoryAPIs.JobStatus names).</summary>
        public string GetStatus()
        {
            return ScheduleTaskSettings.IsTaskEnabled(TaskName) ? "Enabled" : "Disabled";
        }

        /// <summary>The settings, read from the source task, are saved as a copy of it (under TaskName).</summary>
        public void CloneTaskSettings(string sourceTaskName)
        {
            SourceTaskName = sourceTaskName;
        }
    }
}

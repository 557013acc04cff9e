// The task activity log that the other version's import sources (Export.Data's ImportJob and MetadataDataSet,
// MetadataImport's ImportDocument and ExportJob) report their checks to, missing from the first commit. It is the
// engine's: the runner that records the checks of the task being run (TaskValidator.CheckSumUpdater, which each
// TaskRunner registers), under the names these files call it by (App.Importing.ProcessManager.Instance and .ActivityLog,
// DocumentImport.ProcessHost.StructurePanelFlow and .ActivityLog).
using Pelvera.Dockit.Importing.ProcessManagement;

namespace DocumentImport
{
    /// <summary>Hands a check on to the registered runner, as the engine's settings model does.</summary>
    public class TaskActivityLog
    {
        public void UpdateTaskActivity(TaskActivityType activityName, string activityValue)
        {
            TaskValidator.CheckSumUpdater.UpdateTaskActivity(activityName, activityValue);
        }

        public void UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue)
        {
            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(activityName, libraryName, activityValue);
        }

        public void LogUpdate(TaskActivityType activityName, string activityValue)
        {
            UpdateTaskActivity(activityName, activityValue);
        }
    }

    public static class ProcessHost
    {
        private static readonly TaskActivityLog log = new TaskActivityLog();

        public static TaskActivityLog StructurePanelFlow
        {
            get { return log; }
        }

        public static TaskActivityLog ActivityLog
        {
            get { return log; }
        }
    }
}

namespace App.Importing
{
    public static class ProcessManager
    {
        public static DocumentImport.TaskActivityLog Instance
        {
            get { return DocumentImport.ProcessHost.StructurePanelFlow; }
        }

        public static DocumentImport.TaskActivityLog ActivityLog
        {
            get { return DocumentImport.ProcessHost.StructurePanelFlow; }
        }
    }
}

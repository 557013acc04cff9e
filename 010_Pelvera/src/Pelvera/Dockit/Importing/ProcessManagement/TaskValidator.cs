namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Keeps the runner that records the validation checks of the task being run (its ICheckSumUpdater).
    /// Each TaskRunner registers itself through SetCheckSumUpdater; the settings model reports its checks
    /// through CheckSumUpdater. Outside a run (the task wizard reading a new task's items) no runner is registered: the
    /// checks then go to a recorder that keeps nothing.
    /// </summary>
    public class TaskValidator
    {
        private static ICheckSumUpdater _checkSumUpdater;

        public static ICheckSumUpdater CheckSumUpdater
        {
            get { return _checkSumUpdater ?? NoRun.Instance; }
        }

        public static void SetCheckSumUpdater(ICheckSumUpdater checkSumUpdater)
        {
            _checkSumUpdater = checkSumUpdater;
        }

        private sealed class NoRun : ICheckSumUpdater
        {
            internal static readonly NoRun Instance = new NoRun();

            public void UpdateTaskActivity(TaskActivityType activityName, string activityValue) { }

            public void UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue) { }
        }
    }
}

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Keeps the runner that records the validation checks of the task being run (its ICheckSumUpdater).
    /// Each TaskRunner registers itself through SetCheckSumUpdater; the settings model reports its checks
    /// through CheckSumUpdater.
    /// </summary>
    public class TaskValidator
    {
        private static ICheckSumUpdater _checkSumUpdater;

        public static ICheckSumUpdater CheckSumUpdater
        {
            get { return _checkSumUpdater; }
        }

        public static void SetCheckSumUpdater(ICheckSumUpdater checkSumUpdater)
        {
            _checkSumUpdater = checkSumUpdater;
        }
    }
}

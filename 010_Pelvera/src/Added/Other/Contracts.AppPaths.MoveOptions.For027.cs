// The move target 027's other-version move page (App/Scheduling MoveOptionsView) falls back to when the source files are
// not moved: the task manager's backup folder, where its twin PostMigrationSettingsPage points the move then.
namespace Contracts
{
    public static partial class AppPaths
    {
        public static string DefaultTargetLocation()
        {
            return Pelvera.DMS.TaskManager.BackupFolderPath;
        }
    }
}

// The move target 027's other-version move pages (App/Scheduling MoveOptionsView, MoveFilesPage) fall back to when the source files are
// not moved: the task manager's backup folder, where its twin PostMigrationSettingsPage points the move then.
namespace Contracts
{
    public partial class AppPaths
    {
        public static string DefaultTargetLocation()
        {
            return Pelvera.DMS.TaskManager.BackupFolderPath;
        }

        /// <summary>The same fallback under MoveFilesPage's name.</summary>
        public static string GetDefaultMoveFolder()
        {
            return DefaultTargetLocation();
        }
    }
}

// Constants table of the migrator engine. Its texts are not in the first commit: each member is a placeholder that holds
// its own name, written as the callers use it.
namespace Pelvera.XPlica.Exporting
{
    public static partial class Constants
    {
        public const string substi = nameof(substi);
        public const string subsch = nameof(subsch);
        public const string substil = nameof(substil);
        public const string XPlicaServicesExistence = nameof(XPlicaServicesExistence);
        public const string XPlicaServicesExistenceErrors = nameof(XPlicaServicesExistenceErrors);
    }

    /// <summary>Task type names of the migrator (stored with each task and compared by the runner); each is named by its own identifier.</summary>
    public static class TaskTypes
    {
        public const string FileSystemToSharePoint = nameof(FileSystemToSharePoint);
        public const string SharePointToFileSystem = nameof(SharePointToFileSystem);
        public const string ListManagementToSharePoint = nameof(ListManagementToSharePoint);
        public const string SharePointToListManagement = nameof(SharePointToListManagement);
        public const string Import = nameof(Import);
        // The type 023's list updater engine (TaskRunnerCore.ItemMetadataValues) compares its task's type with.
        public const string DOCKIT_TO_PORTAL = nameof(DOCKIT_TO_PORTAL);
    }

    /// <summary>Texts of the user interface that the engine's log lines carry (placeholders holding their own names).</summary>
    public static class UiConstants
    {
        public const string ErrorLogTitle = nameof(ErrorLogTitle);
    }
}

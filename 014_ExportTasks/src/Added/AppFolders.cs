// The list exporter's data folder (AppFolders, missing from the first commit): the folder above the saved tasks
// of 013's model, where the engine keeps its task-wide item database.
using System.IO;

namespace ExportTasks
{
    internal static class AppFolders
    {
        internal static string GetDataFolder() => Path.GetDirectoryName(Pelvera.SPListX.TaskBase.TasksRoot);
    }
}

// 008's list-exporter task runner (Pelvera.App.Launcher, verb "run") records each run in this library's task history
// (Pelvera.SPListX.TaskHistoryBase): the run's folder under the history root (AppDirectories.lt) and the history file
// name (StringTable) are internal.
using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.App.Launcher")]

// The names under which 022's results page of another version (ExportTaskViews/ExportTaskPage) reads a run's saved task
// (declared in no file): the task's settings from a given file, and the paging of its data files (as the built results
// viewer UpdateTaskActivityViewer sets Paginate before it shows them).
namespace Pelvera.DocKIT.AllList.Updating.Model
{
    public partial class TaskSettings
    {
        public static TaskSettings __n7c6805c69d6f2747d1d935f8(string taskName, string taskType, string taskSettingsPath) => CreateInstance(taskName, taskType, taskSettingsPath);

        public void SetPaginate(bool paginate) => Paginate = paginate;
    }
}

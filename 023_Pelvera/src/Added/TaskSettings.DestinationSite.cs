// The names under which 022's export-task destination page (ScheduleTaskUi/DestinationSitePage) reads the task
// (declared in no file): its name (empty while the task is new) and its update items file, whose
// content table holds the page's metadata and delete rule rows.
namespace Pelvera.DocKIT.AllList
{
    public abstract partial class TaskBase
    {
        public string GetTaskName() => TaskName;
    }
}

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    public partial class TaskSettings
    {
        public Pelvera.Dockit.AllList.Updating.Model.UpdateItemsDataFile GetUpdateItems() => UpdateItems;
    }
}

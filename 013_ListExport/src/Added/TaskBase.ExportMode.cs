// The task's type as 015's older batch page (AdvancedSearchRuleWizard.BatchExportPage) reads it from the task base: the
// export mode (GetExportMode), compared with the command task's type (a hidden name: a placeholder that returns its own
// name).
namespace Pelvera.SPListX
{
    public partial class TaskBase
    {
        public string TaskType => GetExportMode();

        public static string TaskCommand => nameof(TaskCommand);
    }
}

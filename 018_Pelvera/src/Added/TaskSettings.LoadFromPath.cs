// What 039's task report builder (ActivityLogExport.TaskReportBuilder) calls on the task settings under another version's
// name: the settings saved in a given folder (Load with the settings path).
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>Load: the task's settings as saved in the given folder.</summary>
        public static TaskSettings __n7c6805c69d6f2747d1d935f8(string taskName, string taskType, string taskSettingsPath)
        {
            return Load(taskName, taskType, taskSettingsPath);
        }
    }
}

// What 039's activity-log report pages (ActivityLogExport.ActivityLogReport: the report's links) call on the task
// settings under another version's names: the run's copy of the settings, opened to be viewed, and its data file.
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        public static TaskSettings NewInstance(string taskName, string taskType, string taskSettingsPath)
        {
            return Load(taskName, taskType, taskSettingsPath);
        }

        public void LoadSettings(bool userView)
        {
            SetUserView(userView);
        }

        public IDataFilePageable GetLookup()
        {
            return GetInputView();
        }
    }
}

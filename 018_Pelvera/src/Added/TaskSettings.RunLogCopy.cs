// What 039's task run log tables (ActivityLogExport.ActivityLogReport2: the task report's links) call on the task
// settings: the settings a run copied into its log folder, the data file a view of them reads, and the view flag.
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>True when the settings are opened to be viewed (the activity viewer's links), not to be run.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool IsUserView;

        /// <summary>The task's settings as saved in the given folder (a run's copy).</summary>
        public static TaskSettings Load(string taskName, string taskType, string taskSettingsPath)
        {
            return CreateInstance(taskName, taskType, taskSettingsPath);
        }

        public void SetUserView(bool userView)
        {
            IsUserView = userView;
        }

        /// <summary>The data file the task reads its items and metadata from.</summary>
        public IDataFilePageable GetInputView()
        {
            return Lookup;
        }
    }
}

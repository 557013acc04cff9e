namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>The names under which the wizards and the activity log exporter open a task.</summary>
    public partial class TaskSettings
    {
        public static TaskSettings Open(string taskName, string taskType, string taskSettingsPath)
        {
            return CreateInstance(taskName, taskType, taskSettingsPath);
        }

        public static TaskSettings TaskSettingsFactory(string taskName, string taskType)
        {
            return CreateInstance(taskName, taskType);
        }

        /// <summary>The task copier's names: a saved task opened by name and type, and saved again under a new name.</summary>
        public static TaskSettings Open(string taskName, string taskType)
        {
            return CreateInstance(taskName, taskType);
        }

        public void ChangeTaskName(string taskName)
        {
            SetBaseDate(taskName);
        }

        public string GetTargetListUrl()
        {
            return DestinationSite.TargetLibraryUrl;
        }
    }
}

// Missing base of the list exporter's saved task (Pelvera.SPListX.Exporting.Model.TaskSettings): task name,
// export mode and location, and the paths of the settings and items files kept in the task's folder.
using System;
using System.IO;
using System.Xml.Serialization;

namespace Pelvera.SPListX
{
    [Serializable]
    public partial class TaskBase
    {
        private string _taskLocation = string.Empty;
        private string _exportMode = string.Empty;

        /// <summary>Root folder of the saved tasks (a setting of the application, under the user's data folder).</summary>
        public static string TasksRoot = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Pelvera", "SPListX", "Tasks");

        [XmlAttribute]
        public string TaskName = string.Empty;

        [XmlAttribute]
        public string TaskDescription = string.Empty;

        [XmlAttribute]
        public string ExportMode
        {
            get { return _exportMode; }
            set { _exportMode = value ?? string.Empty; }
        }

        private Pelvera.Windows.Application.Schedule.ScheduleTaskSettings _scheduleSettings;

        /// <summary>The task's schedule (kept by the scheduler, not in the settings file).</summary>
        [XmlIgnore]
        public Pelvera.Windows.Application.Schedule.ScheduleTaskSettings ScheduleSettings
        {
            get
            {
                if (_scheduleSettings == null) _scheduleSettings = new Pelvera.Windows.Application.Schedule.ScheduleTaskSettings(TaskName, 0);
                return _scheduleSettings;
            }
        }

        public TaskBase() : this("", "") { }

        public TaskBase(string taskName, string taskDescription)
        {
            TaskName = taskName ?? string.Empty;
            TaskDescription = taskDescription ?? string.Empty;
        }

        public string GetTaskName() { return TaskName; }
        public string GetExportMode() { return _exportMode; }
        public void SetExportMode(string exportMode) { ExportMode = exportMode; }
        public string GetTaskLocation() { return _taskLocation; }
        public void SetTaskLocation(string taskLocation) { _taskLocation = taskLocation ?? string.Empty; }

        public static string BuildSettingsPath(string taskName)
        {
            return BuildSettingsPath(taskName, Path.Combine(TasksRoot, taskName));
        }

        public static string BuildSettingsPath(string taskName, string taskLocation)
        {
            return Path.Combine(taskLocation, "TaskSettings.xml");
        }

        public string GetSettingsPath()
        {
            return BuildSettingsPath(TaskName, GetFolder());
        }

        public string GetItemsFilePath()
        {
            return Path.Combine(GetFolder(), "Items.xml");
        }

        // The task's two files under the names the engine ListExporter copies them by before a run.
        public string GetTaskFilePath()
        {
            return GetSettingsPath();
        }

        public string GetOptionsFilePath()
        {
            return GetItemsFilePath();
        }

        private string GetFolder()
        {
            return _taskLocation != "" ? _taskLocation : Path.Combine(TasksRoot, TaskName);
        }

        /// <summary>Makes the task's folder; the derived settings then write their files into it.</summary>
        public virtual bool Save()
        {
            if (string.IsNullOrEmpty(TaskName)) return false;
            if (_taskLocation == "") _taskLocation = Path.Combine(TasksRoot, TaskName);
            Directory.CreateDirectory(_taskLocation);
            return true;
        }

        /// <summary>Called after a saved task was loaded.</summary>
        public virtual void Read()
        {
            if (_taskLocation == "" && TaskName != "") _taskLocation = Path.Combine(TasksRoot, TaskName);
        }
    }
}

// Members of the task model that 015's list-exporter forms call under other names or that they
// call and the model does not hold: the task copier's load, rename and file copy.
using System.IO;

namespace Pelvera.SPListX
{
    public partial class TaskBase
    {
        /// <summary>Names the task (the schedule page sets the name typed for a new task).</summary>
        public void SetTaskName(string taskName) { TaskName = taskName ?? string.Empty; }
    }
}

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>The saved task of the name (null when it can't be read).</summary>
        public static TaskSettings CreateInstance(string taskName, string taskType)
        {
            return Load(taskName, taskName);
        }

        /// <summary>
        /// The task wizard's settings: the saved task of the name, or new settings of the type for an empty name (Load).
        /// A new task keeps the type as its export mode, which the task windows hand the wizard again to edit it.
        /// </summary>
        public static TaskSettings CreateTaskSettings(string taskName, string taskType)
        {
            TaskSettings settings = Load(taskName, taskType);
            if (settings != null && string.IsNullOrEmpty(settings.GetExportMode())) settings.SetExportMode(taskType);
            return settings;
        }

        /// <summary>Makes these settings the settings of a new task of the name, in that task's own folder.</summary>
        public void CopyTask(string destinationTaskName)
        {
            TaskName = destinationTaskName ?? string.Empty;
            SetTaskLocation(string.Empty);
        }

        /// <summary>Copies the source task's items file into this task's folder.</summary>
        public void CopyTaskFiles(string sourceTaskName)
        {
            string sourceItems = Path.Combine(Path.GetDirectoryName(BuildSettingsPath(sourceTaskName)), Path.GetFileName(GetItemsFilePath()));
            if (!File.Exists(sourceItems)) return;
            Directory.CreateDirectory(Path.GetDirectoryName(GetItemsFilePath()));
            File.Copy(sourceItems, GetItemsFilePath(), true);
        }
    }
}

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class SiteDetails
    {
        /// <summary>Whether the online site is reached through the browser's active sign-in (015's site page sets it).</summary>
        public bool UseIEWebAuth { get; set; }

        /// <summary>The same flag under the source site page's name (015 MetadataExportPages/SourceSitePage): the online portal's sign-in was active.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool msOnPortelLoad { get { return UseIEWebAuth; } set { UseIEWebAuth = value; } }
    }
}

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>The list the task exports (015's file options page fills its list-name macro with it).</summary>
        public string SharePointListName() { return ListName; }

        /// <summary>The kind of workbook the metadata file is written as (its metadata file format).</summary>
        public string WorkbookType() { return Metadata.MetadataFileFormat.ToString(); }

        /// <summary>
        /// The engine's items-list export mode: the mode in which the task's items table is keyed by item and location
        /// (ItemSource, which the items editor fills) and saved with the task (Save). 015's list export wizard, whose
        /// steps hold the items page, makes tasks of this mode (its task type is the task's export mode).
        /// </summary>
        public static string ItemsListExportMode() { return ListExport.StringTable.ReadStringAt2820Len8(); }
    }
}

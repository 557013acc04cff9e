// Members of the task model that 015's search rule wizard pages read and set and the model does not hold:
// the metadata file's time-stamp option and the columns chosen for the metadata file.
namespace Pelvera.SPListX.Exporting.Model
{
    public partial class MetadataOptions
    {
        /// <summary>
        /// Whether each export writes a new metadata file with the time in its name (the third choice beside
        /// AppendMetadataFile and OverwriteMetadataFile).
        /// </summary>
        public bool TagTimeStampMetadataFile = false;
    }

    public partial class TaskSettings
    {
        /// <summary>The columns chosen for the metadata file, as the metadata page keeps them (empty: none chosen).</summary>
        public string SelectedColumns = "";
    }
}

namespace Pelvera.SPListX.Exporting.Model
{
    /// <summary>The task's kind as 015's folder page compares it (ExportTask.ExportTaskType).</summary>
    public static class ExportTask
    {
        public enum ExportTaskType
        {
            Sites = 1
        }
    }

    public partial class TaskSettings
    {
        /// <summary>The task's kind named by its export mode (no kind of that name: the default value).</summary>
        public ExportTask.ExportTaskType TaskType
        {
            get
            {
                ExportTask.ExportTaskType taskType;
                return System.Enum.TryParse(GetExportMode(), true, out taskType) ? taskType : default(ExportTask.ExportTaskType);
            }
        }
    }
}

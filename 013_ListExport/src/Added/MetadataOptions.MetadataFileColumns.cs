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
    /// <summary>
    /// The task's kind as 015's folder page names it (ExportTask.ExportTaskType); the task's type itself is the
    /// task base's TaskType, its export mode's name (the page compares the two by name).
    /// </summary>
    public static class ExportTask
    {
        public enum ExportTaskType
        {
            Sites = 1
        }
    }
}

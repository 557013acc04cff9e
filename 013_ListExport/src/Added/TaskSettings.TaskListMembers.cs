// Members of the saved export task that the task-manager windows (008) show in their task lists and
// detail views: where the export writes, the list it reads and the task's last and next runs.
// Paths come from the task's metadata-file options; the run record is kept in the settings file
// beside the other attributes.
using System.Xml.Serialization;

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>Name of the list that the task exports.</summary>
        [XmlAttribute()]
        public string ListName = string.Empty;

        /// <summary>Time the task's run starts, as shown in the task list.</summary>
        [XmlAttribute()]
        public string RunStartTime = string.Empty;

        /// <summary>Schedule, frequency, run status and last/next run of the task.</summary>
        [XmlAttribute("Schedule")]
        public string ScheduleValue = string.Empty;
        [XmlAttribute("Frequency")]
        public string FrequencyValue = string.Empty;
        [XmlAttribute("Status")]
        public string StatusValue = string.Empty;
        [XmlAttribute("LastRun")]
        public string LastRunValue = string.Empty;
        [XmlAttribute("NextRunDate")]
        public string NextRunDateValue = string.Empty;
        [XmlAttribute("NextRunTime")]
        public string NextRunTimeValue = string.Empty;

        /// <summary>Folder that the export writes to.</summary>
        [XmlIgnore()]
        public string Destination { get { return Metadata.MetadataFileExportPath; } }

        [XmlIgnore()]
        public string ExportPath { get { return Metadata.MetadataFileExportPath; } }

        [XmlIgnore()]
        public string FilePath { get { return Metadata.MetadataFileExportPath; } }

        /// <summary>Name of the file that the export writes, without its extension.</summary>
        [XmlIgnore()]
        public string FilePattern { get { return Metadata.MetadataFileName; } }

        public string ScheduleText() { return ScheduleValue ?? string.Empty; }
        public string Frequency() { return FrequencyValue ?? string.Empty; }
        public string StatusText() { return StatusValue ?? string.Empty; }
        public string LastRun() { return LastRunValue ?? string.Empty; }
        public string NextRunDate() { return NextRunDateValue ?? string.Empty; }
        public string NextRunTime() { return NextRunTimeValue ?? string.Empty; }
    }
}

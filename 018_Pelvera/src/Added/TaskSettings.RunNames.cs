// The names under which the publish wizard's run page (039 ExportWizard/TaskRunView) hands the task to its run and log
// classes (ExportProgressForm.Initialize, ActivityLogReport2 and ActivityLogEntry, whose constructors take the task's
// name and type in that place): the task's name and type.
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        [System.Xml.Serialization.XmlIgnore]
        public string TaskId => TaskName;

        [System.Xml.Serialization.XmlIgnore]
        public string TaskHistoryId => TaskType;
    }
}

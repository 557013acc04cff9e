// Members of the task settings that TaskRunnerCore reads and that the model file does not declare: the destination list
// of a list-to-list run and the choice values collected for its choice fields during the run; and the names under which
// the engine (TaskProcessManager) and the task monitor (042) load a task's settings, joined to CreateInstance.
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Xml.Serialization;
using Pelvera.XPlica.Exporting.ListManagement;

namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>The destination list of the run, set when the run connects to it.</summary>
        [XmlIgnore]
        public SharePointList DestinationList;

        /// <summary>Choice values met during the run, per destination choice field.</summary>
        [XmlIgnore]
        public Dictionary<ListField, StringCollection> ChoiceFields = new Dictionary<ListField, StringCollection>();

        /// <summary>The task's saved settings, or new settings when the task has none (see CreateInstance).</summary>
        public static TaskSettings Load(string taskName, string taskType)
        {
            return CreateInstance(taskName, taskType);
        }

        /// <summary>The settings of the task itself, as the task monitor reads them before and after a run.</summary>
        public static TaskSettings GetTaskLevelSetting(string taskName, string taskType)
        {
            return CreateInstance(taskName, taskType);
        }
    }
}

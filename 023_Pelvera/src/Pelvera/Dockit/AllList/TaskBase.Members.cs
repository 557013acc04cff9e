using System.IO;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList
{
    /// <summary>The names under which 022's wizard pages read the task's action and its saved file.</summary>
    public abstract partial class TaskBase
    {
        /// <summary>The action type under the name that the summary page reads.</summary>
        [XmlIgnore]
        public BaseActionType EnumActionType
        {
            get { return ActionType; }
            set { ActionType = value; }
        }

        /// <summary>The action type under the name that the schedule wizard's description page reads.</summary>
        [XmlIgnore]
        public BaseActionType TaskAction
        {
            get { return ActionType; }
            set { ActionType = value; }
        }

        /// <summary>The action type under the name that 022's update task navigator (DocKitTaskNavigation) reads.</summary>
        [XmlIgnore]
        public BaseActionType BaseActionType
        {
            get { return ActionType; }
            set { ActionType = value; }
        }

        /// <summary>The settings file of a task that was saved before; empty for a new task.</summary>
        [XmlIgnore]
        public string ConfigurationFile
        {
            get
            {
                string file = TaskSettingsFile;
                return !string.IsNullOrEmpty(file) && File.Exists(file) ? file : string.Empty;
            }
        }
    }
}

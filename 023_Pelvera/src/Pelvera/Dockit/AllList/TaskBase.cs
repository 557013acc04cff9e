using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList
{
    /// <summary>
    /// Base of the list updater's task settings: the shared task persistence of Pelvera.DocKIT.TaskBase,
    /// saved with or without its schedule.
    /// </summary>
    [XmlType("AllListTaskBase")]
    public abstract partial class TaskBase : Pelvera.DocKIT.TaskBase
    {
        protected TaskBase(string taskName, string taskType) : base(taskName, taskType)
        {
        }

        public override void GenerateStructure()
        {
        }

        /// <summary>
        /// The profile a scheduled run starts the task under: the runner takes it as the task type.
        /// </summary>
        [XmlIgnore]
        public string ScheduleProfile
        {
            get { return TaskType; }
        }

        /// <summary>What the task does with the list items (chosen in the wizard, saved with the task).</summary>
        [XmlAttribute]
        public BaseActionType ActionType;

        public BaseActionType GetActionType()
        {
            return ActionType;
        }

        public virtual bool Save(bool isIncludeSchedule)
        {
            return base.Save();
        }
    }
}

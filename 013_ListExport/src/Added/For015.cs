// Members of the task model that 015's list-exporter forms call under other names.
namespace Pelvera.SPListX
{
    public partial class TaskBase
    {
        /// <summary>
        /// The task's name under the name 015's condition form calls (empty for a task not saved yet).
        /// </summary>
        public string PF7lmZ() { return GetTaskName(); }
    }
}

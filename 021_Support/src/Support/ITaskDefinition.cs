/*
 * Declares the contracts for a task definition that loads its TaskProperty list and for a runner
 * that opens and closes activity persistence, runs a named task and can cancel it.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace Support
{
    using Pelvera.DocKIT.AllList;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Text;

    public interface ITaskDefinition
    {
        string TaskName { get; set; }

        string TaskType { get; set; }

        string TaskSettingsPath { get; set; }

        System.Collections.Generic.List<TaskProperty> TaskPropertyList { get; }

        void LoadProperties();
    }

    public interface ITaskRunner
    {
        ITaskRunnerEventSource TaskRunnerEventSource { get; }

        bool CreateTaskActivityPersistance(string activityLogPath);

        /// <summary>
        /// isScheduleRun is passed by reference, so an implementation can change the caller's flag.
        /// </summary>
        RunTaskResult RunTask(string taskName, ref bool isScheduleRun);

        bool CloseTaskActivityPersistance();

        bool CancelTask();
    }

    public delegate void TaskActivityHandler(object sender, SolutionResultAvailableEventArgs e);
}

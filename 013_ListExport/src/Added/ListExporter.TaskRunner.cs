// The engine ListExporter (its ExportJobBase half) as 012's runner contract App.Core.ITaskRunner, which 008's task
// runner hosts: RunTask and CancelTask are the class's own; its event source is the private field the engine raises
// its status on (a host must listen: EventPublisher raises without a check); the run's activity folder
// (CreateTaskActivityPersistance/CloseTaskActivityPersistance) is in no file of this half: RunTask copies the task's
// files into it under the name TemporaryFileDirectory, which nothing else sets.
using System.IO;

namespace ListExport
{
    public partial class ListExporter : App.Core.ITaskRunner
    {
        App.Core.EventPublisher App.Core.ITaskRunner.TaskRunnerEventSource
        {
            get { return TaskRunnerEventSource; }
        }

        /// <summary>Takes the run's activity folder; RunTask creates it if it is missing.</summary>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            if (string.IsNullOrEmpty(activityLogPath)) return false;
            // RunTask joins the folder and the copies' names without a separator.
            TemporaryFileDirectory = activityLogPath.EndsWith(Path.DirectorySeparatorChar.ToString()) ? activityLogPath : activityLogPath + Path.DirectorySeparatorChar;
            return true;
        }

        /// <summary>The run's closing step already closed its files (RunTask); nothing stays open.</summary>
        public bool CloseTaskActivityPersistance()
        {
            return true;
        }
    }
}

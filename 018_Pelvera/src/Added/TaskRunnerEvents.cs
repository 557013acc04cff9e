// Progress events of the migrator's task runner (missing from the first commit), written from TaskRunnerCore's calls.
using System;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public interface ITaskRunnerEventSource
    {
        event EventHandler<TaskRunnerProgressEventArgs> ProgressChanged;

        void OnTaskRunnerProgressChange(string taskName, string message, string destinationUrl, int currentProgress, int compoundProgress);
    }

    public class TaskRunnerProgressEventArgs : EventArgs
    {
        public TaskRunnerProgressEventArgs(string taskName, string message, string destinationUrl, int currentProgress, int compoundProgress)
        {
            TaskName = taskName;
            Message = message;
            DestinationUrl = destinationUrl;
            CurrentProgress = currentProgress;
            CompoundProgress = compoundProgress;
        }

        public string TaskName { get; }
        public string Message { get; }
        public string DestinationUrl { get; }
        public int CurrentProgress { get; }
        public int CompoundProgress { get; }
    }

    public class TaskRunnerEventSource : ITaskRunnerEventSource
    {
        public event EventHandler<TaskRunnerProgressEventArgs> ProgressChanged;

        public void OnTaskRunnerProgressChange(string taskName, string message, string destinationUrl, int currentProgress, int compoundProgress)
        {
            ProgressChanged?.Invoke(this, new TaskRunnerProgressEventArgs(taskName, message, destinationUrl, currentProgress, compoundProgress));
        }
    }

    /// <summary>What the migrator's runners offer to a host that runs them and keeps their activity logs.</summary>
    public interface ITaskRunner
    {
        ITaskRunnerEventSource TaskRunnerEventSource { get; }

        bool CreateTaskActivityPersistance(string activityLogPath);

        bool CloseTaskActivityPersistance();
    }
}

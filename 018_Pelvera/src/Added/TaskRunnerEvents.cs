// Progress events of the migrator's task runner (missing from the first commit), written from TaskRunnerCore's calls.
using System;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public interface ITaskRunnerEventSource
    {
        event EventHandler<TaskRunnerProgressEventArgs> ProgressChanged;

        void OnTaskRunnerProgressChange(string taskName, string message, string destinationUrl, int currentProgress, int compoundProgress);

        /// <summary>Raised by OnTaskRunnerMarquee: true when the progress is unknown (a marquee bar), false for blocks.</summary>
        event EventHandler<bool> ProgressModeChanged;

        /// <summary>Raised by OnTaskRunnerStatusUpdate with the runner's current action.</summary>
        event EventHandler<TaskRunnerStatusEventArgs> StatusUpdated;

        /// <summary>Raised by OnTaskRunnerCancel when the run is being cancelled.</summary>
        event EventHandler<bool> Cancelled;

        void OnTaskRunnerMarquee(bool isMarquee);

        void OnTaskRunnerStatusUpdate(string status, int index, string source, string destination, string item, string version, string remarks, int state);

        void OnTaskRunnerCancel(bool isCompleted);
    }

    public class TaskRunnerStatusEventArgs : EventArgs
    {
        public TaskRunnerStatusEventArgs(string status, int index, string source, string destination, string item, string version, string remarks, int state)
        {
            Status = status;
            Index = index;
            Source = source;
            Destination = destination;
            Item = item;
            Version = version;
            Remarks = remarks;
            State = state;
        }

        public string Status { get; }
        public int Index { get; }
        public string Source { get; }
        public string Destination { get; }
        public string Item { get; }
        public string Version { get; }
        public string Remarks { get; }
        public int State { get; }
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

        public event EventHandler<bool> ProgressModeChanged;
        public event EventHandler<TaskRunnerStatusEventArgs> StatusUpdated;
        public event EventHandler<bool> Cancelled;

        public void OnTaskRunnerMarquee(bool isMarquee)
        {
            ProgressModeChanged?.Invoke(this, isMarquee);
        }

        public void OnTaskRunnerStatusUpdate(string status, int index, string source, string destination, string item, string version, string remarks, int state)
        {
            StatusUpdated?.Invoke(this, new TaskRunnerStatusEventArgs(status, index, source, destination, item, version, remarks, state));
        }

        public void OnTaskRunnerCancel(bool isCompleted)
        {
            Cancelled?.Invoke(this, isCompleted);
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

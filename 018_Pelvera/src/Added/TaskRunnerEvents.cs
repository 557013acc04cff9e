// Progress events of the migrator's task runner (missing from the first commit), written from TaskRunnerCore's calls and from what
// 042's ProgressForm handles (ProgressChanged with TaskProgressChangedEventArgs, TaskStarted, TaskCompleted).
using System;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public interface ITaskRunnerEventSource
    {
        event EventHandler<TaskProgressChangedEventArgs> ProgressChanged;

        void OnTaskRunnerProgressChange(string taskName, string message, string destinationUrl, int currentProgress, int compoundProgress);

        /// <summary>Raises ProgressChanged with the runner's counters (042's TaskRunner, on each status update).</summary>
        void OnTaskRunnerProgressChange(TaskProgressChangedEventArgs progress);

        /// <summary>Raised by OnTaskStarted before a run, with the users it runs as (042's ProgressForm records them).</summary>
        event EventHandler<TaskStartedEventArgs> TaskStarted;

        /// <summary>Raised by OnTaskCompleted after a run: true when it was cancelled.</summary>
        event EventHandler<bool> TaskCompleted;

        void OnTaskStarted(string sourceUserName, string destinationUserName, string statusMessage);

        void OnTaskCompleted(bool isCancelled);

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

    /// <summary>The progress of a run as 042's ProgressForm shows it: the action, its source and destination, the entry's and
    /// the run's percentage, the items processed and failed, and the sizes (KB) processed.</summary>
    public class TaskProgressChangedEventArgs : EventArgs
    {
        public string TaskName { get; set; }
        public string ActionName { get; set; }
        public string SourceDescription { get; set; }
        public string BulkSourceDescription { get; set; }
        public string DestinationDescription { get; set; }
        public int CurrentTaskProgress { get; set; }
        public int OverallTaskProgress { get; set; }
        public ulong TotalItemsToProcess { get; set; }
        public ulong TotalItemsProcessed { get; set; }
        public int TotalItemsFailed { get; set; }
        public double ItemsProcessedSizeInKb { get; set; }
        public double CompletedItemsProcessedSizeInKb { get; set; }
        public double TotalDataSizeInKb { get; set; }
    }

    public class TaskStartedEventArgs : EventArgs
    {
        public TaskStartedEventArgs(string sourceUserName, string destinationUserName, string statusMessage)
        {
            SourceUserName = sourceUserName;
            DestinationUserName = destinationUserName;
            StatusMessage = statusMessage;
        }

        public string SourceUserName { get; }
        public string DestinationUserName { get; }
        public string StatusMessage { get; }
    }

    public class TaskRunnerEventSource : ITaskRunnerEventSource
    {
        public event EventHandler<TaskProgressChangedEventArgs> ProgressChanged;
        public event EventHandler<TaskStartedEventArgs> TaskStarted;
        public event EventHandler<bool> TaskCompleted;

        public void OnTaskRunnerProgressChange(string taskName, string message, string destinationUrl, int currentProgress, int compoundProgress)
        {
            OnTaskRunnerProgressChange(new TaskProgressChangedEventArgs
            {
                TaskName = taskName,
                SourceDescription = message,
                DestinationDescription = destinationUrl,
                CurrentTaskProgress = currentProgress,
                OverallTaskProgress = compoundProgress
            });
        }

        public void OnTaskRunnerProgressChange(TaskProgressChangedEventArgs progress)
        {
            ProgressChanged?.Invoke(this, progress);
        }

        public void OnTaskStarted(string sourceUserName, string destinationUserName, string statusMessage)
        {
            TaskStarted?.Invoke(this, new TaskStartedEventArgs(sourceUserName, destinationUserName, statusMessage));
        }

        public void OnTaskCompleted(bool isCancelled)
        {
            TaskCompleted?.Invoke(this, isCancelled);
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

    public partial class TaskRunnerCore
    {
        /// <summary>The run's progress after a status update, from the runner's counters: the entry's percentage and its sizes
        /// scanned and exported, the entries processed of the run's, its errors and the size migrated so far (KB).</summary>
        internal TaskProgressChangedEventArgs GetProgress(string actionName)
        {
            return new TaskProgressChangedEventArgs
            {
                TaskName = _taskName,
                ActionName = actionName,
                SourceDescription = _actionSource,
                BulkSourceDescription = _actionSource,
                DestinationDescription = _actionDestination,
                CurrentTaskProgress = _percentageCompleted,
                OverallTaskProgress = _overallItemsToProcess == 0 ? 0 : (int)Math.Min(100, 100 * (ulong)_overallItemsProcessed / _overallItemsToProcess),
                TotalItemsToProcess = _overallItemsToProcess,
                TotalItemsProcessed = (ulong)_overallItemsProcessed,
                TotalItemsFailed = _overallErrors,
                ItemsProcessedSizeInKb = _totalSize,
                CompletedItemsProcessedSizeInKb = _exportedSize,
                TotalDataSizeInKb = _overallSize
            };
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

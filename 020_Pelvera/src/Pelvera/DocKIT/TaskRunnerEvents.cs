using System;
using System.ComponentModel;

namespace Pelvera.DocKIT
{
    /// <summary>
    /// Progress of a task run, as passed to <see cref="TaskRunnerStatusUpdateEventHandler"/>.
    /// </summary>
    public class TaskRunnerStatusUpdateEventArgs : EventArgs
    {
        public TaskRunnerStatusUpdateEventArgs(string sourceText, string destinationText)
            : this(string.Empty, sourceText, destinationText, 0, 0)
        {
        }

        public TaskRunnerStatusUpdateEventArgs(string sourceText, string destinationText, int percentageCompleted)
            : this(string.Empty, sourceText, destinationText, percentageCompleted, 0)
        {
        }

        public TaskRunnerStatusUpdateEventArgs(string actionName, string sourceText, string destinationText, int percentageCompleted)
            : this(actionName, sourceText, destinationText, percentageCompleted, 0)
        {
        }

        public TaskRunnerStatusUpdateEventArgs(string actionName, string sourceText, string destinationText, int percentageCompleted, int overallPercentageCompleted)
        {
            ActionName = actionName;
            SourceText = sourceText;
            DestinationText = destinationText;
            PercentageCompleted = percentageCompleted;
            OverallPercentageCompleted = overallPercentageCompleted;
        }

        public string ActionName { get; }

        public string SourceText { get; }

        public string DestinationText { get; }

        public int PercentageCompleted { get; }

        public int OverallPercentageCompleted { get; }
    }

    /// <summary>
    /// The user account a scheduled run connects with.
    /// </summary>
    public class TaskRunnerScheduledUserConnectionEventArgs : EventArgs
    {
        public TaskRunnerScheduledUserConnectionEventArgs(string userName)
        {
            UserName = userName;
        }

        public string UserName { get; }
    }

    /// <summary>
    /// Raises the status, cancel and marquee events of a task runner (<see cref="ITaskRunner.TaskRunnerEventSource"/>).
    /// </summary>
    public class TaskRunnerStatusUpdateEventSource
    {
        public event TaskRunnerStatusUpdateEventHandler TaskRunnerStatusUpdate;

        public event TaskRunnerCancelEventHandler TaskRunnerCancel;

        public event TaskRunnerMarqueeEventHandler TaskRunnerMarquee;

        public event TaskRunnerScheduledUserConnectionEventHandler TaskRunnerScheduledUserConnection;

        public void OnTaskRunnerStatusUpdate(string sourceText, string destinationText)
        {
            TaskRunnerStatusUpdate?.Invoke(this, new TaskRunnerStatusUpdateEventArgs(sourceText, destinationText));
        }

        public void OnTaskRunnerStatusUpdate(string sourceText, string destinationText, int percentageCompleted)
        {
            TaskRunnerStatusUpdate?.Invoke(this, new TaskRunnerStatusUpdateEventArgs(sourceText, destinationText, percentageCompleted));
        }

        public void OnTaskRunnerStatusUpdate(string actionName, string sourceText, string destinationText, int percentageCompleted)
        {
            TaskRunnerStatusUpdate?.Invoke(this, new TaskRunnerStatusUpdateEventArgs(actionName, sourceText, destinationText, percentageCompleted));
        }

        public void OnTaskRunnerStatusUpdate(string actionName, string sourceText, string destinationText, int percentageCompleted, int overallPercentageCompleted)
        {
            TaskRunnerStatusUpdate?.Invoke(this, new TaskRunnerStatusUpdateEventArgs(actionName, sourceText, destinationText, percentageCompleted, overallPercentageCompleted));
        }

        // The forms in which the runners report their counts with the status (010 TaskRunner.ActivityTracking, 018 TaskRunnerCore) and
        // the move dialog its end (027 MoveItemsDialog); the listeners read the action and the overall progress.
        public void OnTaskRunnerStatusUpdate(string status, int overallPercentageCompleted, string sourceText, string destinationText, string success, string errors, string ignored, int state)
        {
            OnTaskRunnerStatusUpdate(status, sourceText, destinationText, 0, overallPercentageCompleted);
        }

        // 010 TaskRunner.RunAndCancelTask gives the counts as numbers.
        public void OnTaskRunnerStatusUpdate(string status, int overallPercentageCompleted, string sourceText, string destinationText, int success, int errors, string ignored, int state)
        {
            OnTaskRunnerStatusUpdate(status, sourceText, destinationText, 0, overallPercentageCompleted);
        }

        public void OnTaskRunnerStatusUpdate(string status, int overallPercentageCompleted, string sourceText, string destinationText, string success, string errors, string ignored, string totalSites, string processedSites, int state)
        {
            OnTaskRunnerStatusUpdate(status, sourceText, destinationText, 0, overallPercentageCompleted);
        }

        public void OnTaskRunnerStatusUpdate(string actionName, string sourceText, string destinationText, int percentageCompleted, int overallPercentageCompleted, string success, string errors, string ignored, string state)
        {
            OnTaskRunnerStatusUpdate(actionName, sourceText, destinationText, percentageCompleted, overallPercentageCompleted);
        }

        public void OnTaskRunnerCancel(bool canAllowCancel)
        {
            TaskRunnerCancel?.Invoke(this, canAllowCancel);
        }

        public void OnTaskRunnerMarquee(bool marquee)
        {
            TaskRunnerMarquee?.Invoke(this, marquee);
        }

        public void OnTaskRunnerScheduledUserConnection(string userName)
        {
            TaskRunnerScheduledUserConnection?.Invoke(this, new TaskRunnerScheduledUserConnectionEventArgs(userName));
        }
    }

    /// <summary>
    /// A saved task, by name and type.
    /// </summary>
    public interface ITask
    {
        string TaskName { get; }
        string TaskType { get; }
    }

    /// <summary>
    /// The controller handed with a viewer to <see cref="ITaskHistoryManager.LoadActivityLogViewerDialog"/>.
    /// </summary>
    public interface ITaskActivityController
    {
    }

    /// <summary>
    /// Passed to <see cref="NavigatingDelegate"/> before a wizard moves; setting Cancel stops the move.
    /// </summary>
    public class NavigatingEventArgs : CancelEventArgs
    {
    }

    /// <summary>
    /// Passed to <see cref="NavigatedDelegate"/> after a wizard has moved.
    /// </summary>
    public class NavigatedEventArgs : EventArgs
    {
    }
}

namespace Pelvera.DocKIT.Controls
{
    /// <summary>
    /// Passed before a node expands; setting Cancel keeps it collapsed.
    /// </summary>
    public class ExpandingEventArgs : CancelEventArgs
    {
    }

    /// <summary>
    /// Passed after a node has expanded.
    /// </summary>
    public class ExpandedEventArgs : EventArgs
    {
    }

    /// <summary>
    /// Passed before a node collapses; setting Cancel keeps it expanded.
    /// </summary>
    public class CollapsingEventArgs : CancelEventArgs
    {
    }

    /// <summary>
    /// Passed after a node has collapsed.
    /// </summary>
    public class CollapsedEventArgs : EventArgs
    {
    }
}

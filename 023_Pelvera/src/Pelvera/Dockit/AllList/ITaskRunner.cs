using System;

namespace Pelvera.DocKIT.AllList
{
    /// <summary>
    /// What the list updater's runners (UpdateRunner) offer to the program that starts them: a run by task
    /// name with its result, cancellation, the activity log and progress events.
    /// </summary>
    public interface ITaskRunner
    {
        TaskRunnerEventSource TaskRunnerEventSource { get; }

        bool IsTaskSoftCancelSignaled { get; }

        bool CreateTaskActivityPersistance(string activityLogPath);

        bool CloseTaskActivityPersistance();

        RunTaskResult RunTask(string taskName, bool isScheduledRun);

        bool CancelTask();

        RunTaskResult ValidateTaskSettings(TaskBase taskBase);
    }

    /// <summary>Progress of a list updater run, as passed to <see cref="TaskRunnerEventSource.FilePolled"/>.</summary>
    public class FilePollEventArgs : EventArgs
    {
        public FilePollEventArgs(string activity, string sourcePath, string destinationPath, int progress, int overallProgress,
            string status, string errorMessage, string exceptionMessage, string remarks)
        {
            Activity = activity;
            SourcePath = sourcePath;
            DestinationPath = destinationPath;
            Progress = progress;
            OverallProgress = overallProgress;
            Status = status;
            ErrorMessage = errorMessage;
            ExceptionMessage = exceptionMessage;
            Remarks = remarks;
        }

        public string Activity { get; }
        public string SourcePath { get; }
        public string DestinationPath { get; }
        public int Progress { get; }
        public int OverallProgress { get; }
        public string Status { get; }
        public string ErrorMessage { get; }
        public string ExceptionMessage { get; }
        public string Remarks { get; }
    }

    /// <summary>Raises the progress events of a list updater run (<see cref="ITaskRunner.TaskRunnerEventSource"/>).</summary>
    public class TaskRunnerEventSource
    {
        public event EventHandler<FilePollEventArgs> FilePolled;

        public void FilePoll(string activity, string sourcePath, string destinationPath, int progress, int overallProgress,
            string status, string errorMessage, string exceptionMessage, string remarks)
        {
            FilePolled?.Invoke(this, new FilePollEventArgs(activity, sourcePath, destinationPath, progress, overallProgress,
                status, errorMessage, exceptionMessage, remarks));
        }
    }
}

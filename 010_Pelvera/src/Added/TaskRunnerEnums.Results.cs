// Result codes, a column name and the environment probe that the runner TaskRunner names and no file of the first
// commit holds (missing from the first commit), written from their callers: TaskRunner.ImportProcess (FileStatus: the re-import
// walk re-queues the files whose earlier activity result says imported), TaskRunner.ActivityTracking (ActionResult: TrackProcess
// keeps the status of a validation entry that would be skipped), TaskRunner.HelpersAndEvaluate (FileEntityAttributes: the batch row's
// relative path column) and TaskRunner.RunAndCancelTask (EnvironmentDetector: RunTask logs the runtime before it starts).
using System;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>The activity result an item's earlier run left in the re-import activity log (TaskSettings.GetReimportActivityDetails).</summary>
    public enum FileStatus
    {
        /// <summary>The item was imported (the result the import steps record for an imported item).</summary>
        ImportFinished = 1
    }

    /// <summary>Activity results that TrackProcess treats apart.</summary>
    public enum ActionResult
    {
        /// <summary>A validation run's "would be skipped" entry (the result the steps record with the status copied into the
        /// remarks), whose status TrackProcess keeps.</summary>
        MetadataImportSkipped = 8
    }

    /// <summary>Column names of a batch file's rows. Placeholders that hold their own names (BUILD.md).</summary>
    public static partial class FileEntityAttributes
    {
        public const string RelativedPath = nameof(RelativedPath);
    }

    /// <summary>Writes the runtime the task runs on (framework version, operating system, process bitness) to the error
    /// log, so that a run's log tells where it ran.</summary>
    public static class EnvironmentDetector
    {
        public static void DetectNetFxEnvironment()
        {
            string runtime = Type.GetType("Mono.Runtime") != null ? "Mono" : ".NET Framework";
            ErrorLog.ActiveErrorLogWriter.WriteToLog("EnvironmentDetector", "DetectNetFxEnvironment",
                new object[] { runtime, Environment.Version.ToString(), Environment.OSVersion.ToString(), Environment.Is64BitProcess ? "64-bit" : "32-bit" });
        }
    }
}

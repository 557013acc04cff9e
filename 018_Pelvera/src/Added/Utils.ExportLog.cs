// The helper TaskRunnerCore.PauseWorkflows names its log entries by (Utils.GetExportLogPath(), missing from the first commit): the
// workflow steps of .PauseWorkflows write their failures to the active error log under the path of that log.
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class Utils
    {
        /// <summary>The path of the log the run writes its errors to.</summary>
        public static string GetExportLogPath() => ErrorLog.ActiveErrorLogWriter.ErrorLogPath;
    }
}

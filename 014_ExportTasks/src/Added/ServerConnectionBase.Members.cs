// Members of ExportTasks.ServerConnectionBase that the engine reads through base and none declares (missing from
// the first commit): the task's settings, the owner window, the activity folder and the activity logs.
namespace ExportTasks
{
    public abstract partial class ServerConnectionBase
    {
        private protected Pelvera.SPListX.Exporting.Model.TaskSettings settings;

        private protected System.Windows.Forms.Form ownerForm;

        private protected string activityLogPath;

        private protected ActionLogWriter3 actionLog;

        private protected ActionLogWriter2 errorLog;

        private protected ActionLogWriter summaryLog;
    }
}

// The keys under which the runner reads a user's properties (.SystemUserMapping: account, user name/e-mail, display name, id), handed
// to the web's GetUserProperties (Added/SPWeb.Runner.cs), which fills them: missing from the first commit, where the
// keys are private constants of the runner (Added/TaskRunnerCore.Constants.cs).
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        internal const string UserPropertyAccountName = EXPORT_PROCESS_INFO_ACCOUNTNAME;
        internal const string UserPropertyUserName = EXPORT_PROCESS_INFO_USERNAME;
        internal const string UserPropertyDisplayName = EXPORT_PROCESS_INFO_DISPLAYNAME;
        internal const string UserPropertyId = EXPORT_PROCESS_INFO_ID;
    }
}

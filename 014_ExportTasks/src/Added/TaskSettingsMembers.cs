// Members that 014's files call on 013's task model under the names of their version (missing from the first
// commit); each hands on to what 014 already uses for the same value.
using App.Resources;
using SessionContext;

namespace ExportTasks
{
    internal static class TaskSettingsMembers
    {
        /// <summary>The running job's id, as the action logs write it: the session's job id, else the default.</summary>
        internal static string GetJobId(this Pelvera.SPListX.TaskBase task)
        {
            string jobId = SessionInfo.GetJobIDFromHashTable();
            return jobId == string.Empty ? StringTable.DefaultJobId() : jobId;
        }
    }
}

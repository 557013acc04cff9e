// The task settings' members that 039's ActivityLogExport.TaskFolderService (copy a task, the tasks that use a template)
// calls under another version's names. Its other version (039 ActivityLogReports/TaskOperations.vb) names them: Load,
// SetSourceTaskName, GetSourceConnection, GetDestinationConnection.
using System;

namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>Load: the task's saved settings, or new settings when it has none.</summary>
        public static TaskSettings __n7c6805c69d6f2747d1d935f8(string taskName, string taskType)
        {
            return Load(taskName, taskType);
        }

        /// <summary>SetSourceTaskName: the task this one was copied from.</summary>
        public void SetSourceTaskName(string sourceTaskName)
        {
            SourceTaskName = sourceTaskName;
        }

        /// <summary>GetSourceConnection: these settings are read from their XML file and open no connection (null).</summary>
        public IDisposable GetSourceConnection()
        {
            return null;
        }

        /// <summary>GetDestinationConnection: as GetSourceConnection, no connection is open (null).</summary>
        public IDisposable DestinationConnection()
        {
            return null;
        }
    }
}

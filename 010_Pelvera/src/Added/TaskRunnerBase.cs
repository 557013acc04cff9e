// Base of the importer's task runner (missing from the first commit), written from TaskRunner's constructors and its
// run loop (TaskRunner.TargetConnectAndMigration MigrationProcess calls the template steps in this order: PrepareMigrationProcess,
// BeginMigrationProcess, EndMigrationProcess; TaskRunner.ConstructorsAndPhases overrides them). It keeps the task, the user and the
// credentials the runner is built with.
using System.IO;
using System.Net;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public abstract class TaskRunnerBase
    {
        internal string _taskName;
        internal string _taskType;
        internal string _userName;
        internal int _authentication;
        internal ICredentials _credential;
        internal CookieContainer _container;
        /// <summary>The folder of this task's run: the run copies its settings there and saves its statistics there.</summary>
        internal string _taskRunUpdationPath;
        /// <summary>The source name of the runner's error-log entries.</summary>
        internal string _EventIdentifier = "TaskRunner";

        protected TaskRunnerBase(string taskName, string taskType, string userName, int authenticationType,
            ICredentials credential, CookieContainer cookieContainer)
        {
            _taskName = taskName;
            _taskType = taskType;
            _userName = userName;
            _authentication = authenticationType;
            _credential = credential;
            _container = cookieContainer;
            _taskRunUpdationPath = Path.Combine(TaskManager.TaskHistoryFolderPath, taskName ?? string.Empty);
        }

        internal abstract void Initialize();

        internal abstract bool PrepareMigrationProcess();

        internal abstract bool BeginMigrationProcess();

        internal abstract void StartImportProcess(bool isUniqueEntries);

        internal abstract void EndMigrationProcess();
    }
}

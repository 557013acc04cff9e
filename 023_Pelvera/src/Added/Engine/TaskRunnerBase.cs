// Base of the list updater engine (TaskRunnerCore, ProcessManagement/*), missing from the first commit, written from
// TaskRunnerCore.Start's constructor and the steps its partials override (.Start Initialize, PrepareUpdateProcess,
// BeginUpdateProcess; .UpdateProcess UpdateProcess; .ProcessFoldersAndItems EndUpdateProcess). It keeps the task, the destination's credentials,
// authentication and cookies the runner is built with, and the run state the partials read but none declares.
// The fields typed by the engine's object model stand in TaskRunnerBase.Model.cs.
using System.Net;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public abstract partial class TaskRunnerBase
    {
        internal string _taskName;
        internal string _taskType;
        internal ICredentials _destinationCredentials;
        /// <summary>The source's credentials: a scheduled run with a saved credential takes the destination's (.RunTask RunTask).</summary>
        internal ICredentials _sourceCredentials;
        internal SPAuthenticationMode _authentication;
        internal CookieContainer _cookieContainer;
        /// <summary>The destination's connection, made by UpdateProcess (.UpdateProcess) for the run.</summary>
        internal RequestManager _destinationRequestManager;
        /// <summary>The run's folder for the task's settings (set by CreateTaskActivityPersistance, .SystemDataAndTracking).</summary>
        internal string _taskRunUpdationPath;
        /// <summary>The user named in the error messages of the system-user checks (.ItemUsersAndContentType, .FolderUsersAndContentType).</summary>
        internal string _userName;
        /// <summary>True when a user mapping resolves the folder users (.FolderUsersAndContentType), through _userManager.</summary>
        internal bool _haveMappeduser;
        /// <summary>The server's version family (.ItemMetadataValues takes the content approval path from 2 on).</summary>
        internal int _wssServerVersion;
        /// <summary>The event and component of .ItemMetadataValues's error-log entries.</summary>
        internal string _event;
        internal string _component;
        /// <summary>The kind of item the attachments of .ItemMetadataAndAttachments are uploaded to, as its messages name it.</summary>
        internal string _actionItemType;

        protected TaskRunnerBase(string taskName, string taskType, ICredentials destinationCredential,
            SPAuthenticationMode authentication, CookieContainer cookieContainer)
        {
            _taskName = taskName;
            _taskType = taskType;
            _destinationCredentials = destinationCredential;
            _authentication = authentication;
            _cookieContainer = cookieContainer;
        }

        internal abstract void Initialize();

        internal abstract bool PrepareUpdateProcess();

        internal abstract bool BeginUpdateProcess();

        internal abstract void UpdateProcess();

        internal abstract void EndUpdateProcess();
    }
}

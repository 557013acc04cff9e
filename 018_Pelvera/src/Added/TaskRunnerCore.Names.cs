// Names that the main version's TaskRunnerCore partial files read by their simple name and that the first commit does not
// hold (they were missing from it): the result and status codes the runner records an action with, the field type names
// its rules compare with, the file system object type, the log modules and the version parser. They are nested in
// TaskRunnerCore, where all their callers stand, so that they shadow nothing outside the runner. Codes follow the runner's
// own literals: an action result below 0 is an error (TaskRunnerCore.ActivityTracking's TrackImportProcess), 1 a success (.FolderImport, .ListViews),
// and a status index is the object kind signed by the outcome (1 web, 2 list, 3 folder, 4 item: .EnumerateList, .ProcessList, .FolderImport). Texts are
// placeholders holding their own name, as in Constants.cs. Outside the runner: the content protocol the file members take
// (ApplicationProtocolLayerType), the migration state of 042's runner (.ExportWeb: TaskRunner.MigrationState) and the log level
// .ExportFolder writes with (CriticalityEnum, in the logging model namespace .ExportFolder imports).
using System;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>The column types .UserColumnRules's ValidateDataType and PrepareItemInternalRule compare a rule's type (a string)
        /// with, in switch cases too: the field type names.</summary>
        internal static class FieldType
        {
            public const string Attachments = nameof(Attachments);
            public const string Boolean = nameof(Boolean);
            public const string Calculated = nameof(Calculated);
            public const string Choice = nameof(Choice);
            public const string Currency = nameof(Currency);
            public const string Date = nameof(Date);
            public const string DateTime = nameof(DateTime);
            public const string MultiChoice = nameof(MultiChoice);
            public const string MultiLineText = nameof(MultiLineText);
            public const string MultiLookup = nameof(MultiLookup);
            public const string Note = nameof(Note);
            public const string Number = nameof(Number);
            public const string Text = nameof(Text);
            public const string URL = nameof(URL);
            public const string User = nameof(User);
            public const string UserMulti = nameof(UserMulti);
        }

        /// <summary>The type .Initialization gives the built-in check-out rules it adds to a query (MetadataSubRules takes it as text).</summary>
        internal static class BuiltInFieldType
        {
            public const string Boolean = nameof(Boolean);
        }

        /// <summary>The action results of .CreateNewItem's folder/item import (as int into _actionResult and _actionStatusIndex).</summary>
        internal enum ResultStatusIndex
        {
            ActionFailed = -1,
            ActionSucceeded = 1,
            FolderErrored = -3,
            FolderSucceeded = 3,
            ItemErrored = -4,
            ItemSucceeded = 4
        }

        /// <summary>The action results .ItemPermissions's permission pass assigns to _actionResult: an error, and the failure to apply a
        /// role assignment (-5, the code the runner's permission failures carry).</summary>
        internal static class OperationStatus
        {
            public const int Error = -1;
            public const int Fatal = -5;
        }

        /// <summary>The results .UserGroups records a group creation with. A group that was not created is reported as
        /// Overwrite, an error result.</summary>
        internal enum TaskStatus
        {
            Success = 1,
            Overwrite = -1
        }

        /// <summary>The results .AssignPermissions records a user mapping or a list's permission copy with: a failure, and a success
        /// whose large-list remark is kept.</summary>
        internal enum ClientActionResult
        {
            Unsuccessful = -1,
            SuccessLargeListError = 1
        }

        /// <summary>The results .ExportControllers's folder and item handlers record a failed folder or item creation with (ActionResult
        /// is the runner's result property, which WebDetailsCache and the list caches set).</summary>
        internal static class ActionResults
        {
            public const int ListCreationFailed = -1;
            public const int ListItemCreationFailed = -1;
        }

        /// <summary>The status index .ExportControllers's folder handler records a failed folder with (a folder error).</summary>
        internal static class ActionStatusIndex
        {
            public const int Error = -3;
        }

        /// <summary>The file system object type .CreateNewItem sets on the item it creates (0 a file, 1 a folder, as SharePoint's FSObjType).</summary>
        internal enum SPFileSystemObjectType
        {
            File = 0,
            Folder = 1
        }

        /// <summary>The list templates .CreateNewItem treats apart (the list's template number: ListType, SharePoint's list template ids).</summary>
        internal static class SPListType
        {
            public const int GenericList = 100;
            public const int Links = 103;
            public const int DiscussionBoard = 108;
            public const int IssueTracking = 1100;
        }

        /// <summary>The internal names of the built-in fields .CreateNewItem sets on the item it creates.</summary>
        internal static class SPBuiltInFieldId
        {
            public const string Title = nameof(Title);
            public const string _CopySource_x0020_ = nameof(_CopySource_x0020_);
        }

        /// <summary>The user ids .ImportFile does not write as a file's author or editor (the system accounts).</summary>
        internal static class SystemUsers
        {
            public const string SYSTEM = nameof(SYSTEM);
            public const string SYSTEM_Office365 = nameof(SYSTEM_Office365);
        }

        /// <summary>The log modules .WriteListItem writes its trace, error and exception lines under.</summary>
        internal static class Reporter
        {
            public const string DebugLogModule = nameof(DebugLogModule);
            public const string ErrorLogModule = nameof(ErrorLogModule);
            public const string ExceptionLogModule = nameof(ExceptionLogModule);
        }

        /// <summary>The log module .PrepareExport writes its errors under.</summary>
        internal static class LogType
        {
            public const string ERROR = nameof(ERROR);
        }

        /// <summary>The messages .BeginExportProcess logs and the flag text it records for a missing metadata or batch file.</summary>
        internal static class ResourcestringManager
        {
            public const string VA704 = nameof(VA704);
            public const string VA768 = nameof(VA768);
            public const string VF73 = nameof(VF73);
        }

        /// <summary>Reads the version labels of .BusinessDataValues's version range (FileOptions.VersionStartRange/EndRange, "1", "2.5", ...)
        /// as versions, so that they compare by number; a label that is no version reads as 0.0.0.0.</summary>
        internal static class VersionHelper
        {
            public static Version GetVersion(string label)
            {
                Version version;
                string text = (label ?? string.Empty).Trim();
                if (text.IndexOf('.') < 0)
                {
                    text += ".0";
                }
                if (!Version.TryParse(text, out version))
                {
                    return new Version(0, 0, 0, 0);
                }
                // Missing parts count as 0, so that 1.0 and 1.0.0.0 are the same version.
                return new Version(version.Major, version.Minor, Math.Max(version.Build, 0), Math.Max(version.Revision, 0));
            }
        }
    }
}

namespace Pelvera.XPlica.Exporting
{
    /// <summary>The protocol a file's content is read or written through (.WriteFile ReadFile, .WorkflowFileRewrite OpenWriteStream, .ImportFolderItem
    /// GetContentStream): HTTP (Http, the same), HTTP 1.1 and WebDAV.</summary>
    public enum ApplicationProtocolLayerType
    {
        HTTP = 0,
        Http = HTTP,
        Http11 = 1,
        SPDAV = 2
    }
}

namespace Pelvera.XPlica
{
    using System.Net;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.XPlica.Exporting.ProcessManagement;

    /// <summary>
    /// The runner that part 042 starts a task with (Pelvera.XPlica.TaskRunner); of it the first commit holds only the name,
    /// and TaskRunnerCore.ExportWeb reads its nested MigrationState to record a feature's or web part page's migration. It is the
    /// engine TaskRunnerCore under 042's name: its constructor takes the task and the sites' credentials and modes, and
    /// RunTask(Boolean) runs the task by its name between the TaskStarted and TaskCompleted events, reporting each status
    /// update as ProgressChanged.
    /// </summary>
    public partial class TaskRunner : TaskRunnerCore
    {
        public TaskRunner(string taskName, string taskType, ICredentials sourceCredentials, ICredentials destinationCredentials,
            SPAuthenticationMode sourceAuthenticationMode, SPAuthenticationMode destinationAuthenticationMode)
            : base("", "", false, false, false, sourceCredentials, destinationCredentials, sourceAuthenticationMode,
                  destinationAuthenticationMode, null, null)
        {
            _taskName = taskName;
            _taskType = taskType;
            ReadReimportFromSavedTask();
            TaskRunnerEventSource.StatusUpdated += (sender, e) => TaskRunnerEventSource.OnTaskRunnerProgressChange(GetProgress(e.Status));
        }

        public RunTaskResult RunTask(bool isScheduledRun)
        {
            TaskRunnerEventSource.OnTaskStarted(DomainUserName(sourceCredentials), DomainUserName(destinationCredentials),
                XplicaConstantStrings.ConstStringProcessInTransition);
            RunTaskResult result = RunTask(_taskName, isScheduledRun);
            TaskRunnerEventSource.OnTaskCompleted(IsTaskCancelled);
            return result;
        }

        public enum MigrationState
        {
            Failure = -1,
            Success = 1,
            Completed = 1
        }
    }
}

namespace Pelvera.Windows.Application.Logging.Model
{
    /// <summary>The level .ExportFolder writes its page and link migration log lines at.</summary>
    public enum CriticalityEnum
    {
        Error,
        Warning
    }

    /// <summary>The form of the error log .ExportFolder writes with (a message, its level, its values): handed to the foundation's
    /// error log (part 017), the level in the function name's place.</summary>
    public static class CriticalityLogWriterExtensions
    {
        public static bool WriteToLog(this IErrorLogWriter writer, string message, CriticalityEnum criticality, params object[] parameters)
        {
            return writer.WriteToLog(message, criticality.ToString(), parameters);
        }
    }
}

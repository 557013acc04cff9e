/*
 * Declares the contracts and delegate types for a task tool: copying and upgrading tasks,
 * describing task properties, a setup wizard, running and cancelling tasks with status events,
 * browsing run history and activity-log pages, and mapping source users to destination users.
 * Nothing here has a body, so the order of calls and any shared state depend on the implementing
 * classes.
 */
using System.Collections.Generic;
using System.Reflection;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Media;
using System.Configuration.Install;
using System.Web;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.DocKIT
{
    public delegate void TaskRunnerScheduledUserConnectionEventHandler(object sender, TaskRunnerScheduledUserConnectionEventArgs e);
    /// <summary>
    /// The second argument is a plain bool rather than an EventArgs object, so handlers get only
    /// the cancel-allowed flag.
    /// </summary>
    public delegate void TaskRunnerCancelEventHandler(object sender, bool canAllowCancel);
    /// <summary>
    /// The bool says whether progress should be shown as a marquee.
    /// </summary>
    public delegate void TaskRunnerMarqueeEventHandler(object sender, bool marquee);
    public delegate void TaskRunnerStatusUpdateEventHandler(object sender, TaskRunnerStatusUpdateEventArgs e);



    public interface ITaskManager
    {
        bool CopyTask(string sourceTaskName, string destinationTaskName, string userName, string password);
    }
    public interface ITaskUpgrader
    {
        bool UpgradeTask(string sourceTaskName, string destinationTaskName, string sourcetaskPath);
        bool UpgradeTaskNamingRule(string configfolderpath);

    }

    public interface ITaskProperties
    {
        string TaskName
        {
            get;
            set;
        }
        string TaskType
        {
            get;
            set;
        }
        string TaskSettingsPath
        {
            get;
            set;
        }
        List<PropertyInfo> TaskPropertyList
        {
            get;
        }
        void LoadProperties();
    }
    public interface IWizard
    {
        string TaskName
        {
            get;
            set;
        }
        string ApplicationPath
        {
            get;
            set;
        }
        string TaskType
        {
            get;
            set;
        }
        bool ISNewTask
        {
            get;
            set;
        }
        DialogResult ShowWizard();
    }
    public interface ITaskRunner
    {
        /// <summary>
        /// Subscribers attach to this object to receive status updates from a run.
        /// </summary>
        TaskRunnerStatusUpdateEventSource TaskRunnerEventSource { get; }
        bool IsTaskSoftCancelSignaled { get; }
        bool CreateTaskActivityPersistance(string activityLogPath);
        bool CloseTaskActivityPersistance();
        /// <summary>
        /// The isScheduledRun flag is passed along with the task name, so one method serves both
        /// scheduled and non-scheduled runs.
        /// </summary>
        RunTaskResult RunTask(string taskName, bool isScheduledRun);
        bool CancelTask();
        /// <summary>
        /// Validation reuses RunTaskResult, so callers can read its outcome the same way they read
        /// a run's result.
        /// </summary>
        RunTaskResult ValidateTaskSettings(TaskBase taskBase);
    }
    public delegate void NavigatingDelegate(object Sender, NavigatingEventArgs e );
    public delegate void NavigatedDelegate(object Sender, NavigatedEventArgs e);
    /// <summary>
    /// Because it extends ITask, each implementer must also provide ITask's members as well as
    /// these history fields.
    /// </summary>
    public interface ITaskHistory : ITask
    {
        string StartTime { get; }
        string EndTime { get; }
        string ElapsedTime { get; }
        string Remarks { get; }
        string DomainUserName { get; }
        string ActivityLogPath { get; }
        bool Unread { get; set; }
        bool Unlock { get; set; }
    }
    public interface ITaskHistoryManager
    {
        void LoadActivityLogViewerDialog(ITaskActivityController controller, ITaskActivityViewer viewer);
    }
    public interface ITaskActivityViewer
    {
        string TaskName { get; set; }
        string TaskType { get; set; }
        string ActivityLogPath { get; set; }
        List<IActivityPageView> TaskActivityPages { get; set; }
        /// <summary>
        /// These three methods take a page view name, the same kind of string that
        /// IActivityPageView.PageViewName exposes.
        /// </summary>
        void Initialize(string pageViewName);
        void Load(string pageViewName);
        bool CancelLoad(string pageViewName);
    }
}

namespace Pelvera.DocKIT.Controls
{
    public delegate void StatusChangedDelegate(Page Sender);

    public delegate void ExpandingEventHandler(object sender, ExpandingEventArgs e);
    public delegate void ExpandedEventHandler(object sender, ExpandedEventArgs e);
    public delegate void CollapsingEventHandler(object sender, CollapsingEventArgs e);
    public delegate void CollapsedEventHandler(object sender, CollapsedEventArgs e);

    public interface IActivityPageView
    {
        string Description { get; set; }
        bool IsLoaded { get; set; }
        string PageViewName { get; }
        object View { get; }
        object ContentView { get; }
    }

    /// <summary>
    /// This interface inherits IActivityPageView both directly and through
    /// IAdvancedActivityPageView; C# merges these into one set of members.
    /// </summary>
    public interface IFilterableActivityPageView : Pelvera.DocKIT.Controls.IAdvancedActivityPageView, Pelvera.DocKIT.Controls.IActivityPageView
    {
        /// <summary>
        /// All five controls are typed as object, so callers must cast them to a concrete control
        /// type before use.
        /// </summary>
        object FilterControl { get; }
        object ErrorControl { get; }
        object WarningControl { get; }
        object IgnoredControl { get; }
        object SuccessControl { get; }
    }
    public interface IAdvancedActivityPageView : Pelvera.DocKIT.Controls.IActivityPageView
    {
        string BannerText { get; set; }
        string FooterText { get; set; }
    }
}

namespace Pelvera.DocKIT
{
    public interface ITaskSummaryViewer
    {
        /// <summary>
        /// Unlike ITaskActivityViewer, cancelling a load here is a settable property rather than a
        /// method.
        /// </summary>
        bool CancelLoad { get; set; }
        string TaskAccountName { get; set; }
        void Load();
    }

    public interface IUsersMappingController
    {
        void ModifyDomainGridView(string sourceUser, string destinationUser);
        void ModifyUserGridView(string sourceUser, string destinationUser);
        /// <summary>
        /// A Dictionary holds each key once, so a key can map to only one value.
        /// </summary>
        Dictionary<string, string> GetMappedUsersList();
        /// <summary>
        /// Both tables have setters, so callers can replace the whole table rather than only edit
        /// its rows.
        /// </summary>
        DataTable UserMappingTable { get; set; }
        DataTable DomainMappingTable { get; set; }

    }
}

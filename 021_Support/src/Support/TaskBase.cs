/*
 * Implements the single-task page view and page serializer members for TaskBase as pass-through
 * properties over its m-prefixed fields. Initialize, Load and Serialize are empty virtual hooks
 * for derived tasks to override. Apart from storing values, only CancelLoad and OpenActivityLog
 * act: one raises a cancel flag and the other opens the log path through the shell.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Support
{
    using Pelvera.Windows.Application.UI;
    using Pelvera.Windows.Application.Data;
    using Pelvera.Windows.Application.Text;
    using Pelvera.Windows.Application.Logging;

    public partial class TaskBase : ISingleTaskPageView, IPageSerializer
    {
        #region ISingleTaskPageView Members

        public string TaskName
        {
            get { return mTaskName; }
            set { mTaskName = value; }
        }

        public string TaskType
        {
            get { return mTaskType; }
            set { mTaskType = value; }
        }

        public string ActivityLogPath
        {
            get { return mActivityLogPath; }
            set { mActivityLogPath = value; }
        }

        public List<IPageView> TaskActivityPages
        {
            get { return mTaskActivityPageList; }
            set { mTaskActivityPageList = value; }
        }

        public virtual void Initialize(string pageViewName)
        { }

        public virtual void Load(string pageViewName)
        { }

        /// <summary>
        /// Sets mIsLoadCancel and returns false for any view name. An override that still wants the
        /// flag set must call this base.
        /// </summary>
        public virtual bool CancelLoad(string pageViewName)
        {
            mIsLoadCancel = true;
            return false;
        }

        /// <summary>
        /// Process.Start hands ActivityLogPath to the shell. Any exception is shown to the user in
        /// a warning box with the quoted path rather than rethrown.
        /// </summary>
        public void OpenActivityLog()
        {
            try
            {
                System.Diagnostics.Process.Start(ActivityLogPath);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Unable to open the log folder " + ActivityLogPath.Quotes() + "\n\n" + ex.Message, "Open Log Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        public bool IsLoading
        {
            get { return mIsLoading; }
            set { mIsLoading = value; }
        }

        public bool IsInteractive
        {
            get { return mIsInteractive; }
            set { mIsInteractive = value; }
        }

        public void SetStatusUpdater(ProcessStatusUpdater psu)
        {
            mPsu = psu;
        }

        public virtual void Serialize(string pageViewName, string fileName)
        { }

        #endregion

    }
}

// The task-name checks and the profile history of 027's other-version schedule page (App/Scheduling/ScheduleTaskPage),
// which no file holds: the task manager's own checks and folders (016's Pelvera.DMS.TaskManager), as the page's built twin
// (Wizard/Pages/TaskSettingsPage) calls them. The page also creates an AppPaths object it never uses, so the class is not static.
using System.IO;

namespace Contracts
{
    public partial class AppPaths
    {
        /// <summary>The file that records which tasks each stored profile was scheduled with.</summary>
        public static string ProfileHistoryPath
        {
            get { return Path.Combine(Pelvera.DMS.TaskManager.ConfigFolderPath, "ProfileHistory.xml"); }
        }

        public static bool IsValidName(string taskName)
        {
            return Pelvera.DMS.TaskManager.IsValidFileName(taskName);
        }

        public static bool IsTaskExists(string taskName)
        {
            return Pelvera.DMS.TaskManager.IsTaskExists(taskName);
        }

        /// <summary>Makes sure the tasks folder a new task is saved in exists (run now or later alike).</summary>
        public static void CreateNewTask(bool runNow)
        {
            Directory.CreateDirectory(Pelvera.DMS.TaskManager.TasksFolderPath);
        }

        /// <summary>The profile a task runs with when none is chosen: the signed-in Windows account.</summary>
        public static string GetSelectedProfileName()
        {
            return System.Environment.UserDomainName + "\\" + System.Environment.UserName;
        }
    }
}

namespace Contracts
{
    /// <summary>What 027's credentials page (App/Scheduling/CredentialsView) asks of AppPaths.</summary>
    public partial class AppPaths
    {
        /// <summary>Splits an account (DOMAIN\user or user@domain) into its user and domain names (016's task manager).</summary>
        public static bool ParseProfile(string account, ref string userName, ref string domainName)
        {
            return Pelvera.DMS.TaskManager.GetUserAndDomainName(account, ref userName, ref domainName);
        }

        /// <summary>The name the web application check service is reached under (a hidden string: its own name).</summary>
        public static string SupportingAppString
        {
            get { return nameof(SupportingAppString); }
        }
    }
}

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
    /// <summary>What 027's credentials and check pages (App/Scheduling/CredentialsView, CredentialsWizardView, ActivityView, MetadataFilePage, MetadataFillInPage) ask of AppPaths.</summary>
    public partial class AppPaths
    {
        /// <summary>Splits an account (DOMAIN\user or user@domain) into its user and domain names (016's task manager).</summary>
        public static bool ParseProfile(string account, ref string userName, ref string domainName)
        {
            return Pelvera.DMS.TaskManager.GetUserAndDomainName(account, ref userName, ref domainName);
        }

        /// <summary>The folder of the tasks' activity logs (027's ActivityView): the task manager's history folder.</summary>
        public static string GetLogFolderPath()
        {
            return Pelvera.DMS.TaskManager.TaskHistoryFolderPath;
        }

        /// <summary>The folder MetadataFilePage writes its sample metadata files to (the task manager's temporary folder).</summary>
        public static string TemporaryFolderPath()
        {
            return Pelvera.DMS.TaskManager.TempFolderPath;
        }

        /// <summary>The same folders under MetadataFillInPage's names.</summary>
        public static string TempDirectoryLocation
        {
            get { return TemporaryFolderPath(); }
        }

        public static string ExecutionLocation
        {
            get { return ApplicationPath(); }
        }

        /// <summary>The program's folder.</summary>
        public static string ApplicationPath()
        {
            return System.AppDomain.CurrentDomain.BaseDirectory;
        }

        /// <summary>The same split under the name the OneDrive credentials page (CredentialsWizardView) calls.</summary>
        public static bool SplitUserName(string account, ref string userName, ref string domainName)
        {
            return ParseProfile(account, ref userName, ref domainName);
        }

        /// <summary>The address part of the site health service's named pipe (a hidden string: its own name).</summary>
        public static string GetNamedPipeAddress()
        {
            return nameof(GetNamedPipeAddress);
        }

        /// <summary>The name the web application check service is reached under (a hidden string: its own name).</summary>
        public static string SupportingAppString
        {
            get { return nameof(SupportingAppString); }
        }
    }
}

using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Pelvera.DMS
{
	/// <summary>
	/// Folders and files where the task wizards and engines keep their tasks, histories, templates and
	/// settings, and the scheduler that runs saved tasks. The data root is the common application data
	/// folder (Pelvera\DocKIT), or the folder named by the PELVERA_DATA_ROOT environment variable. Not a static class:
	/// 027's task settings page creates one (TaskSettingsPage.ValidateAndLoad.vb).
	/// </summary>
	public partial class TaskManager
	{
		public const string DEFAULT_TEMPLATE = "Default";

		public const string COLUMN_MAPPING_TEMPLATE_FOLDER_NAME = "\\ColumnMappingTemplates";

		/// <summary>
		/// ProgID of the scheduler COM object that runs saved tasks.
		/// </summary>
		public const string JobSchedulerProgID = "VSSSCHEDULEMGR.JobScheduler";

		/// <summary>
		/// Handle under which this product's tasks are kept by the scheduler.
		/// </summary>
		public const string JobSchedulerHandle = "DocKIT";

		/// <summary>
		/// Set by the task wizard when the task is to run as soon as it is saved.
		/// </summary>
		public static bool RunTaskNow { get; set; }

		public static string DefaultTemplateName => DEFAULT_TEMPLATE;

		public static string CommonAppDataPath
		{
			get
			{
				string root = Environment.GetEnvironmentVariable("PELVERA_DATA_ROOT");
				if (string.IsNullOrEmpty(root))
				{
					root = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera"), "DocKIT");
				}
				return root;
			}
		}

		public static string CommonUserDataPath => Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Pelvera"), "DocKIT");

		public static string ConfigFolderPath => Path.Combine(CommonAppDataPath, "Config");

		public static string TasksFolderPath => Path.Combine(CommonAppDataPath, "Tasks");

		public static string TaskHistoryFolderPath => Path.Combine(CommonAppDataPath, "TaskHistory");

		public static string TaskAuditsPath => Path.Combine(CommonAppDataPath, "TaskAudits");

		public static string BackupFolderPath => Path.Combine(CommonAppDataPath, "Backup");

		public static string TempFolderPath => Path.Combine(Path.GetTempPath(), "DocKIT");

		public static string ColumnMappingFolderPath => ConfigFolderPath + COLUMN_MAPPING_TEMPLATE_FOLDER_NAME;

		public static string CategoryFilePath => Path.Combine(ConfigFolderPath, "Categories.XML");

		/// <summary>
		/// True when the name can be used as a task or template folder name.
		/// </summary>
		public static bool IsValidFileName(string name)
		{
			return !string.IsNullOrWhiteSpace(name) && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 && name.IndexOfAny(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }) < 0;
		}

		/// <summary>
		/// Splits an account (DOMAIN\user) into its user and domain names, as 022's credential control asks the task
		/// manager for them: the profile store's split (ProfileManagerBase.SplitUserAndDomain).
		/// </summary>
		public static bool GetUserAndDomainName(string account, ref string userName, ref string domainName)
		{
			return ProfileManagerBase.SplitUserAndDomain(account, ref userName, ref domainName);
		}

		/// <summary>
		/// True when a task of this name is saved in the tasks folder.
		/// </summary>
		public static bool IsTaskExists(string taskName)
		{
			return IsValidFileName(taskName) && Directory.Exists(Path.Combine(TasksFolderPath, taskName));
		}

		/// <summary>
		/// Gets the network share that a mapped drive (such as "Z:") stands for; false when the drive is
		/// not a mapped network drive.
		/// </summary>
		public static bool GetUncRemotePath(string drive, out string uncPath)
		{
			uncPath = string.Empty;
			try
			{
				StringBuilder remote = new StringBuilder(1024);
				int length = remote.Capacity;
				if (WNetGetConnection(drive.TrimEnd('\\'), remote, ref length) == 0)
				{
					uncPath = remote.ToString();
					return true;
				}
			}
			catch (DllNotFoundException)
			{
			}
			catch (EntryPointNotFoundException)
			{
			}
			return false;
		}

		[DllImport("mpr.dll", CharSet = CharSet.Unicode)]
		private static extern int WNetGetConnection(string localName, StringBuilder remoteName, ref int length);
	}
}

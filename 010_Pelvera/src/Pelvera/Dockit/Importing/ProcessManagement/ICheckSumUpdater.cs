namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public interface ICheckSumUpdater
	{
		void UpdateTaskActivity(TaskActivityType activityName, string activityValue);

		void UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue);
	}
}

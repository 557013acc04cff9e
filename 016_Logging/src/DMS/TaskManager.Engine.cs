namespace Pelvera.DMS
{
	// What 023's list updater engine (TaskRunnerCore.RunTask, GetListCache) reads from a task manager it creates: how many
	// taxonomy terms one request fetches, and whether security and distribution groups are named by their distinguished
	// name on SharePoint 2010. The values are the ones the engine itself falls back to when it can't read them.
	public partial class TaskManager
	{
		public int MaxTaxonomyRetrieveCount { get; set; } = 100;

		public bool UseDistinuguisedNameForSecurityDistributionGroupInSP2010 { get; set; } = true;
	}
}

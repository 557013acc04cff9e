namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public enum UIUpdateState
	{
		Calculation,
		Migration,
		Updating
	}
}

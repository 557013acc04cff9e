namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public enum MoveProcessResult
	{
		NotSpecified = -1,
		Incomplete,
		Complete,
		Terminated
	}
}

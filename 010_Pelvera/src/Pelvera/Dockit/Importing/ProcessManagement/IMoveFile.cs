namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public interface IMoveFile
	{
		string MoveActivityLogFile { get; }

		MoveProcessResult MoveProcess(string activityLogPath);
	}
}

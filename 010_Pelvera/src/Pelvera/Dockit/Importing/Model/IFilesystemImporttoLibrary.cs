namespace Pelvera.Dockit.Importing.Model
{
	public interface IFilesystemImporttoLibrary
	{
		TaskSettings Tasksettings { get; set; }
	}
}

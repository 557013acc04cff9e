namespace Pelvera.Dockit.Importing.Model
{
	public enum FailSafeActionType
	{
		DoNotImportFile,
		UseDefault
	}
}

namespace Pelvera.Dockit.Importing.Model
{
	public enum OldFailSafeActionType
	{
		DoNotImportFile,
		UseDefault
	}
}

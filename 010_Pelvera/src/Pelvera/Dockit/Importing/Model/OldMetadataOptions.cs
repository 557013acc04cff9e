namespace Pelvera.Dockit.Importing.Model
{
	public enum OldMetadataOptions
	{
		DoNotImport,
		ImportAll,
		ImportSelected,
		IgnoreSelected
	}
}

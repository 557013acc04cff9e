namespace Pelvera.Dockit.Importing.Model
{
	public enum MetadataOptions
	{
		DoNotImport,
		ImportAll,
		ImportSelected,
		IgnoreSelected,
		DoNotSetMetadataValues
	}
}

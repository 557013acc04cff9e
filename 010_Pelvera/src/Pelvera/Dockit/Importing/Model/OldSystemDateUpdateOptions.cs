namespace Pelvera.Dockit.Importing.Model
{
	public enum OldSystemDateUpdateOptions
	{
		None,
		FileSystem,
		MetadataFileColumn,
		CustomProperty,
		UseAsDestination
	}
}

namespace Pelvera.Dockit.Importing.Model
{
	public enum OldSystemUserUpdateOptions
	{
		None,
		Specific,
		MetadataFileColumn,
		CustomProperty,
		UseAsDestination,
		SummaryProperty
	}
}

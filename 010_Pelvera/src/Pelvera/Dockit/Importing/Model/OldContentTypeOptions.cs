namespace Pelvera.Dockit.Importing.Model
{
	public enum OldContentTypeOptions
	{
		UseDefault,
		Specified,
		FromMetadata,
		FromCustomProperty
	}
}

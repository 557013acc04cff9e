namespace Pelvera.Dockit.Importing.Model
{
	public enum ColumnMappingOptions
	{
		UseDefault,
		UseMappingTemplate,
		ImportWithoutMapping
	}
}

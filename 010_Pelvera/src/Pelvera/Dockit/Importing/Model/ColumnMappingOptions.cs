namespace Pelvera.Dockit.Importing.Model
{
	public enum ColumnMappingOptions
	{
		UseDefault,
		UseMappingTemplate,
		ImportWithoutMapping,
		// 027's wizard mapping page (App/Filters/ColumnMappingPage): the default template, or another named one.
		ColumnMapping = UseDefault,
		AlternateProperty = UseMappingTemplate
	}
}

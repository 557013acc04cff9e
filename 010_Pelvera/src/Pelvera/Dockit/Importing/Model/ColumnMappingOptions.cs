namespace Pelvera.Dockit.Importing.Model
{
	public enum ColumnMappingOptions
	{
		UseDefault,
		UseMappingTemplate,
		ImportWithoutMapping,
		// 027's wizard mapping page (App/Filters/ColumnMappingPage): the default template, or another named one.
		ColumnMapping = UseDefault,
		AlternateProperty = UseMappingTemplate,
		// 027's metadata column-mapping page (Wizard/Pages/ColumnMappingPage): the task's own mapped columns, by name.
		DefaultColumnName = UseDefault,
		// 027's App/Scheduling/ColumnMappingView: the rows of the task's named template, read with the metadata file.
		ColumnsViaFileLocation = UseMappingTemplate,
		// 027's page-set mapping page (App/Credentials/ImportMappingPage): the default mapping by name, a named one by position.
		ByName = UseDefault,
		ByPosition = UseMappingTemplate
	}
}

namespace Pelvera.Dockit.Importing.Model
{
	public enum MetadataOptions
	{
		DoNotImport,
		ImportAll,
		ImportSelected,
		IgnoreSelected,
		DoNotSetMetadataValues,
		// 027's wizard mapping page (App/Filters/ColumnMappingPage): import the metadata or not.
		Yes = ImportAll,
		No = DoNotImport,
		// 027's metadata column-mapping page (Wizard/Pages/ColumnMappingPage): the selected columns of the metadata file.
		MetadataFile = ImportSelected
	}
}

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
		MetadataFile = ImportSelected,
		// 027's page-set mapping page (App/Credentials/ImportMappingPage): its standard and advanced metadata modes,
		// kept on the wizard context (values of their own; no setting of this model takes them).
		Static = 5,
		Dynamic = 6
	}
}

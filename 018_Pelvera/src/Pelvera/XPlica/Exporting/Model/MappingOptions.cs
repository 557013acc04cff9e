namespace Pelvera.XPlica.Exporting.Model
{
    public enum MappingOptions
    {
        UseDefault,
        UseTemplate,
        // The names that 039's task wizard pages use.
        ColumnMapping = UseTemplate,
        SharePointUsers = UseTemplate,
        // The names that 039's publish wizard pages (ExportWizard MappingTemplatesPage, UI.Export.IncludeMetaData) use.
        BasedOnColumn = UseTemplate
    }
}

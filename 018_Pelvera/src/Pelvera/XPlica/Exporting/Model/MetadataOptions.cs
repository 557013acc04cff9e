namespace Pelvera.XPlica.Exporting.Model
{
    public enum MetadataOptions
    {
        DoNotImport,
        ImportAll,
        ImportSelected,
        IgnoreSelected,
        // The names that 039's task wizard pages use.
        AllFields = ImportAll
    }
}

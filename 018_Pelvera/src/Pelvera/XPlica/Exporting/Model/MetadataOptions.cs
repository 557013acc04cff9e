namespace Pelvera.XPlica.Exporting.Model
{
    public enum MetadataOptions
    {
        DoNotImport,
        ImportAll,
        ImportSelected,
        IgnoreSelected
    }
}

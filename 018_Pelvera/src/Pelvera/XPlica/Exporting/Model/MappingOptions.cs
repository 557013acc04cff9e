namespace Pelvera.XPlica.Exporting.Model
{
    public enum MappingOptions
    {
        UseDefault,
        UseTemplate
    }
}

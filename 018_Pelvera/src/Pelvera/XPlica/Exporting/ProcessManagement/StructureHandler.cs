namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum StructureHandler
    {
        Skip,
        Merge,
        Replace
    }
}

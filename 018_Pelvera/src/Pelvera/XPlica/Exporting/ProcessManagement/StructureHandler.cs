namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum StructureHandler
    {
        Skip,
        Merge,
        Replace,
        // The structure the site template gives (039's SiteTraversalForm starts with it).
        Template
    }
}

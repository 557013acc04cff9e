namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum StructureHandler
    {
        Skip,
        Merge,
        Replace,
        // The structure the site template gives (039's SiteTraversalForm starts with it).
        Template,
        // 039's site options dialog (SiteFilterOptionDialog) starts with the structure that exists at the destination.
        Existing = Merge,
        // 039's site structure options dialog (SiteTraversalOptionDialog) names the replacing structure so.
        Overwrite = Replace
    }
}

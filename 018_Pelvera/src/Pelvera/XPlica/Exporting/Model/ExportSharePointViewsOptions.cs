namespace Pelvera.XPlica.Exporting.Model
{
    public enum ExportSharePointViewsOptions
    {
        DoNotExport,
        ExportAll,
        ExportSelected,
        DoNotExportExcluded
    }
}

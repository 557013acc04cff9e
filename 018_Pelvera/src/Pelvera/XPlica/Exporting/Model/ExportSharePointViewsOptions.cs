namespace Pelvera.XPlica.Exporting.Model
{
    public enum ExportSharePointViewsOptions
    {
        DoNotExport,
        ExportAll,
        ExportSelected,
        DoNotExportExcluded,
        // The names that 039's task wizard pages use.
        _False = DoNotExport,
        NO = DoNotExport,
        NoViews = DoNotExport,
        ExportAllSharePointViews = ExportAll,
        AllViews = ExportAll,
        ExportSelectedSharePointViews = ExportSelected,
        SelectedViews = ExportSelected,
        SELECTED = ExportSelected,
        ExcludeSharePointViews = DoNotExportExcluded
    }
}

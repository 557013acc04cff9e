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
        ExcludeSharePointViews = DoNotExportExcluded,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        None = DoNotExport,
        SelectedViewAndContentType = ExportSelected,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        AllSharePointViews = ExportAll,
        SelectedSharePointViews = ExportSelected
    }
}

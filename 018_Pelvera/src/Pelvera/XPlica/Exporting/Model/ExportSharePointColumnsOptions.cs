namespace Pelvera.XPlica.Exporting.Model
{
    public enum ExportSharePointColumnsOptions
    {
        DoNotExport,
        ExportAllUserDefined,
        ExportSelected,
        DoNotExportExcludedColumns,
        // The names that 039's task wizard pages use.
        _False = DoNotExport,
        NO = DoNotExport,
        ExportAllSharePointColumns = ExportAllUserDefined,
        ExportAllExceptSystemColumns = ExportAllUserDefined,
        ExportSelectedSharePointColumns = ExportSelected,
        ExportSelectedColumns = ExportSelected,
        SELECTED = ExportSelected,
        ExcludeSharePointColumns = DoNotExportExcludedColumns,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        None = DoNotExport,
        AllColumnsAndContentType = ExportAllUserDefined,
        ChoosenColumnsAndContentType = ExportSelected,
        // The names that 039's publish wizard pages (ExportWizard MappingTemplatesPage, UI.Export.IncludeMetaData) use.
        AssociatedWithList = DoNotExport,
        AvailableOnEveryList = ExportAllUserDefined,
        ManuallySpecify = ExportSelected,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        AllSharePointColumns = ExportAllUserDefined,
        SelectedSharePointColumns = ExportSelected
    }
}

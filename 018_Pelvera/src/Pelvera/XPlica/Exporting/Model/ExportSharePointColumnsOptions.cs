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
        ExcludeSharePointColumns = DoNotExportExcludedColumns
    }
}

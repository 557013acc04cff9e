namespace Pelvera.XPlica.Exporting.Model
{
    public enum ExportSharePointColumnsOptions
    {
        DoNotExport,
        ExportAllUserDefined,
        ExportSelected,
        DoNotExportExcludedColumns
    }
}

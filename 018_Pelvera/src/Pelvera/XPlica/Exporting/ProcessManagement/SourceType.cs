namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum SourceType
    {
        SharePoint,
        LookupFile,
        Specifc,
        // The names that 039's activity viewers use for a column that comes from the SharePoint source.
        Field = SharePoint,
        List = SharePoint,
        SharePointSource = SharePoint,
        // The value of a column that comes from the metadata file (039 ActivityLogReport2.ExportActivityLog.vb:240).
        Property = LookupFile,
        // The column source that is not a file (039 ActivityLogReport.BuildReport.vb:207).
        Database = SharePoint
    }
}

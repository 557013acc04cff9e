namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public interface IListItemExport
    {
        string GetQueryString();

        ListItemExportHandlerType ExportHandlerType { get; }
    }
}

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum SourceType
    {
        SharePoint,
        LookupFile,
        Specifc
    }
}

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum ContentTypeSource
    {
        Specific,
        SharePoint,
        LookupFile
    }
}

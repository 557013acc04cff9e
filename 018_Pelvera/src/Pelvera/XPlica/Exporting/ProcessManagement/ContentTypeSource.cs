namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public enum ContentTypeSource
    {
        Specific,
        SharePoint,
        LookupFile,
        // 023's engine (TaskRunnerCore.ItemUsersAndContentType/.FolderUsersAndContentType): a content type that a function names.
        Function
    }
}

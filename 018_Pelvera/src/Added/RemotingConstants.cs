// RemotingConstants: the item property keys and document extensions TaskRunnerCore.Export reads (FetchMetadata picks the
// per-version value of these columns, RemoveProperties picks the Open XML package kind by extension). The class was
// missing from the first commit. The extensions and the plain item columns carry their SharePoint values; the keys whose
// value nothing in the program shows are placeholders holding their own names, as in Constants.
namespace Pelvera.SharePoint.Remoting
{
    internal static class RemotingConstants
    {
        public const string LISTITEM_MODIFIED = "Modified";
        public const string LISTITEM_CREATED = "Created";
        public const string LISTITEM_CONTENT_MODIFIED = nameof(LISTITEM_CONTENT_MODIFIED);
        public const string LISTITEM_EFFECTIVE_PERMISSION_MODE = nameof(LISTITEM_EFFECTIVE_PERMISSION_MODE);
        public const string LISTITEM_RETENTIONDATE = nameof(LISTITEM_RETENTIONDATE);
        public const string LISTITEM_TORMCANCLEWORKFLOW = nameof(LISTITEM_TORMCANCLEWORKFLOW);
        public const string LISTFILE_TORMFDATE = nameof(LISTFILE_TORMFDATE);
        public const string LISTFILE_TORMDIRNAME = nameof(LISTFILE_TORMDIRNAME);
        public const string DOCX_EXTENSION = ".docx";
        public const string PPTX_EXTENSION = ".pptx";
        public const string BR_XLSX = ".xlsx";
    }
}

// SharePoint field names, types and values the engine compares with (TaskRunnerCore.10/.11/.12): XPlicaListFieldNames
// (internal names; each name is its text), XPlicaListFieldTypes (what Field.GetSPType() returns: .11 switches on it),
// XPlicaListFieldValue (resolve results) and SharePointStaticFields (the moderation fields and the file name field that
// .10 sets; SharePoint's internal names, as 032 SPListItem reads _ModerationComments).
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class XPlicaListFieldNames
    {
        internal const string Attachments = nameof(Attachments);
        internal const string FSObjType = nameof(FSObjType);
        internal const string FileDirRef = nameof(FileDirRef);
        internal const string FileLeafRef = nameof(FileLeafRef);
        internal const string FileRef = nameof(FileRef);
        internal const string Folder = nameof(Folder);
        internal const string GUID = nameof(GUID);
        internal const string HTML_x0020_File_x0020_Type = nameof(HTML_x0020_File_x0020_Type);
        internal const string LinkFilename = nameof(LinkFilename);
        internal const string RecurrenceData = nameof(RecurrenceData);
        internal const string RowOrdinal = nameof(RowOrdinal);
        internal const string Version = nameof(Version);
    }

    public enum XPlicaListFieldTypes
    {
        AudienceTargetingField,
        BusinessDataField,
        DateFieldOnly,
        DateTimeField,
        DateTimeFieldFriendlyDisplay,
        TaxonomyFieldType,
        TaxonomyFieldTypeMulti,
        UserField,
        UserMultiField
    }

    internal static class XPlicaListFieldValue
    {
        internal const string NA = nameof(NA);
        internal const string Resolved = nameof(Resolved);
        internal const string ResolvedUsingTemplate = nameof(ResolvedUsingTemplate);
    }

    internal static class SharePointStaticFields
    {
        internal const string FieldName = XPlicaListFieldNames.FileLeafRef;
        internal const string ModerationComments = "_ModerationComments";
        internal const string ModerationStatus = "_ModerationStatus";
    }
}

// SharePoint field names, types and values the engine compares with (TaskRunnerCore.ItemMetadataAndAttachments/.ItemMetadataValues/.ItemFunctionValuesAndDates): XPlicaListFieldNames
// (internal names; each name is its text), XPlicaListFieldTypes (what Field.GetSPType() returns: .ItemMetadataValues switches on it),
// XPlicaListFieldValue (resolve results) and SharePointStaticFields (the moderation fields and the file name field that
// .ItemMetadataAndAttachments sets; SharePoint's internal names, as 032 SPListItem reads _ModerationComments).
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

    // Field.GetSPType() gives the field's TypeAsString, so these are SharePoint's type names (the date variants share
    // SharePoint's one date type name; the other two are names of their own, which only the first matches).
    public static class XPlicaListFieldTypes
    {
        public const string AudienceTargetingField = "TargetTo";
        public const string BusinessDataField = "BusinessData";
        public const string DateFieldOnly = "DateOnly";
        public const string DateTimeField = "DateTime";
        public const string DateTimeFieldFriendlyDisplay = "DateTimeFriendly";
        public const string TaxonomyFieldType = "TaxonomyFieldType";
        public const string TaxonomyFieldTypeMulti = "TaxonomyFieldTypeMulti";
        public const string UserField = "User";
        public const string UserMultiField = "UserMulti";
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

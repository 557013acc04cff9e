// StringConstantsLabelsWrapper: the labels and field names TaskRunnerCore.ItemFunctionValuesAndDates reads through its Instance (system
// fields it skips, date and user remarks). The field name members are XPlicaListFieldNames' names; the created and
// modified dates are SharePoint's Created and Modified fields, which .ItemFunctionValuesAndDates sets in the sortable form of LocalDateTime.
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal sealed class StringConstantsLabelsWrapper
    {
        internal static readonly StringConstantsLabelsWrapper Instance = new StringConstantsLabelsWrapper();

        internal string AlternateFileCreatedDateUsed => nameof(AlternateFileCreatedDateUsed);
        internal string AlternateFileModifiedDateUsed => nameof(AlternateFileModifiedDateUsed);
        internal string AtSymbol => "@";
        internal string AttachmentsText => XPlicaListFieldNames.Attachments;
        internal string ColumnDateFormatErrorText => nameof(ColumnDateFormatErrorText);
        internal string ColumnNoLongerExists => nameof(ColumnNoLongerExists);
        internal string CommentsText => nameof(CommentsText);
        internal string DateColumnVariable => nameof(DateColumnVariable);
        internal string DateTypeText => nameof(DateTypeText);
        internal string DotText => ".";
        internal string ErrWhileConvertingColumnDate => nameof(ErrWhileConvertingColumnDate);
        internal string ErrWhileConvertingDate => nameof(ErrWhileConvertingDate);
        internal string ErrWhileEvalFunction => nameof(ErrWhileEvalFunction);
        internal string FSObjTypeText => XPlicaListFieldNames.FSObjType;
        internal string FileCreatedDate => "Created";
        internal string FileDirRefText => XPlicaListFieldNames.FileDirRef;
        internal string FileFollowingDateUsedInplaceText => nameof(FileFollowingDateUsedInplaceText);
        internal string FileLastModified => "Modified";
        internal string FileLeafRefText => XPlicaListFieldNames.FileLeafRef;
        internal string FilePathText => XPlicaListFieldNames.FileRef;
        internal string GUIDText => XPlicaListFieldNames.GUID;
        internal string HyphenText => "-";
        internal string IdText => "ID";
        internal string InputDateFromMappingSettingsFile => nameof(InputDateFromMappingSettingsFile);
        internal string LocalDateTime => "yyyy-MM-ddTHH:mm:ss";
        internal string ModifiedDateNotSpecifiedInTask => nameof(ModifiedDateNotSpecifiedInTask);
        internal string NoText => nameof(NoText);
        internal string NotSpecifiedInTask => nameof(NotSpecifiedInTask);
        internal string PersonText => nameof(PersonText);
        internal string SemiColonText => ";";
        internal string SetFileCreatedDateText => nameof(SetFileCreatedDateText);
        internal string SetFileModifiedDateText => nameof(SetFileModifiedDateText);
        internal string SpaceText => " ";
        internal string SuccessText => nameof(SuccessText);
        internal string UpnSeparatorText => nameof(UpnSeparatorText);
        internal string UserText => "User";
        internal string UsingDateFormat => nameof(UsingDateFormat);
        internal string VersionText => XPlicaListFieldNames.Version;
        internal string errorText => nameof(errorText);
    }
}

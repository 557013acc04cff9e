/*
 * Enumerations of the choices for content type source, approval status, metadata selection,
 * appending fill-in values, fail-safe action, system date source and the separator for multiple
 * values.
 */
namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Each member takes an implicit value starting at 0 in declared order, so inserting or
    /// reordering members changes the number each name stands for.
    /// </summary>
    public enum OldContentTypeOptions
    {
        UseDefault,
        Specified,
        FromMetadata,
        FromCustomProperty
    }

    public enum OldContentApprovalStatusOptions
    {
        Approved,
        Denied,
        Pending,
        Draft,
        Scheduled,
        None,
        MetadataFileColumn,
        FromCustomProperty
    }

    public enum OldMetadataOptions
    {
        DoNotImport,
        ImportAll,
        ImportSelected,
        IgnoreSelected
    }

    public enum OldFillInFieldAppendType
    {
        DoNotAddNewValues,
        AlwaysAddNewValues,
        UseSharePointDefault
    }

    public enum OldFailSafeActionType
    {
        DoNotImportFile,
        UseDefault
    }

    public enum OldSystemDateUpdateOptions
    {
        None,
        FileSystem,
        MetadataFileColumn,
        CustomProperty,
        UseAsDestination
    }

    public enum MultipleValueSeperatorType
    {
        Semicolon,
        Colon,
        Comma,
        Pipe,
        Slash
    }
}

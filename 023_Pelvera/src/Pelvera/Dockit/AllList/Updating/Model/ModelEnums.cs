namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>What the list updater does with an item or folder named by a row.</summary>
    public enum ItemActionOptions
    {
        None,
        Update,
        UpdateOrCreate,
        UpdateAll,
        CreateNew,
        Add,
        Delete,
        DeleteAll,
        DeleteAttachments,
        OverwriteItem,
        OverwriteVersion,
        OverWriteVersion = OverwriteVersion
    }

    public enum FailSafeActionType
    {
        DoNotImportFile,
        UseDefault
    }

    public enum MappingOptions
    {
        Default,
        DefaultMapping = Default,
        UseTemplate,
        Automatic,
        SameColumnName,
        ExcelOverride,
        AppendToExcelValue,
        UseModel,
        UseMappingTemplate,
        UpdateWithoutMapping
    }

    public enum MetadataOptions
    {
        DoNotImport,
        ImportAll,
        ImportSelected,
        IgnoreSelected,
        SetMetadataValueAsBlank,
        DoNotSetMetadataValues
    }

    public enum SiteCredentialType
    {
        LoggedinUser,
        Self
    }
}

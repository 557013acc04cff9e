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
        OverWriteVersion = OverwriteVersion,
        // The choices of 022's update, file-version, mapping and summary pages.
        AddVersion,
        Overwrite,
        Replace,
        UpdateActionColumn,
        NotAvailable,
        InsertNewItems,
        UpdateWithTracking,
        UpdateWithoutTracking,
        OverwriteItems,
        UpdateWithOutFileVersion,
        CheckinItemOnlyAsNewVersion,
        DoNotTakeAnyAction,
        Mixed,
        NoData,
        RowData,
        UnapprovedState,
        MoveItem,
        CopyItem,
        Moved,
        Resubmit,
        // 022's mapping load page (MappingLoadOption): a standard action with every item checked in.
        CheckInAll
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
        UpdateWithoutMapping,
        // 022's lookup settings page (AllListUpdatingWizard/LookupSettingsView): its create-new-mapping entry is the
        // default mapping, a chosen template is the template the runner reads by TemplateName.
        New1 = Default,
        Existing = UseTemplate
    }

    public enum MetadataOptions
    {
        DoNotImport,
        ImportAll,
        ImportSelected,
        IgnoreSelected,
        SetMetadataValueAsBlank,
        DoNotSetMetadataValues,
        // How a metadata value meets the one already on the item (022's summary and mapping pages).
        RetainExistingItems,
        OverwriteExistingItems,
        AppendToExistingItems,
        AppendTextAtTop,
        ColumnMapping,
        // 022's lookup settings page (AllListUpdatingWizard/LookupSettingsView): its Yes (import the metadata) and No.
        First = ImportAll,
        None = DoNotImport
    }

    public enum SiteCredentialType
    {
        LoggedinUser,
        Self,
        // The credential choices of 022's task settings and summary pages.
        Default,
        Interactive,
        Provided,
        ContextName,
        // 022's site page of another version (SiteWizard/SiteConnectionView): the current user and a stored profile.
        Global = LoggedinUser,
        Profile = ContextName,
        // 022's account page of a third version (App/MetadataPages/CredentialsWizardPage): a stored named account.
        Recurring = ContextName,
        // 022's export-task destination page (ScheduleTaskUi/DestinationSitePage): the current user and a named account.
        CurrentUser = LoggedinUser,
        Specific = Self
    }
}

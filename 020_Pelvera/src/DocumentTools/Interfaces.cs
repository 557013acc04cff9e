using System.Collections.Generic;
using System.Windows.Forms;



namespace DocumentTools
{
    /// <summary>
    /// View contract for mapping source users and domains to destination ones.
    /// </summary>
    public interface IUserMappingView
    {  
        void ModifyDomainGridView(string sourceUser, string destinationUser);
        void ModifyUserGridView(string sourceUser, string destinationUser);
        /// <summary>
        /// Keys are source users, so each source can map to only one destination.
        /// </summary>
        Dictionary<string, string> GetMappedUsersList();
        System.Data.DataTable UserMappingTable { get; set; }
        System.Data.DataTable DomainMappingTable { get; set; }
    }
}
namespace Pelvera.DocKIT
{
    public enum NavigationButton
    {
        Back,
        Next,
        Finish,
        Cancel
    }
    public enum PageNavigation
    {
        PreviousPage,
        NextPage,
        FinishWizard,
        // The names 027's TaskWizardForm navigates by.
        Back = PreviousPage,
        Next = NextPage,
        Finish = FinishWizard
    }
    /// <summary>
    /// Outcome of a run or a settings check; several values describe why a run stopped early.
    /// </summary>
    public enum RunTaskResult
    {
        Incomplete,
        Completed,
        ByEvalLimit,
        ByCancellation,
        CouldntContinue,
        CompletedWithWarnings,
        Failed,
        FailedBeforeStart,
        CompletedWithErrors,
        LicenseError,
        SuccessWithMessage,
        Aborted,
        Stopped,
        Terminated,
        NotFiringInThisScenario,
        ObtainLockException,
        Complete = Completed,
        CompletedSuccessfully = Completed,
        CancelledByUser = ByCancellation,
        Success = Completed,
        Succeeded = Completed,
        CompleteByCancellation = ByCancellation,
        Canceled = ByCancellation,
        Cancelled = ByCancellation,
        CompleteByEvalLimit = ByEvalLimit,
        SucceededWithWarnings = CompletedWithWarnings,
        Warning = CompletedWithWarnings,
        // 027's App/Credentials/EndPage (an evaluation that logged errors).
        SuccessWithWarnings = CompletedWithWarnings,
        Error = Failed
    }
}
namespace Pelvera.DocKIT.Controls
{
    public enum AlternatevlaueType { SharePointDefault, Specified, FromMapping,
        // 027's MappingWizardForm names them so.
        Default = SharePointDefault, Value = Specified, System = FromMapping,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        FullName = 3, UserName = 4, EmailAddress = 5
    }
    public enum ApproverCommentOptions
    {
        None,
        MetadataFileColumn,
        UseSpecifiedValue,
        // Comments from the file's custom or summary document properties, from a function, or the specified text as it
        // stands without its tags filled in (the importer's runner, 010 TaskRunner.CreatedByAndFolderApproval, ReviewApprovalSettings).
        FromCustomProperty,
        FromSummaryProperty,
        UseFunction,
        UsePlainText,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite,
        Preserve,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        Undefine, EverytimeAddingCommnet, AddPrefix, SpecifyComment, SharePointUser, SelectedItem
    }
    public enum CheckInCommentOptions
    {
        Default,
        Specified,
        FromMetadata,
        UseFunction,
        // A comment from the file's custom or summary document properties (the importer's runner, 010 TaskRunner.CreatedByAndFolderApproval).
        FromCustomProperty,
        FromSummaryProperty,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite,
        Preserve,
        // 027's wizard mapping page (App/Filters/ColumnMappingPage) names the comment from a file property so.
        AlternateProperty = FromCustomProperty,
        // 027's mapping validator (SharePointConnection/MappingValidationDialog) offers the comment so (its mapping page
        // shows the validator for AlternateProperty).
        MappedColumn = AlternateProperty,
        // 022's twin of that validator (CredentialDialogs/ValidationDialog) names it so.
        CustomValue = MappedColumn,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        Undefine = 8, EverytimeAddingCommnet = 9, AddPrefix = 10, AddSuffix = 11, UseSourceComment = 12
    }
    
    public enum ContentApprovalStatusOptions
    {
        Approved,
        Denied,
        Pending,
        Draft,
        Scheduled,
        None,
        MetadataFileColumn,
        FromCustomProperty,
        DoNotUpdate,
        DoNothing,
        // A status from the file's summary document properties, from a function, or the specified text (the importer's
        // runner, 010 TaskRunner.CreatedByAndFolderApproval, ReviewApprovalSettings).
        FromSummaryProperty,
        UseFunction,
        UseSpecifiedValue,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite,
        Preserve,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        Undefine, NoStatus, SelectedItem, LookupSetting, ValueInFuture, From_Prefix, From_Suffix
    }
    /// <summary>
    /// Options for choosing a content type for each item.
    /// </summary>
    public enum ContentTypeOptions { UseDefault, Specified, FromCustomProperty, FromMetadata, Usefunction,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite, Preserve,
        // 027's wizard mapping page (App/Filters/ColumnMappingPage) names the content type from a file property so.
        AlternateProperty = FromCustomProperty,
        // 027's mapping validator (SharePointConnection/MappingValidationDialog) offers the content type so (its mapping
        // page shows the validator for AlternateProperty).
        MappedColumn = AlternateProperty,
        // 022's twin of that validator (CredentialDialogs/ValidationDialog) names it so.
        CustomValue = MappedColumn,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        IgnoreProperty = 7, DoNotUpdate = 8, None = 9, SelectedItem = 10, LookupSetting = 11, ValueInFuture = 12, SharePointUser = 13, InheritFolderParent = 14, ReadFromFile = 15, Caption = 16, Prefix = 17, Suffix = 18, RemovePrefix = 19, RemoveSuffix = 20
    }
    public enum NameOptions
    {
        UseDefault,
        Specified,
        FromMetadata,
        Usefunction,
        // A name from the file's (folder's) custom or summary document properties (the importer's runner, 010 TaskRunner.MetadataRuleRows, FileImportConditions).
        FromCustomProperty,
        FromSummaryProperty,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite,
        Preserve,
        // 027's wizard mapping page (App/Filters/ColumnMappingPage) names the name from metadata so.
        Metadata = FromMetadata,
        // 027's metadata column-mapping page (Wizard/Pages/ColumnMappingPage, its MetadataNameOptions) names the name's
        // source by the group of its first row: nothing chosen, the metadata file, the file's properties, a function,
        // a custom property; its GetDefaultValues reads a saved option back to the same group.
        FX = UseDefault, Blank = UseDefault, Previous = Specified,
        DigitalbriefcaseCustoms = FromMetadata, UseColumnName = FromMetadata, FileNameWithExtension = FromMetadata,
        FileProperties = FromSummaryProperty, FileNameWithoutExtension = FromSummaryProperty,
        BatchScanCustoms = Usefunction, ExtractNameFromContent = Usefunction,
        CustomMetadata = FromCustomProperty, UseCustomProperty = FromCustomProperty,
        // 027's mapping validator (SharePointConnection/MappingValidationDialog) offers the name so (its mapping page
        // shows the validator for Metadata).
        MappedColumn = FromMetadata,
        // 022's twin of that validator (CredentialDialogs/ValidationDialog) names it so.
        CurrentCellValue = MappedColumn,
        // 027's App/Scheduling/ColumnMappingView (its MetadataNameOptions) names the name's source by the same groups.
        None = UseDefault, MetadataFile = FromMetadata, CustomProperties = FromCustomProperty, CustomFunction = Usefunction,
        // 022's App/FieldMapping/ColumnMappingView names them so: no source, a typed name, a function.
        DefaultBlank = UseDefault, Custom = Specified, Function = Usefunction,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        ItemName = 8, ReplaceItemName = 9, Prefix = 10, Suffix = 11, RemovePrefix = 12, VariableCaption = 13, FieldInternalName = 14
    }

    /// <summary>
    /// Explicit numbers are not in declaration order; stored or compared values depend on these
    /// numbers, so keep them fixed when adding members.
    /// </summary>
    public enum SystemDateUpdateOptions
    {
        None = 0,
        SharePointColumn = 5,
        MetadataFileColumn = 2,
        UseAsDestination = 4,
        UseSpecifiedValue = 6,
        FileSystem = 1,
        CustomProperty = 3,
        UseValueInLastVersion = 7,
        // A date given by a formula (the importer's runner, 010 TaskRunner.FolderSystemMetadata and ReviewApprovalSettings).
        UseFunction = 8,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite = 9,
        Preserve = 10,
        // The name of None in 022's other version of the update options page (AllListUpdatingWizard/UpdateOptionsView).
        DoNotUpdate = None,
        // 027's page-set mapping page (App/Credentials/ImportMappingPage, its date mapping): the file system's date
        // (the imported item's own), as FileSystem.
        ImportedOrSystemDate = FileSystem,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        Update_OnCreation = 11, First_Date = 12, Second_Date = 13, Third_Date = 14, So_On = 15, ModifiedDate = 16, LookupSetting = 17, ChosenDate = 18, CurrentSystemDate = 19, InlineText = 20, SPDate = 21, SelectedSystemDate = 22, No_Change = 23, ValueInFuture = 24
    }
    /// <summary>
    /// Numbers are set by hand and do not follow declaration order; new members need unused
    /// numbers.
    /// </summary>
    public enum SystemUserUpdateOptions
    {
        None = 0,
        MetadataFileColumn = 2,
        SharePointColumn = 6,
        UseAsDestination = 4,
        UseSpecifiedValue = 1,
        UseFunction = 7,
        CustomProperty = 3,
        SummaryProperty = 5,
        UseValueInLastVersion = 8,
        UseMapping = 9,
        // The other version's mapping choices that no member above stands for: overwrite the item's value, or
        // preserve it (010 App.Models.ImportJob.ConvertMetadataOption).
        Overwrite = 10,
        Preserve = 11,
        // The name of None in 022's other version of the update options page (AllListUpdatingWizard/UpdateOptionsView).
        DoNotUpdate = None,
        // 027's ActivityExport/MetadataMappingForm (another version of the mapping wizard) sets and reads its options by
        // these names; they are saved with the template's metadata settings, so they are values of their own (no alias
        // changes how another member is written).
        Applying_Current_User = 12, First_User = 13, Second_User = 14, So_On = 15, So_Where_as_Today_is_a_Date_Rather_Than_A_Static_Value_ = 16, Use_Active_Directory_Value = 17, SelectedUser = 18, SharePointUser = 19, InheritFolderParent = 20, CurrentFolderItem = 21, LoggedinUser = 22, Lookup_Setting = 23, No_Change = 24, ValueInFuture = 25, AlternateValue = 26, Based_on_Date_Applied = 27, FullNameOfUser = 28
    }
    public enum TextTokenType { None, Open_Bracket, Close_Bracket, Quotes, Comma, Function, DigitValue, Syntax, Value,
        // The names 027's FunctionBuilder checks a formula by (one per-character token each, as FormulaLexer gives them).
        LeftBracket = Open_Bracket, RightBracket = Close_Bracket, Text = Function, Operator = Syntax,
        // The names 022's formula dialog (ActivityLogExport/FormulaDialog, FunctionBuilder's twin) reads them by, in the same sense.
        BracketOpen = Open_Bracket, BracketClose = Close_Bracket, CharText = Function, ColumnText = Syntax }
}

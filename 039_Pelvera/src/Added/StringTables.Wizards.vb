' The task wizard's string tables (view names, titles, messages), which no file holds: placeholders, each its own name.
' A view name is the key of its page, so the navigators' names stay distinct.

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>The wizard host's texts.</summary>
    Friend NotInheritable Class Strings
        Public Const [FinishButtonErrorId] As String = NameOf([FinishButtonErrorId])
        Public Const [DefaultTaskText] As String = NameOf([DefaultTaskText])
        Public Const [BatchTaskText] As String = NameOf([BatchTaskText])
        Public Const [BulkTaskText] As String = NameOf([BulkTaskText])
        Public Const [EditTask] As String = NameOf([EditTask])
        Public Const [WizardText] As String = NameOf([WizardText])
        Public Const [CreateTask] As String = NameOf([CreateTask])
        Public Const [AddRemoveDataCaptureFieldsDefaultView] As String = NameOf([AddRemoveDataCaptureFieldsDefaultView])
        Public Const [AddRemoveFieldsDefaultView] As String = NameOf([AddRemoveFieldsDefaultView])
        Public Const [OverwriteDocumentsView] As String = NameOf([OverwriteDocumentsView])
        Public Const [WhatGlobalSettingsView] As String = NameOf([WhatGlobalSettingsView])
        Public Const [WizardCloseConfirmationMessage] As String = NameOf([WizardCloseConfirmationMessage])
        Public Const [HelpFileName] As String = NameOf([HelpFileName])
        Public Const [WizardHelpMissingMessage] As String = NameOf([WizardHelpMissingMessage])
    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement.Wizards

    ''' <summary>The view names of the batch and bulk navigators.</summary>
    Friend NotInheritable Class ViewNames_Vars
        Public Const [BA_BatchFile] As String = NameOf([BA_BatchFile])
        Public Const [BA_COLUMNMAPPING] As String = NameOf([BA_COLUMNMAPPING])
        Public Const [BA_LISTVIEWSETTINGS] As String = NameOf([BA_LISTVIEWSETTINGS])
        Public Const [BA_MANAGEMAPPING] As String = NameOf([BA_MANAGEMAPPING])
        Public Const [BA_TaskSettings] As String = NameOf([BA_TaskSettings])
        Public Const [BA_VERSIONSETTINGS] As String = NameOf([BA_VERSIONSETTINGS])
        Public Const [BE_DOCUMENTVERSIONING] As String = NameOf([BE_DOCUMENTVERSIONING])
        Public Const [BulkBatchFile] As String = NameOf([BulkBatchFile])
        Public Const [BulkImportDoubt] As String = NameOf([BulkImportDoubt])
        Public Const [BulkImportFuser] As String = NameOf([BulkImportFuser])
        Public Const [BulkImportInfo] As String = NameOf([BulkImportInfo])
        Public Const [BulkImportOption] As String = NameOf([BulkImportOption])
        Public Const [BulkImportSec] As String = NameOf([BulkImportSec])
        Public Const [BulkImportVersion] As String = NameOf([BulkImportVersion])
        Public Const [CCredentialSettings] As String = NameOf([CCredentialSettings])
        Public Const [CECONDITIONALEXPORT] As String = NameOf([CECONDITIONALEXPORT])
        Public Const [CECTYPESELECTION] As String = NameOf([CECTYPESELECTION])
        Public Const [CEDOCUMENTINTEGRITY] As String = NameOf([CEDOCUMENTINTEGRITY])
        Public Const [CEFILEOPTIONS] As String = NameOf([CEFILEOPTIONS])
        Public Const [CEITEMOPTIONS] As String = NameOf([CEITEMOPTIONS])
        Public Const [ExportToSharePoint] As String = NameOf([ExportToSharePoint])
        Public Const [FolderLookup] As String = NameOf([FolderLookup])
        Public Const [WebPageSettings] As String = NameOf([WebPageSettings])
        Public Const [WebPartBulk] As String = NameOf([WebPartBulk])
        Public Const [sWelcome] As String = NameOf([sWelcome])
    End Class

    ''' <summary>The view names and messages of the default navigator and the texts of the file options page.</summary>
    Partial Friend NotInheritable Class Resources
        Public Const [ContentTypeViewName] As String = NameOf([ContentTypeViewName])
        Public Const [CredentialViewName] As String = NameOf([CredentialViewName])
        Public Const [DestinationUrlViewName] As String = NameOf([DestinationUrlViewName])
        Public Const [DocumentVersioningViewName] As String = NameOf([DocumentVersioningViewName])
        Public Const [FileOptionsViewName] As String = NameOf([FileOptionsViewName])
        Public Const [ItemOptionsViewName] As String = NameOf([ItemOptionsViewName])
        Public Const [ItemsExportViewName] As String = NameOf([ItemsExportViewName])
        Public Const [ListColumnsViewName] As String = NameOf([ListColumnsViewName])
        Public Const [ListViewsSettingsViewName] As String = NameOf([ListViewsSettingsViewName])
        Public Const [LookupFileViewName] As String = NameOf([LookupFileViewName])
        Public Const [LookupListViewName] As String = NameOf([LookupListViewName])
        Public Const [MappingViewName] As String = NameOf([MappingViewName])
        Public Const [MessageErrorOnNext] As String = NameOf([MessageErrorOnNext])
        Public Const [MessageSourceNavigator] As String = NameOf([MessageSourceNavigator])
        Public Const [PermissionsOptionsViewName] As String = NameOf([PermissionsOptionsViewName])
        Public Const [SourceUrlViewName] As String = NameOf([SourceUrlViewName])
        Public Const [TaskSettingsViewName] As String = NameOf([TaskSettingsViewName])
        Public Const [VersionSettingsViewName] As String = NameOf([VersionSettingsViewName])
        Public Const [WebPageSettingsViewName] As String = NameOf([WebPageSettingsViewName])
        Public Const [WelcomeViewName] As String = NameOf([WelcomeViewName])
        Public Const [CurrentTask] As String = NameOf([CurrentTask])
        Public Const [errorMsgD] As String = NameOf([errorMsgD])
        Public Const [FileNameDefaultError] As String = NameOf([FileNameDefaultError])
        Public Const [InvalidChars] As String = NameOf([InvalidChars])
        Public Const [LaunchingText] As String = NameOf([LaunchingText])
        Public Const [LoadingMessageLabel] As String = NameOf([LoadingMessageLabel])
        Public Const [MetadataText] As String = NameOf([MetadataText])
        Public Const [MetaDataView] As String = NameOf([MetaDataView])
        Public Const [SavingMessageLabel] As String = NameOf([SavingMessageLabel])
        Public Const [SettingDefaultMetadata] As String = NameOf([SettingDefaultMetadata])
        Public Const [ValidatingText] As String = NameOf([ValidatingText])
        Public Const [ValuesFoundinTask] As String = NameOf([ValuesFoundinTask])
    End Class

End Namespace

' The string table App.Wizard.Strings2 (hidden in the other version; no file holds it) as the pages of the navigator set
' PageSets/DocumentSourceWizard call it (App/Credentials EndPage, ImportMappingPage, DatabaseSettingsPage): each member
' returns its own name as a placeholder.
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [AdvancedModeRadioName]() As String
            Return NameOf([AdvancedModeRadioName])
        End Function
        Public Shared Function [AdvancedModeRadioText]() As String
            Return NameOf([AdvancedModeRadioText])
        End Function
        Public Shared Function [ButtonPanelName]() As String
            Return NameOf([ButtonPanelName])
        End Function
        Public Shared Function [CheckOutMode]() As String
            Return NameOf([CheckOutMode])
        End Function
        Public Shared Function [ContentPanelName]() As String
            Return NameOf([ContentPanelName])
        End Function
        Public Shared Function [CountLimitMessage]() As String
            Return NameOf([CountLimitMessage])
        End Function
        Public Shared Function [CreatedDateColumn]() As String
            Return NameOf([CreatedDateColumn])
        End Function
        Public Shared Function [CreateMappingsLogMessage]() As String
            Return NameOf([CreateMappingsLogMessage])
        End Function
        Public Shared Function [cuz]() As String
            Return NameOf([cuz])
        End Function
        Public Shared Function [cvm]() As String
            Return NameOf([cvm])
        End Function
        Public Shared Function [DateComboBoxName]() As String
            Return NameOf([DateComboBoxName])
        End Function
        Public Shared Function [DateHintLabelName]() As String
            Return NameOf([DateHintLabelName])
        End Function
        Public Shared Function [DateLabelName]() As String
            Return NameOf([DateLabelName])
        End Function
        Public Shared Function [DateLabelText]() As String
            Return NameOf([DateLabelText])
        End Function
        Public Shared Function [DateListsFolder]() As String
            Return NameOf([DateListsFolder])
        End Function
        Public Shared Function [DateMappingName]() As String
            Return NameOf([DateMappingName])
        End Function
        Public Shared Function [DateRowPanelName]() As String
            Return NameOf([DateRowPanelName])
        End Function
        Public Shared Function [DefaultCountText]() As String
            Return NameOf([DefaultCountText])
        End Function
        Public Shared Function [DefaultMappingName]() As String
            Return NameOf([DefaultMappingName])
        End Function
        Public Shared Function [dyy]() As String
            Return NameOf([dyy])
        End Function
        Public Shared Function [eal]() As String
            Return NameOf([eal])
        End Function
        Public Shared Function [eaw]() As String
            Return NameOf([eaw])
        End Function
        Public Shared Function [ebd]() As String
            Return NameOf([ebd])
        End Function
        Public Shared Function [ebf]() As String
            Return NameOf([ebf])
        End Function
        Public Shared Function [ebh]() As String
            Return NameOf([ebh])
        End Function
        Public Shared Function [ebi]() As String
            Return NameOf([ebi])
        End Function
        Public Shared Function [eki]() As String
            Return NameOf([eki])
        End Function
        Public Shared Function [ekj]() As String
            Return NameOf([ekj])
        End Function
        Public Shared Function [ekl]() As String
            Return NameOf([ekl])
        End Function
        Public Shared Function [ekq]() As String
            Return NameOf([ekq])
        End Function
        Public Shared Function [eks]() As String
            Return NameOf([eks])
        End Function
        Public Shared Function [ekt]() As String
            Return NameOf([ekt])
        End Function
        Public Shared Function [eku]() As String
            Return NameOf([eku])
        End Function
        Public Shared Function [ekv]() As String
            Return NameOf([ekv])
        End Function
        Public Shared Function [ekw]() As String
            Return NameOf([ekw])
        End Function
        Public Shared Function [ExtendedMode]() As String
            Return NameOf([ExtendedMode])
        End Function
        Public Shared Function [FirstRowCheckBoxName]() As String
            Return NameOf([FirstRowCheckBoxName])
        End Function
        Public Shared Function [FirstRowCheckBoxText]() As String
            Return NameOf([FirstRowCheckBoxText])
        End Function
        Public Shared Function [FirstRowComboBoxName]() As String
            Return NameOf([FirstRowComboBoxName])
        End Function
        Public Shared Function [FirstRowLabelName]() As String
            Return NameOf([FirstRowLabelName])
        End Function
        Public Shared Function [FirstRowLabelText]() As String
            Return NameOf([FirstRowLabelText])
        End Function
        Public Shared Function [FirstRowPanelName]() As String
            Return NameOf([FirstRowPanelName])
        End Function
        Public Shared Function [FirstRowTextBoxName]() As String
            Return NameOf([FirstRowTextBoxName])
        End Function
        Public Shared Function [FolderComboBoxName]() As String
            Return NameOf([FolderComboBoxName])
        End Function
        Public Shared Function [FolderHintLabelName]() As String
            Return NameOf([FolderHintLabelName])
        End Function
        Public Shared Function [FolderHintLabelText]() As String
            Return NameOf([FolderHintLabelText])
        End Function
        Public Shared Function [FolderLabelName]() As String
            Return NameOf([FolderLabelName])
        End Function
        Public Shared Function [FolderLabelText]() As String
            Return NameOf([FolderLabelText])
        End Function
        Public Shared Function [FolderListsFolder]() As String
            Return NameOf([FolderListsFolder])
        End Function
        Public Shared Function [FolderRowPanelName]() As String
            Return NameOf([FolderRowPanelName])
        End Function
        Public Shared Function [hmc]() As String
            Return NameOf([hmc])
        End Function
        Public Shared Function [ImportMappingPageName]() As String
            Return NameOf([ImportMappingPageName])
        End Function
        Public Shared Function [ImportMappingPageTitle]() As String
            Return NameOf([ImportMappingPageTitle])
        End Function
        Public Shared Function [ImportSourceCaption]() As String
            Return NameOf([ImportSourceCaption])
        End Function
        Public Shared Function [InvalidCountMessage]() As String
            Return NameOf([InvalidCountMessage])
        End Function
        Public Shared Function [InvalidFirstRowCountMessage]() As String
            Return NameOf([InvalidFirstRowCountMessage])
        End Function
        Public Shared Function [InvalidSecondRowCountMessage]() As String
            Return NameOf([InvalidSecondRowCountMessage])
        End Function
        Public Shared Function [LabelFontName]() As String
            Return NameOf([LabelFontName])
        End Function
        Public Shared Function [ListFileExtension]() As String
            Return NameOf([ListFileExtension])
        End Function
        Public Shared Function [ListHintText]() As String
            Return NameOf([ListHintText])
        End Function
        Public Shared Function [LoadingStatusText]() As String
            Return NameOf([LoadingStatusText])
        End Function
        Public Shared Function [LoadListsTaskName]() As String
            Return NameOf([LoadListsTaskName])
        End Function
        Public Shared Function [LoadMappingsTaskName]() As String
            Return NameOf([LoadMappingsTaskName])
        End Function
        Public Shared Function [LoadTaskLogMessage]() As String
            Return NameOf([LoadTaskLogMessage])
        End Function
        Public Shared Function [MappingComboBoxName]() As String
            Return NameOf([MappingComboBoxName])
        End Function
        Public Shared Function [MappingFileName]() As String
            Return NameOf([MappingFileName])
        End Function
        Public Shared Function [MappingFolderPrefix]() As String
            Return NameOf([MappingFolderPrefix])
        End Function
        Public Shared Function [MappingHintLabelName]() As String
            Return NameOf([MappingHintLabelName])
        End Function
        Public Shared Function [MappingHintLabelText]() As String
            Return NameOf([MappingHintLabelText])
        End Function
        Public Shared Function [MappingLabelName]() As String
            Return NameOf([MappingLabelName])
        End Function
        Public Shared Function [MappingLabelText]() As String
            Return NameOf([MappingLabelText])
        End Function
        Public Shared Function [MappingSelectionPanelName]() As String
            Return NameOf([MappingSelectionPanelName])
        End Function
        Public Shared Function [MappingSettingsButtonName]() As String
            Return NameOf([MappingSettingsButtonName])
        End Function
        Public Shared Function [MappingSettingsButtonText]() As String
            Return NameOf([MappingSettingsButtonText])
        End Function
        Public Shared Function [MappingsFolder]() As String
            Return NameOf([MappingsFolder])
        End Function
        Public Shared Function [ModeRadioPanelName]() As String
            Return NameOf([ModeRadioPanelName])
        End Function
        Public Shared Function [ModifiedDateColumn]() As String
            Return NameOf([ModifiedDateColumn])
        End Function
        Public Shared Function [NameComboBoxName]() As String
            Return NameOf([NameComboBoxName])
        End Function
        Public Shared Function [NameHintLabelName]() As String
            Return NameOf([NameHintLabelName])
        End Function
        Public Shared Function [NameLabelName]() As String
            Return NameOf([NameLabelName])
        End Function
        Public Shared Function [NameLabelText]() As String
            Return NameOf([NameLabelText])
        End Function
        Public Shared Function [NameListsFolder]() As String
            Return NameOf([NameListsFolder])
        End Function
        Public Shared Function [NameRowPanelName]() As String
            Return NameOf([NameRowPanelName])
        End Function
        Public Shared Function [NoneItemText]() As String
            Return NameOf([NoneItemText])
        End Function
        Public Shared Function [OptionsPanelName]() As String
            Return NameOf([OptionsPanelName])
        End Function
        Public Shared Function [PreviewButtonName]() As String
            Return NameOf([PreviewButtonName])
        End Function
        Public Shared Function [PreviewButtonText]() As String
            Return NameOf([PreviewButtonText])
        End Function
        Public Shared Function [SecondRowCheckBoxName]() As String
            Return NameOf([SecondRowCheckBoxName])
        End Function
        Public Shared Function [SecondRowCheckBoxText]() As String
            Return NameOf([SecondRowCheckBoxText])
        End Function
        Public Shared Function [SecondRowComboBoxName]() As String
            Return NameOf([SecondRowComboBoxName])
        End Function
        Public Shared Function [SecondRowLabelName]() As String
            Return NameOf([SecondRowLabelName])
        End Function
        Public Shared Function [SecondRowLabelText]() As String
            Return NameOf([SecondRowLabelText])
        End Function
        Public Shared Function [SecondRowTextBoxName]() As String
            Return NameOf([SecondRowTextBoxName])
        End Function
        Public Shared Function [StandardMode]() As String
            Return NameOf([StandardMode])
        End Function
        Public Shared Function [StandardModeRadioName]() As String
            Return NameOf([StandardModeRadioName])
        End Function
        Public Shared Function [StandardModeRadioText]() As String
            Return NameOf([StandardModeRadioText])
        End Function
        Public Shared Function [TaskLogSource]() As String
            Return NameOf([TaskLogSource])
        End Function
        Public Shared Function [UpdateViewLogMessage]() As String
            Return NameOf([UpdateViewLogMessage])
        End Function
        Public Shared Function [UpdateViewLogSource]() As String
            Return NameOf([UpdateViewLogSource])
        End Function

        Public Shared Function [ImportMappingHelpTopic]() As String
            Return NameOf([ImportMappingHelpTopic])
        End Function
    End Class
End Namespace
